Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
    ''' <summary>
    ''' スタートアップ
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend Class MyApplication
        Public Controller As DefineCommon

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim sExcePath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
            Dim sExceFolder As String = System.IO.Path.GetDirectoryName(sExcePath)
            Dim nComLen As Long

            '//渡されたコマンドが０のときは パラメータがきていない
            If Me.CommandLineArgs.Count = 0 Then
                ' With no arguments the process ends with exit code 0 before any DefineCommon
                ' value is assigned.
                Environment.Exit(0)
            End If

            nComLen = 0
            Dim ArgUser As String = String.Empty
            ' When InitCommandLine reports success, all four values are copied. Otherwise only the
            ' property and user numbers are copied from cmbInfo, and edit mode and unique name
            ' keep their previous values.
            If CommandLineControl.InitCommandLine() Then
                DefineCommon._DreamBukkenNo = CommandLineControl.cmbInfo.StockNumber
                DefineCommon._DreamUserNumber = CommandLineControl.cmbInfo.SelectNumber
                DefineCommon._DreamEditMode = CommandLineControl.cmbInfo.IsReadBukkenMastMode
                DefineCommon._DreamUnName = CommandLineControl.cmbInfo.UniqueName
            Else
                DefineCommon._DreamBukkenNo = CommandLineControl.cmbInfo.StockNumber
                DefineCommon._DreamUserNumber = CommandLineControl.cmbInfo.SelectNumber
            End If

        End Sub


        ''' <summary>
        ''' アプリケーション終了イベントで排他ファイルの作成をする
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            Dim rtnData As String = String.Empty

            '//書き込み可能な時、更新系付箋作成（ReadWriteで開く where:mainform)

            If (DefineCommon._EstMastUpdate = True) Then
                '//排他制御をするためにファイルは無視する
                If (System.IO.File.Exists(DefineCommon._EstUpdateFile) = False) Then
                    ' The writer uses overwrite mode and is closed straight away, so it leaves an
                    ' empty file. This runs only when _EstMastUpdate is True and the file is not
                    ' already there.
                    Dim stream As New System.IO.StreamWriter(DefineCommon._EstUpdateFile, False, System.Text.Encoding.GetEncoding("shift_jis"))
                    stream.Close()
                    ' Shutdown then waits three seconds after creating the file, and only on this
                    ' path.
                    System.Threading.Thread.Sleep(3000)
                End If
            End If

        End Sub

    End Class

End Namespace
