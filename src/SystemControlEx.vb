''' <summary>
''' Provides string helpers for Windows paths, sizes and durations, built on the VB runtime's
''' 1-based InStr, InStrRev, Left and Mid. The path helpers find the last backslash or dot and cut
''' around it. VBFindFileName, VBStripPath and VBMakeSureDirectoryPathExists reuse VBFindPathName
''' and VBAddBackslash for that search.
''' </summary>
Public Class SystemControlEx

    Public Function VBAddBackslash(ByVal strPathName As String) As String
        ' Adds a backslash only if one is missing: "C:\a" becomes "C:\a\", and an empty string
        ' becomes "\".
        VBAddBackslash = strPathName & IIf(Right(strPathName, 1) <> "\", "\", "")
    End Function
    Public Function VBRemoveBackslash(ByVal strPathName As String) As String
        VBRemoveBackslash = If(Right(strPathName, 1) = "\", Left(strPathName, Len(strPathName) - 1), strPathName)
    End Function
    Public Function VBFindPathName(ByVal strFileName As String, ByVal blnOption As Boolean) As String
        '
        'blnOption = True の時、最後にバックスラッシュあり
        'blnOption = False の時、最後にバックスラッシュなし
        '
        If InStr(strFileName, "\") > 0 Then
            Dim lngFileName As Long
            ' For "C:\a\plan.rd" the last backslash is at position 5, so False keeps 4 characters
            ' ("C:\a") and True keeps 5 ("C:\a\"). With no backslash the input comes back
            ' unchanged.
            If blnOption = False Then
                lngFileName = InStrRev(strFileName, "\", -1, CompareMethod.Text) - 1
            Else
                lngFileName = InStrRev(strFileName, "\", -1, CompareMethod.Text)
            End If
            VBFindPathName = Left(strFileName, lngFileName)
        Else
            VBFindPathName = strFileName
        End If
    End Function
    ''' <summary>
    ''' File name without extension. For "C:\a\plan.rd", the 4 characters from position 6 up to
    ''' the last dot give "plan".
    ''' </summary>
    Public Function VBFindFileName(ByVal strFileName As String) As String
        Dim lngStartFileName As Long = 1
        If InStr(strFileName, "\") > 0 Then
            lngStartFileName = Len(VBFindPathName(strFileName, True)) + 1
        End If
        Dim lngDotPos As Long = InStrRev(strFileName, ".", -1, CompareMethod.Text)
        ' A dot found before the name start belongs to a folder, so the rest of the string is
        ' taken. "C:\a.b\plan" starts at 8, the dot at 5 is ignored, and 11 - 8 + 1 = 4 characters
        ' give "plan".
        Dim lngEndFileName As Long = If(lngDotPos >= lngStartFileName, lngDotPos - lngStartFileName, Len(strFileName) - lngStartFileName + 1)

        VBFindFileName = Mid(strFileName, lngStartFileName, lngEndFileName)
    End Function
    Public Function VBFindExtension(ByVal strFileName As String, ByVal blnOption As Boolean) As String
        '
        'blnOption = True の時、最後に"."を含む
        'blnOption = False の時、最後に"."を含まない
        '
        If InStr(strFileName, ".") > 0 Then
            Dim lngFileName As Long
            ' Uses the last dot anywhere in the string: for "plan.rd" it is at 5, so False starts
            ' at 6 ("rd") and True at 5 (".rd"). Without a dot the whole input comes back.
            If Not blnOption Then
                lngFileName = InStrRev(strFileName, ".", -1, CompareMethod.Text) + 1
            Else
                lngFileName = InStrRev(strFileName, ".", -1, CompareMethod.Text)
            End If
            VBFindExtension = Mid(strFileName, lngFileName)
        Else
            VBFindExtension = strFileName
        End If
    End Function
    Public Function VBRemoveExtension(ByVal strFileName As String) As String
        ' With no dot, InStrRev gives 0 and Left receives -1, which raises ArgumentException.
        ' VBRenameExtension inherits this and adds the dot itself, so "plan.rd" with "jpg" gives
        ' "plan.jpg".
        VBRemoveExtension = Left(strFileName, InStrRev(strFileName, ".", -1, CompareMethod.Text) - 1)
    End Function
    Public Function VBRenameExtension(ByVal strFileName As String, ByVal strExt As String) As String
        VBRenameExtension = Me.VBRemoveExtension(strFileName) + "." + strExt
    End Function
    Public Function VBStripPath(ByVal strPathName As String) As String
        '
        'パスから最終ファイル名を除く
        '
        Dim lngStartFileName As Long = 1
        If InStr(strPathName, "\") > 0 Then
            lngStartFileName = Len(VBFindPathName(strPathName, True)) + 1
        End If
        VBStripPath = Mid$(strPathName, lngStartFileName)
    End Function
    Public Function VBFindFolderName(ByVal strPathName As String) As String
        Dim pos As Long
        Dim str As String

        If Right(strPathName, 1) = "\" Then
            str = Left(strPathName, Len(strPathName) - 1)
        Else
            str = strPathName
        End If
        ' One trailing backslash is dropped first, so "C:\a\b\" and "C:\a\b" both give "b". With
        ' no backslash, pos is 0 and the whole string returns.
        pos = InStrRev(str, "\")
        VBFindFolderName = Mid(str, pos + 1, Len(str) - pos)
    End Function
    Public Function VBIsUNC(ByVal strPathName As String) As Boolean
        ' Looks for the first two characters inside "\\"; with a length over 1, this is true only
        ' for strings starting with two backslashes.
        VBIsUNC = (InStr("\\", Left(strPathName, 2)) > 0 And Len(strPathName) > 1)
    End Function
    Public Function VBIsURL(ByVal strURL As String) As Boolean
        VBIsURL = (InStr(strURL, "://") > 0 And Len(strURL) > 1)
    End Function
    Public Function VBFormatKBSize(ByVal curByteSize As Decimal) As String
        ' CInt rounds the quotient, so a unit is chosen once the value reaches about half of it:
        ' 600 bytes gives 0.586, which rounds to 1 and prints "0.59 KB".
        If CInt(curByteSize / 1099511627776.0) > 0 Then
            VBFormatKBSize = Format(Format(curByteSize / 1099511627776.0, "###,##0.##"), "") & " TB"
        ElseIf CInt(curByteSize / 1073741824.0) > 0 Then
            VBFormatKBSize = Format(Format(curByteSize / 1073741824.0, "###,##0.##"), "") & " GB"
        ElseIf CInt(curByteSize / 1048576.0) > 0 Then
            VBFormatKBSize = Format(Format(curByteSize / 1048576.0, "###,##0.##"), "") & " MB"
        ElseIf CInt(curByteSize / 1024) > 0 Then
            VBFormatKBSize = Format(Format(curByteSize / 1024, "###,##0.##"), "") & " KB"
        Else
            VBFormatKBSize = Format(curByteSize, "###,##0") & " ﾊﾞｲﾄ"
        End If
    End Function
    Public Function VBFromTimeInterval(ByVal lngMiliSecond As Long) As String
        On Error Resume Next
        Dim dblSecond As Double = (lngMiliSecond) / 1000
        If dblSecond <= 60 Then
            VBFromTimeInterval = Format(CLng(dblSecond), "#0") & "秒"
        ElseIf CLng(dblSecond) \ 60 > 60 Then
            Dim lngHour As Long = (CLng(dblSecond) \ 60) \ 60
            Dim lngMinutes As Long = CLng(dblSecond) \ 60 Mod 60
            VBFromTimeInterval = Format(lngHour, "#0") + "時間" + _
                                    IIf(lngMinutes > 0, Format(lngMinutes, "#0") + "分", "")
        Else
            Dim lngMinutes As Long = CLng(dblSecond) \ 60
            Dim lngSecond As Long = CLng(dblSecond) Mod 60
            VBFromTimeInterval = Format(lngMinutes, "#0") + "分" + _
                    IIf(lngSecond > 0, Format(lngSecond, "#0") + "秒", "")
        End If
    End Function
    Public Function VBStrStr(ByVal strFirst As String, ByVal strSrch As String, ByVal blnOption As Boolean) As String
        Dim lngPos As Long
        Dim strResult As String = strFirst

        ' False compares case-insensitively and True by exact characters. The result runs from the
        ' first match to the end, or is the whole input when nothing matches.
        If Not blnOption Then
            lngPos = InStr(strFirst, strSrch, CompareMethod.Text)
        Else
            lngPos = InStr(strFirst, strSrch, CompareMethod.Binary)
        End If

        If lngPos > 0 Then
            strResult = Mid$(strFirst, lngPos)
        End If

        VBStrStr = strResult
    End Function
    Public Function VBMakeSureDirectoryPathExists(ByVal strPathName As String) As Boolean
        On Error GoTo L0
        Dim i As Long
        Dim status As Boolean = True
        Dim strPath As String
        Dim strRoot As String
        Dim strTarget As String
        Dim aryDir() As String

        strPathName = VBAddBackslash(strPathName)
        strRoot = IO.Path.GetPathRoot(strPathName)
        strTarget = Mid(strPathName, Len(VBAddBackslash(strRoot)) + 1)
        ' The trailing backslash makes Split leave an empty last element, which the UBound - 1
        ' bound skips. "C:\a\b" yields "a", "b", "" and creates C:\a\ then C:\a\b\.
        aryDir = Split(strTarget, "\")

        strPath = VBAddBackslash(strRoot)
        For i = 0 To UBound(aryDir) - 1
            strPath = strPath & aryDir(i)
            strPath = VBAddBackslash(strPath)
            If IO.Directory.Exists(strPath) = False Then
                IO.Directory.CreateDirectory(strPath)
            End If
        Next i

        ' Returns False on success. Any error jumps to L0 with status still True and shows the
        ' error number and text.
        status = False

L0:
        If Err.Number Then
            MsgBox(CStr(Err.Number) & vbCrLf & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        End If
        Return status
    End Function

End Class
