Imports System.IO
Imports System.Reflection
Imports ImageMaster

''' <summary>
''' Exercises MainMaster's image grid for property 1001: which recorded images it shows, how tiles
''' are selected, and what save, delete, refresh and dragging do to files and 画像マスタ rows. The
''' constructor gives each test a fresh program folder and resets the edit mode and name. Tests seed
''' rows and JPEGs with AddImage, then open the form through Start, which waits for the expected
''' number of visible tiles. Clicks and keys go straight to private handlers by reflection, with
''' Shift and Ctrl faked in Mono's X11 key table.
''' </summary>
Public Class MainMasterTests

    ''' <summary>
    ''' Program folder of the current test; Full resolves relative paths against it.
    ''' </summary>
    Private ReadOnly _folder As String

    Public Sub New()
        _folder = NewProgramFolder()
        DefineCommon._DreamEditMode = 0
        DefineCommon._DreamUnName = ""
    End Sub

    ''' <summary>A row of 画像マスタ for property 1001 and, unless file is Nothing, a JPEG of the given width there.</summary>
    Private Sub AddImage(kind As Integer, order As Integer, hpOpen As Integer, member As Integer, file As String, Optional width As Integer = 64)
        Using db As New DBImage(Nothing, Nothing)
            db.AddImageMst(New MstImageInfo With {.ImageMastBukkenNo = 1001, .ImageMastSyurui = kind, .ImageMastOrder = order, .ImageMastHpOpen = hpOpen,
                                                  .ImageMastMember = member, .ImageMastComment = "コメント" & order, .ImageMastEasyComment = "簡易" & order})
            db.DBClose()
        End Using
        If file IsNot Nothing Then
            Directory.CreateDirectory(Path.GetDirectoryName(Full(file)))
            ' The JPEG is 48 high and width wide. The drag test tells files apart by that width
            ' after they move.
            Using bmp As New Bitmap(width, 48)
                bmp.Save(Full(file), Imaging.ImageFormat.Jpeg)
            End Using
        End If
    End Sub

    Private Function Full(file As String) As String
        ' Relative paths are written Windows-style, such as B_Jpeg\4\k1001p4.jpg, and become
        ' _folder/B_Jpeg/4/k1001p4.jpg on Linux.
        Return Path.Combine(_folder, file.Replace("\"c, Path.DirectorySeparatorChar))
    End Function

    Private Function Row(kind As Integer, order As Integer) As DataRow
        Using db As New DBImage(Nothing, Nothing)
            ' Returns the first row for that kind and order, or Nothing when none exists, which
            ' the delete test relies on.
            Dim rows = db.GetSelectImageData(kind, order).Rows
            db.DBClose()
            Return If(rows.Count = 0, Nothing, rows(0))
        End Using
    End Function

    Private Shared Function Tiles(form As MainMaster) As List(Of ucImageBox)
        ' Only visible tiles are listed, sorted by Tag, so hidden spare cells are left out and the
        ' indices follow grid order.
        Return form.pnlMoveRegion.Controls.OfType(Of ucImageBox)().Where(Function(t) t.Visible).OrderBy(Function(t) CInt(t.Tag)).ToList()
    End Function

    Private Shared Function Start(tileCount As Integer) As MainMaster
        Dim form As New MainMaster()
        form.Show()
        ' Fails the test unless loading reaches the given tile count.
        Assert.True(WaitFor(Function() Tiles(form).Count = tileCount))
        Return form
    End Function

    ''' <summary>Calls a private event handler as the control's event would.</summary>
    Private Shared Sub Raise(target As Object, handler As String, ParamArray args As Object())
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    ''' <summary>Holds Shift or Ctrl down as Mono's X11 keyboard state gives it to Control.ModifierKeys.</summary>
    Private Shared Sub HoldKey(key As Keys, down As Boolean)
        ' Mono's keyboard driver is reached through the private static Keyboard field of
        ' XplatUIX11. Its key_state_table is indexed by Keys value, with &H80 for down and 0 for
        ' up.
        Dim keyboard = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim table = DirectCast(keyboard.GetType().GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(keyboard), Byte())
        table(key) = If(down, CByte(&H80), CByte(0))
    End Sub

    Private Shared Sub ClickTile(tile As ucImageBox, Optional modifier As Keys = Keys.None)
        If modifier <> Keys.None Then HoldKey(modifier, True)
        ' The Finally releases the modifier even if the click throws, so a held key never carries
        ' over into later clicks.
        Try
            ' Control_Click is raised with the picture box as sender, at (10, 10), as a click on
            ' the image would be.
            Raise(tile, "Control_Click", tile.picImage, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
        Finally
            If modifier <> Keys.None Then HoldKey(modifier, False)
        End Try
    End Sub

    Private Shared Function Selected(form As MainMaster) As String
        ' Gives one 0 or 1 per visible tile in order, for example 1,0,1,0 when the first and third
        ' are selected.
        Return String.Join(",", Tiles(form).Select(Function(t) If(t.ImageSelect, "1", "0")))
    End Function

    <Fact>
    Public Sub StartShowsThePropertyOrTheStartFailure()
        NewProgramFolder()
        Using form As New MainMaster()
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("物件番号:1001")))
        End Using

        ' An unknown property number makes the start fail with a message, after which the form
        ' disposes itself.
        DefineCommon._DreamBukkenNo = "9999"
        Using answer As New MessageBoxAnswer(), form As New MainMaster()
            form.Show()
            Assert.True(WaitFor(Function() answer.Texts.Count > 0))
            Assert.Contains("指定された物件が見つかりませんでした", answer.Texts(0))
            Assert.True(WaitFor(Function() form.IsDisposed), "the program ends after the start failure")
        End Using
    End Sub

    <Fact>
    Public Sub WithoutArgumentsTheProgramEndsAtOnce()
        ' Runs the built program under mono with no arguments and allows ten seconds for exit code
        ' 0. Otherwise the process is killed so none is left running.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ImageMaster.exe") & """") With {.UseShellExecute = False}
        Using p As Process = Process.Start(info)
            Dim ended = p.WaitForExit(10000)
            If Not ended Then p.Kill()
            Assert.True(ended)
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub ViewOnlyHidesRegisteringDeletingSelectingAndModes()
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        DefineCommon._DreamEditMode = 2
        Using form = Start(1)
            Assert.False(form.登録ToolStripMenuItem.Available)
            Assert.False(form.削除ToolStripMenuItem.Available)
            Assert.False(form.選択ToolStripMenuItem.Available)
            Assert.False(form.GroupBox4.Visible)
            Assert.False(form.ddlabel.Visible)
            ' Clicking a tile leaves the detail panel disabled. Delete under an OK answer shows no
            ' message and keeps the file.
            ClickTile(Tiles(form)(0))
            Assert.False(form.Panel1.Enabled)
            Using answer As New MessageBoxAnswer(DialogResult.OK)
                Raise(form, "MainMaster_KeyUp", form, New KeyEventArgs(Keys.Delete))
                Assert.Empty(answer.Texts)
            End Using
            Assert.True(File.Exists(Full("B_Jpeg\4\k1001p4.jpg")))
        End Using
    End Sub

    <Fact>
    Public Sub GridShowsTheRecordedImagesWhoseFilesExist()
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        AddImage(2, 2, 1, 0, "B_Html\5\k1001p5.jpg")
        AddImage(2, 3, 1, 1, "B_Html\kaiin\6\k1001p6.jpg")
        ' Order 4 has a row but no file, so it gets no tile.
        AddImage(2, 4, 0, 0, Nothing)
        ' Order 6 points at slot 13. Tiles are therefore named by order (写真6) and given ImageIndex
        ' by slot (13).
        AddImage(2, 6, 0, 0, "B_Jpeg\13\k1001p13.jpg")
        AddImage(2, 5, 0, 0, "B_Html\8\k1001p8.jpg")   ' 公開 0: the file is looked for in B_Jpeg only
        Using form = Start(4)
            Dim shown = Tiles(form)
            Assert.Equal({"写真1", "写真2", "写真3", "写真6"}, shown.Select(Function(t) t.lblName.Text))
            Assert.Equal({4L, 5L, 6L, 13L}, shown.Select(Function(t) t.ImageIndex))
            Assert.True(File.Exists(shown(2).ImagePath))
            ' Order 3 is both 公開 and members-only, so its file is found under B_Html\kaiin.
            ' Separators are normalised before the full paths are compared.
            Assert.Equal(Full("B_Html\kaiin\6\k1001p6.jpg"), Path.GetFullPath(shown(2).ImagePath.Replace("\"c, "/"c)))
        End Using
    End Sub

    <Fact>
    Public Sub KindAndModeButtonsSwitchTheGrid()
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        AddImage(2, 2, 0, 0, "B_Jpeg\5\k1001p5.jpg")
        Using form = Start(2)
            ' rdbMode1 shows plans, and none are recorded here.
            form.rdbMode1.PerformClick()
            Assert.Empty(Tiles(form))
            form.rdTorokuMode2.PerformClick()              ' no plan to move: stays in 登録
            Assert.True(form.rdTorokuMode1.Checked)
            Assert.True(form.Panel1.Visible)
            form.rdbMode2.PerformClick()
            Assert.Equal({"写真1", "写真2"}, Tiles(form).Select(Function(t) t.lblName.Text))
            form.rdTorokuMode2.PerformClick()
            Assert.Equal(20, Tiles(form).Count)           ' every cell, for dragging
            Assert.False(form.Panel1.Visible)
            ' Deleting is turned off while tiles are being moved and turned on again in 登録.
            Assert.False(form.削除ToolStripMenuItem.Enabled)
            form.rdTorokuMode1.PerformClick()
            Assert.Equal(2, Tiles(form).Count)
            Assert.True(form.削除ToolStripMenuItem.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TilesAreSelectedByClickCtrlShiftKeysAndMenu()
        For order = 1 To 4
            ' Order 1 is public and members-only, in B_Html\kaiin\4. Orders 2 to 4 are in B_Jpeg
            ' slots 5 to 7.
            AddImage(2, order, If(order = 1, 1, 0), If(order = 1, 1, 0), If(order = 1, "B_Html\kaiin\4\k1001p4.jpg", $"B_Jpeg\{order + 3}\k1001p{order + 3}.jpg"))
        Next
        Using form = Start(4)
            Dim shown = Tiles(form)
            ' A plain click selects one tile and fills the detail panel from its row and its file
            ' name.
            ClickTile(shown(0))
            Assert.Equal("1,0,0,0", Selected(form))
            Assert.True(form.chkHpOpen.Checked)
            Assert.True(form.chkOption.Checked)
            Assert.Equal("コメント1", form.txtComment.Text)
            Assert.Equal("簡易1", form.txtKaniComment.Text)
            Assert.Equal("名称:k1001p4.jpg", form.ToolStripStatusLabel1.Text)
            Assert.True(shown(0).Focused)                 ' so that Ctrl+A and Delete reach the form

            ' Ctrl adds to the selection. With two tiles selected, the comment box is disabled.
            ClickTile(shown(2), Keys.ControlKey)
            Assert.Equal("1,0,1,0", Selected(form))
            Assert.False(form.txtComment.Enabled)
            ClickTile(shown(1))
            ' Shift selects from the last plain-clicked tile 1 through tile 3, replacing the
            ' earlier selection.
            ClickTile(shown(3), Keys.ShiftKey)
            Assert.Equal("0,1,1,1", Selected(form))
            Assert.Equal("", form.txtComment.Text)

            form.解除ToolStripMenuItem.PerformClick()
            Assert.Equal("0,0,0,0", Selected(form))
            ClickTile(shown(1))
            ' 反転 inverts the selection, so with tile 1 selected it gives tiles 0, 2 and 3.
            form.反転ToolStripMenuItem.PerformClick()
            Assert.Equal("1,0,1,1", Selected(form))
            ' Ctrl+A selects every tile, and Ctrl-clicking a selected tile deselects it.
            Raise(form, "MainMaster_KeyDown", form, New KeyEventArgs(Keys.Control Or Keys.A))
            Assert.Equal("1,1,1,1", Selected(form))
            ClickTile(shown(0), Keys.ControlKey)
            Assert.Equal("0,1,1,1", Selected(form))
        End Using
    End Sub

    <Fact>
    Public Sub ASelectionNarrowedToOneImageShowsItAndSaveKeepsItsComments()
        For order = 1 To 3
            AddImage(2, order, 0, 0, $"B_Jpeg\{order + 3}\k1001p{order + 3}.jpg")
        Next
        ' The No answer would decline any unsaved-change prompt; none is expected, since nothing
        ' is edited.
        Using answer As New MessageBoxAnswer(DialogResult.No), form = Start(3)
            Dim shown = Tiles(form)
            ClickTile(shown(0))
            ClickTile(shown(2), Keys.ControlKey)
            ' Ctrl-clicking tile 0 again deselects it and leaves tile 2 alone, which re-enables
            ' and refills the comment boxes.
            ClickTile(shown(0), Keys.ControlKey)
            Assert.Equal("0,0,1", Selected(form))
            Assert.True(form.txtComment.Enabled)
            Assert.Equal({"コメント3", "簡易3"}, {form.txtComment.Text, form.txtKaniComment.Text})
            ' Plain-clicking the only selected tile raises no prompt.
            ClickTile(shown(2))
            Assert.Empty(answer.Texts)

            ' 反転 leaves one image: its comment boxes are cleared, and 保存 keeps its comments
            ClickTile(shown(1), Keys.ControlKey)
            form.反転ToolStripMenuItem.PerformClick()
            Assert.Equal("1,0,0", Selected(form))
            Assert.Equal("", form.txtComment.Text)
            form.pbImageSave.PerformClick()
            ' Saving with the cleared boxes leaves order 1's stored comments as they were.
            Assert.Equal({"コメント1", "簡易1"}, {Row(2, 1)("コメント"), Row(2, 1)("簡易コメント")})
        End Using
    End Sub

    <Fact>
    Public Sub UnsavedEditsAreGuardedBeforeTheSelectionChanges()
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        AddImage(2, 2, 0, 0, "B_Jpeg\5\k1001p5.jpg")
        Using form = Start(2)
            ClickTile(Tiles(form)(0))
            form.txtComment.Text = "changed"
            Using answer As New MessageBoxAnswer(DialogResult.No)
                ' With an edited comment, clicking another tile asks first. Answering No keeps the
                ' old selection and the edit.
                ClickTile(Tiles(form)(1))
                Assert.Contains("画像情報が変更されています", answer.Texts.Single())
            End Using
            Assert.Equal("1,0", Selected(form))
            Assert.Equal("changed", form.txtComment.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveMovesTheFilesAndUpdatesTheRows()
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        AddImage(2, 2, 1, 0, "B_Html\5\k1001p5.jpg")
        Using form = Start(2)
            ClickTile(Tiles(form)(0))
            ' Saving with 公開 and member checked moves the file from B_Jpeg\4 to B_Html\kaiin\4 and
            ' sets both flags in the row.
            form.chkHpOpen.Checked = True
            form.chkOption.Checked = True
            form.txtComment.Text = "南向き"
            form.txtKaniComment.Text = "角部屋"
            form.pbImageSave.PerformClick()
            Assert.True(File.Exists(Full("B_Html\kaiin\4\k1001p4.jpg")))
            Assert.False(File.Exists(Full("B_Jpeg\4\k1001p4.jpg")))
            Assert.Equal({1L, 1L}, {CLng(Row(2, 1)("公開")), CLng(Row(2, 1)("画像公開"))})
            Assert.Equal({"南向き", "角部屋"}, {Row(2, 1)("コメント"), Row(2, 1)("簡易コメント")})
            Assert.True(File.Exists(Tiles(form)(0).ImagePath))
            Assert.True(DefineCommon._EstMastUpdate)

            ' Several images: the flags change for all, the comments stay
            form.全選択ToolStripMenuItem.PerformClick()
            form.chkHpOpen.Checked = False
            form.pbImageSave.PerformClick()
            ' Clearing 公開 for both moves each file to B_Jpeg, including order 2, which started in
            ' B_Html\5.
            Assert.True(File.Exists(Full("B_Jpeg\4\k1001p4.jpg")))
            Assert.True(File.Exists(Full("B_Jpeg\5\k1001p5.jpg")))
            Assert.False(File.Exists(Full("B_Html\5\k1001p5.jpg")))
            Assert.Equal({0L, 0L}, {CLng(Row(2, 1)("公開")), CLng(Row(2, 2)("公開"))})
            Assert.Equal({"南向き", "コメント2"}, {Row(2, 1)("コメント"), Row(2, 2)("コメント")})
        End Using
    End Sub

    <Fact>
    Public Sub RefreshPutsTheChosenCommentIntoTheTextAfterOk()
        Dim rank As New MstRank()
        ' The single list-1 entry appears in the comment combo after a blank item.
        rank.AddRankMst(New MstRankInfo With {.ChangeFlagNumber = 1, .RankName = "南向きの明るい部屋"})
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        Using form = Start(1)
            ClickTile(Tiles(form)(0))
            Assert.Equal({"", "南向きの明るい部屋"}, form.cmbComment.Items.Cast(Of String)())
            form.cmbComment.SelectedIndex = 1
            ' Cancel leaves the text as it was. OK replaces it with the chosen entry and shows a
            ' message mentioning 反映.
            Using answer As New MessageBoxAnswer(DialogResult.Cancel)
                form.btnRefresh.PerformClick()
            End Using
            Assert.Equal("コメント1", form.txtComment.Text)
            Using answer As New MessageBoxAnswer(DialogResult.OK)
                form.btnRefresh.PerformClick()
                Assert.Contains("反映", answer.Texts.Single())
            End Using
            Assert.Equal("南向きの明るい部屋", form.txtComment.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedFilesAndRows()
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        AddImage(2, 2, 0, 0, "B_Jpeg\5\k1001p5.jpg")
        AddImage(1, 1, 0, 0, "B_Jpeg\1\k1001p1.jpg")
        Using form = Start(2)
            ClickTile(Tiles(form)(0))
            ' Cancel on the confirmation keeps the file. OK with the Delete key then removes the
            ' file, the row and the tile.
            Using answer As New MessageBoxAnswer(DialogResult.Cancel)
                form.削除ToolStripMenuItem.PerformClick()
            End Using
            Assert.True(File.Exists(Full("B_Jpeg\4\k1001p4.jpg")))
            Using answer As New MessageBoxAnswer(DialogResult.OK)
                Raise(form, "MainMaster_KeyUp", form, New KeyEventArgs(Keys.Delete))
            End Using
            Assert.False(File.Exists(Full("B_Jpeg\4\k1001p4.jpg")))
            Assert.Null(Row(2, 1))
            Assert.Equal({"写真2"}, Tiles(form).Select(Function(t) t.lblName.Text))
            Assert.True(DefineCommon._EstMastUpdate)

            ' A plan takes its RoomDraw file with it
            form.rdbMode1.PerformClick()
            ' A plan's .zch file in B_plan with the same slot and name is removed together with
            ' the plan.
            Directory.CreateDirectory(Path.GetDirectoryName(Full("B_plan\1\k1001p1.zch")))
            File.WriteAllText(Full("B_plan\1\k1001p1.zch"), "")
            ClickTile(Tiles(form)(0))
            Using answer As New MessageBoxAnswer(DialogResult.OK)
                form.削除ToolStripMenuItem.PerformClick()
            End Using
            Assert.False(File.Exists(Full("B_plan\1\k1001p1.zch")))
            Assert.Null(Row(1, 1))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingATileInMoveModeSwapsFilesAndOrders()
        ' Widths 100 and 200 identify the two files after they are swapped.
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg", 100)
        AddImage(2, 2, 1, 1, "B_Html\kaiin\5\k1001p5.jpg", 200)
        Using form = Start(2)
            form.rdTorokuMode2.PerformClick()
            Dim tile = Tiles(form)(0)
            ' cellWidth is the distance between neighbouring tiles, so moving by it lands on the
            ' next cell.
            Dim cellWidth = Tiles(form)(1).Left - tile.Left
            Raise(tile, "Control_MouseDown", tile.picImage, New MouseEventArgs(MouseButtons.Left, 1, 200, 150, 0))
            Raise(tile, "Control_MouseMove", tile.picImage, New MouseEventArgs(MouseButtons.Left, 0, 200 + cellWidth, 150, 0))
            Raise(tile, "Control_MouseUp", tile.picImage, New MouseEventArgs(MouseButtons.Left, 1, 200 + cellWidth, 150, 0))

            ' Each image keeps its flags and comments but takes the other's order and slot. The
            ' 100-wide file moves to B_Jpeg\5 and the 200-wide file to B_Html\kaiin\4.
            Using first As Image = Image.FromFile(Full("B_Jpeg\5\k1001p5.jpg")), second As Image = Image.FromFile(Full("B_Html\kaiin\4\k1001p4.jpg"))
                Assert.Equal({100, 200}, {first.Width, second.Width})
            End Using
            Assert.Equal({"コメント2", "コメント1"}, {Row(2, 1)("コメント"), Row(2, 2)("コメント")})
            ' The dragged tile is placed back at the first cell's position, (7, 7).
            Assert.Equal(New Point(7, 7), tile.Location)
            Assert.True(DefineCommon._EstMastUpdate)

            ' Dragged 1.3 cells, the tile covers most of the next cell and a little of the empty one after it.
            Raise(tile, "Control_MouseDown", tile.picImage, New MouseEventArgs(MouseButtons.Left, 1, 200, 150, 0))
            Raise(tile, "Control_MouseMove", tile.picImage, New MouseEventArgs(MouseButtons.Left, 0, 200 + cellWidth * 13 \ 10, 150, 0))
            Raise(tile, "Control_MouseUp", tile.picImage, New MouseEventArgs(MouseButtons.Left, 1, 200 + cellWidth * 13 \ 10, 150, 0))
            ' The 1.3-cell drag also counts as landing on the next cell, so the swap is undone and
            ' both files return to where they started.
            Using first As Image = Image.FromFile(Full("B_Jpeg\4\k1001p4.jpg")), second As Image = Image.FromFile(Full("B_Html\kaiin\5\k1001p5.jpg"))
                Assert.Equal({100, 200}, {first.Width, second.Width})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WindowPositionIsSavedOnCloseAndRestored()
        Using form As New MainMaster()
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("1001")))
            ' The location set before Close is where the next form opens.
            form.Location = New Point(123, 45)
            form.Close()
        End Using
        Using form As New MainMaster()
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("1001")))
            Assert.Equal(New Point(123, 45), form.Location)
        End Using
    End Sub

    <Fact>
    Public Sub AChangeLeavesTheUpdateMarkerAtShutdown()
        ' The marker is named by _DreamUnName followed by imgupd.txt, in the program folder.
        DefineCommon._DreamUnName = "abc"
        AddImage(2, 1, 0, 0, "B_Jpeg\4\k1001p4.jpg")
        Dim marker = Path.Combine(_folder, "abcimgupd.txt")
        Using form = Start(1)
            ' The private shutdown handler is run on a new MyApplication. Before any save it
            ' writes no marker; after a save it does.
            Raise(New ImageMaster.My.MyApplication(), "MyApplication_Shutdown", Nothing, EventArgs.Empty)
            Assert.False(File.Exists(marker))
            ClickTile(Tiles(form)(0))
            form.pbImageSave.PerformClick()
            Raise(New ImageMaster.My.MyApplication(), "MyApplication_Shutdown", Nothing, EventArgs.Empty)
            Assert.True(File.Exists(marker))
        End Using
    End Sub

End Class
