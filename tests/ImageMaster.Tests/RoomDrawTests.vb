Imports System.IO
Imports ImageMaster

''' <summary>
''' Tests of the RoomDraw3 hand-off on the 間取 kind. They cover creating a plan from the main menu,
''' editing a plan from the viewer, and the message shown when the registered plot folder is
''' missing. Each test starts from a new program folder through StartOnFloorPlans.
''' </summary>
Public Class RoomDrawTests

    ''' <summary>Registers the RoomDraw3 stand-in as the README says, from its build folder.</summary>
    Private Shared Sub RegisterRoomDraw()
        ' The exe path is built from RepoRoot and the Debug net48 build folder, so the RoomDraw3
        ' project has to be built before these tests run.
        Dim exe As String = Path.Combine(RepoRoot, "stubs", "RoomDraw3", "bin", "Debug", "net48", "RoomDraw3.exe")
        ' The path is quoted so spaces in RepoRoot survive. WaitForExit makes sure registration
        ' has finished before MainMaster is created.
        Using p As Process = Process.Start("mono", """" & exe & """ /register")
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>A new program folder with RoomDraw registered, and MainMaster shown on the 間取 kind.</summary>
    Private Shared Function StartOnFloorPlans() As MainMaster
        ' NewProgramFolder must run first. It points SystemProperty.AppPath at a fresh folder and
        ' sets property 1001, which the title check below waits for.
        NewProgramFolder()
        RegisterRoomDraw()
        Dim form As New MainMaster()
        form.Show()
        ' The first grid load (Timer1) is over before the kind is switched.
        Assert.True(WaitFor(Function() form.Text.Contains("1001") AndAlso Not form.Timer1.Enabled))
        form.rdbMode1.PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub RoomDrawRegistersANewFloorPlan()
        ' The answerer is created before the form, so boxes raised during start-up are answered
        ' too. Using disposes the resources in reverse order, form first.
        Using answer As New MessageBoxAnswer(), form = StartOnFloorPlans()
            Dim folder As String = SystemProperty.AppPath
            Assert.True(form.RoomDrawToolStripMenuItem.Available)
            form.RoomDrawToolStripMenuItem.PerformClick()

            ' The first plan of property 1001 is expected as number 1: a .zch under B_plan\1 and a
            ' jpg under B_Jpeg\1, both named k1001p1.
            Assert.True(File.Exists(Path.Combine(folder, "B_plan", "1", "k1001p1.zch")))
            Assert.True(File.Exists(Path.Combine(folder, "B_Jpeg", "1", "k1001p1.jpg")))
            Assert.False(File.Exists(Path.Combine(folder, "B_Jpeg", "1", "k1001p1.BMP")))
            Using db As New DBImage(Nothing, Nothing)
                ' A separate DBImage reads the database, so the count reflects what was actually
                ' stored and not the form's state.
                Assert.Equal(1L, db.GetImageCount(DefineCommon.SELECT_MODE.MADORI_ID))
                db.DBClose()
            End Using
            ' The tile appears after the hand-off returns, so the test waits until pnlMoveRegion
            ' holds exactly one ucImageBox.
            Assert.True(WaitFor(Function() form.pnlMoveRegion.Controls.OfType(Of ucImageBox)().Count() = 1))
            Assert.Empty(answer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub FloorPlanEditInTheViewerHandsThePlanToRoomDraw()
        Using answer As New MessageBoxAnswer(), form = StartOnFloorPlans()
            Dim folder As String = SystemProperty.AppPath
            form.RoomDrawToolStripMenuItem.PerformClick()
            Assert.True(WaitFor(Function() ViewerTests.Tiles(form).Length = 1))

            Dim jpeg As String = Path.Combine(folder, "B_Jpeg", "1", "k1001p1.jpg")
            ' Back-dating the jpg by a day lets the write-time check below show that the file was
            ' written again during this test.
            File.SetLastWriteTime(jpeg, Now.AddDays(-1))
            Dim button As Boolean
            ' The action runs once the viewer opens. It records whether the RoomDraw button was
            ' available before clicking it.
            Using viewer = ViewerTests.OnViewer(Sub(v)
                                                    button = v.RoomDrawToolStripButton.Available
                                                    v.RoomDrawToolStripButton.PerformClick()
                                                End Sub)
                ViewerTests.DoubleClickTile(form)
            End Using
            Assert.True(button)
            Assert.True(File.GetLastWriteTime(jpeg) > Now.AddMinutes(-1))
            Assert.False(File.Exists(Path.Combine(folder, "B_Jpeg", "1", "k1001p1.BMP")))
            Assert.True(form.Visible)
            Assert.Empty(answer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub FloorPlanEditWithRoomDrawGoneBringsTheMainWindowBack()
        Using answer As New MessageBoxAnswer(), form = StartOnFloorPlans()
            form.RoomDrawToolStripMenuItem.PerformClick()
            Assert.True(WaitFor(Function() ViewerTests.Tiles(form).Length = 1))
            ' RoomDraw3's folder is gone, its registry values stay
            Dim environment = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\PHOTRON\ROOMDRAW3\ENVIRONMENT")
            ' The previous value is kept and written back in Finally, so later tests still see the
            ' registered folder.
            Dim installed = environment.GetValue("Plot Dir")
            environment.SetValue("Plot Dir", Path.Combine(SystemProperty.AppPath, "RoomDraw3"))
            Try
                Using viewer = ViewerTests.OnViewer(Sub(v) v.RoomDrawToolStripButton.PerformClick())
                    ViewerTests.DoubleClickTile(form)
                End Using
            Finally
                environment.SetValue("Plot Dir", installed)
            End Try
            ' Single requires exactly one message box, and its text must contain the not-installed
            ' message.
            Assert.Contains("RoomDraw3がインストールされていません", answer.Texts.Single())
            Assert.True(form.Visible)
        End Using
    End Sub

End Class
