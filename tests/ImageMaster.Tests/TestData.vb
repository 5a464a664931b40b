Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A program folder for one test: B_db\B8ProDB.mdb made from stubs/database/B8ProDB.sql as the
''' build makes it, and B_system. SystemProperty.AppPath points at it.
''' </summary>
Public Module TestData
    Public ReadOnly Property RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))

    Public Function NewProgramFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ImageMasterTest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "B_db"))
        Directory.CreateDirectory(Path.Combine(folder, "B_system"))
        Dim info As New ProcessStartInfo("sqlite3", """" & Path.Combine(folder, "B_db", "B8ProDB.mdb") & """")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        Using p As Process = Process.Start(info)
            p.StandardInput.Write(File.ReadAllText(Path.Combine(RepoRoot, "stubs", "database", "B8ProDB.sql")))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        ImageMaster.SystemProperty.AppPath = folder
        ' The command line of a plain start for the sample property; a test's own switches follow.
        ImageMaster.DefineCommon._DreamBukkenNo = "1001"
        ImageMaster.DefineCommon._DreamEditMode = 0
        Return folder
    End Function
End Module

''' <summary>
''' Answers every message box that the program shows while it lives, and keeps their texts.
''' </summary>
Public Class MessageBoxAnswer
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly _answer As DialogResult
    Private ReadOnly _timer As New Timer With {.Interval = 100}

    Public Sub New(Optional answer As DialogResult = DialogResult.OK)
        _answer = answer
        AddHandler _timer.Tick, AddressOf AnswerBoxes
        _timer.Start()
    End Sub

    Private Sub AnswerBoxes(sender As Object, e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible Then
                Texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                box.DialogResult = _answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class

Public Module UiPump
    ''' <summary>Lets the forms run until the condition holds, for at most ten seconds.</summary>
    Public Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim limit As Date = Now.AddSeconds(10)
        Do Until condition() OrElse Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function
End Module
