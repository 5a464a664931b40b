''' <summary>
''' Prepares and launches the external RoomDraw3 program for a plan file and its image. The
''' properties store into Shared fields, so every instance sees the same paths and settings.
''' InstallPath and IsInstall read the current user's registry under SOFTWARE\PHOTRON. Run needs
''' PlanPath and ImagePath set first; it writes them to RDtoAD.ini in the install folder, then
''' starts RoomDraw3.exe and waits for it to exit.
''' </summary>
Public Class PlanRoomDraw
    Private Declare Function GetTickCount Lib "kernel32" () As Long

    ''' <summary>
    ''' Shared, so one helper object does the path string work for every instance.
    ''' </summary>
    Private Shared m_shlw As New SystemControl '共通関数

    Private Shared m_PlanPath As String
    Private Shared m_ImagePath As String
    Private Shared m_Delay As Long
    Private Shared m_tag As String

    Private Const REG_ROOMDRAW3 = "SOFTWARE\PHOTRON" '親フォルダ
    Private Const DOUBLEQUOTE As Int32 = &H22

    '*******************************************
    'プロパティ
    '*******************************************
    Public Property PlanPath() As String
        Get
            Return m_PlanPath
        End Get
        Set(ByVal value As String)
            m_PlanPath = value
        End Set
    End Property
    Public Property ImagePath() As String
        Get
            Return m_ImagePath
        End Get
        Set(ByVal value As String)
            m_ImagePath = value
        End Set
    End Property
    Public Property Delay() As Long
        Get
            Return m_Delay
        End Get
        Set(ByVal value As Long)
            m_Delay = value
        End Set
    End Property
    Public Property Tag() As String
        Get
            Return m_tag
        End Get
        Set(ByVal value As String)
            m_tag = value
        End Set
    End Property
    Public ReadOnly Property InstallPath() As String
        Get
            Dim strSubKey As String = REG_ROOMDRAW3 & "\ROOMDRAW3\ENVIRONMENT"
            Dim strWriteName As String = "Plot Dir"
            Dim strInstallPath As String = String.Empty

            Try
                Dim objReg As Microsoft.Win32.RegistryKey
                Dim objGetRegistry As String

                ' Reads the "Plot Dir" value under HKCU. A missing key makes OpenSubKey return
                ' Nothing, so GetValue raises the NullReferenceException handled below and the
                ' result is empty.
                objReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strSubKey)

                objGetRegistry = objReg.GetValue(strWriteName)
                objReg.Close()

                strInstallPath = objGetRegistry

            Catch exp As NullReferenceException
                strInstallPath = String.Empty
                Console.WriteLine("レジストリ［" & strSubKey & "］の［" & strWriteName & "］がありません！")
            End Try

            ' IIf evaluates both branches, so VBAddBackslash runs even on an empty path. A missing
            ' value (Nothing) also compares equal to "" here, so the property returns empty.
            Return IIf(strInstallPath <> "", m_shlw.VBAddBackslash(strInstallPath), "")
        End Get
    End Property
    '******************************************
    'パブリックメソッド
    '******************************************
    'RoomDraw3 がインストールされているかをリターンする
    Public Function IsInstall() As Boolean
        ' True only when the SETUP value exists, whatever it holds; a missing key ends in the
        ' NullReferenceException handler with False. The results pass through a String variable
        ' and convert back to Boolean on return.
        Dim strSubKey As String = REG_ROOMDRAW3 & "\AUTORUN\ROOMDRAW3"
        Dim strWriteName As String = "SETUP"
        Dim strInstallPath As String = False

        Try
            Dim objReg As Microsoft.Win32.RegistryKey
            Dim objGetRegistry As String

            objReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strSubKey)

            objGetRegistry = objReg.GetValue(strWriteName)
            objReg.Close()

            If objGetRegistry IsNot Nothing Then
                strInstallPath = True
            Else

                strInstallPath = False
            End If

        Catch exp As NullReferenceException
            strInstallPath = False
        End Try
        Return strInstallPath
    End Function
    'プランルームドロー利用かをリターンする
    Public Function IsUsing() As Boolean
        ' False only when the image file exists and the plan file does not; every other case,
        ' including neither file existing, gives True. Unset (Nothing) paths compare equal to ""
        ' and so also raise error 17.
        Dim isUse As Boolean = True
        'パス指定が不備ならエラー
        If (m_PlanPath = "") Or (m_ImagePath = "") Then
            Err.Raise(17)
        End If

        '画像のみ存在している時は、従来どおりの動き方
        If (IO.File.Exists(m_ImagePath) = True) AndAlso (IO.File.Exists(m_PlanPath) = False) Then
            isUse = False
        End If

        Return isUse
    End Function
    '指定されたパスを間取り、パスを登録してからプランルームドローを起動する
    Public Function Run() As Boolean

        ' Returns False once RoomDraw3 has run and exited. Returns True when it is not installed,
        ' or when an exception is caught and shown, including the one from the empty-path check.
        Dim m_InstallPath As String = String.Empty

        Dim isControl As Boolean = True
        Try
            'パス指定が不備ならエラー
            If ((m_PlanPath = "") Or (m_ImagePath = "")) Then
                Throw New Exception("要求された操作は実行できません")
            End If

            'RoomDraw3 のインストールディレクトリを取得。なｋったらエラー
            m_InstallPath = (Me.InstallPath)

            If (m_InstallPath <> "") And (IO.Directory.Exists(m_InstallPath)) = True Then

                ''RoomDraw3へ引き渡す予定のファイルパスを記録する
                Dim sw As New System.IO.StreamWriter _
                    (m_InstallPath & "RDtoAD.ini", False, _
                    System.Text.Encoding.GetEncoding("shift_jis"))
                ' RDtoAD.ini is overwritten in Shift-JIS with three lines: the plan's name from
                ' VBFindFileName, then the plan's folder and the image's folder from
                ' VBFindPathName with False.
                sw.WriteLine(m_shlw.VBFindFileName(m_PlanPath))
                sw.WriteLine(m_shlw.VBFindPathName(m_PlanPath, False))
                sw.WriteLine(m_shlw.VBFindPathName(m_ImagePath, False))
                sw.Close()

                Threading.Thread.Sleep(500)

                'RoomDraw3を起動する
                Using hProcess As New System.Diagnostics.Process
                    With hProcess.StartInfo
                        ' Not quoted: FileName is taken as one file, so an install folder containing
                        ' spaces still resolves.
                        .FileName = m_InstallPath & "RoomDraw3.exe"
                        .Arguments = "/RL"
                        ' Without the closing backslash, which Mono does not map when it changes folder.
                        .WorkingDirectory = m_InstallPath.TrimEnd("\"c)
                    End With
                    hProcess.Start()
                    ' Blocks this thread until RoomDraw3 closes, so the caller resumes only after
                    ' the user finishes there.
                    hProcess.WaitForExit()
                End Using

                ' Both exits reset the current directory to the application folder, the catch
                ' block included.
                System.IO.Directory.SetCurrentDirectory(
                                        Application.StartupPath)

                Return False
            Else
                MsgBox("RoomDraw3がインストールされていません", MsgBoxStyle.Critical, "エラー")
            End If

        Catch exp As Exception
            System.IO.Directory.SetCurrentDirectory(
                                 Application.StartupPath)
            MsgBox(exp.Message)
        End Try
        Return isControl
    End Function
End Class
