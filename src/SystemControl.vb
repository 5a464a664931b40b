''' <summary>
''' A stateless facade. Each call creates a new SystemControlEx and forwards, so results match
''' it exactly. VBFindFolderName is not exposed here.
''' </summary>
Public Class SystemControl

    ''' <summary>
    ''' No argument is checked here: Nothing or empty strings reach SystemControlEx unchanged, and
    ''' any exception it throws propagates to the caller, since none of these wrappers catches
    ''' anything.
    ''' </summary>
    Public Function VBAddBackslash(ByVal strPathName As String) As String
        Dim r = (New SystemControlEx).VBAddBackslash(strPathName)
        Return r
    End Function
    Public Function VBRemoveBackslash(ByVal strPathName As String) As String
        Dim r = (New SystemControlEx).VBRemoveBackslash(strPathName)
        Return r
    End Function
    ''' <summary>
    ''' blnOption is forwarded untouched, so its meaning lives entirely in SystemControlEx; the same
    ''' holds for the flags of VBFindExtension and VBStrStr.
    ''' </summary>
    Public Function VBFindPathName(ByVal strFileName As String, ByVal blnOption As Boolean) As String
        Dim r = (New SystemControlEx).VBFindPathName(strFileName, blnOption)
        Return r
    End Function
    Public Function VBFindFileName(ByVal strFileName As String) As String
        Dim r = (New SystemControlEx).VBFindFileName(strFileName)
        Return r
    End Function
    Public Function VBFindExtension(ByVal strFileName As String, ByVal blnOption As Boolean) As String
        Dim r = (New SystemControlEx).VBFindExtension(strFileName, blnOption)
        Return r
    End Function
    Public Function VBRemoveExtension(ByVal strFileName As String) As String
        Dim r = (New SystemControlEx).VBRemoveExtension(strFileName)
        Return r
    End Function
    Public Function VBRenameExtension(ByVal strFileName As String, ByVal strExt As String) As String
        Dim r = (New SystemControlEx).VBRenameExtension(strFileName, strExt)
        Return r
    End Function
    Public Function VBStripPath(ByVal strPathName As String) As String
        Dim r = (New SystemControlEx).VBStripPath(strPathName)
        Return r
    End Function
    Public Function VBIsUNC(ByVal strPathName As String) As Boolean
        Dim r = (New SystemControlEx).VBIsUNC(strPathName)
        Return r
    End Function
    Public Function VBIsURL(ByVal strURL As String) As Boolean
        Dim r = (New SystemControlEx).VBIsURL(strURL)
        Return r
    End Function
    ''' <summary>
    ''' Taking Decimal rather than Long lets byte counts above Long's range pass through this layer
    ''' without overflow.
    ''' </summary>
    Public Function VBFormatKBSize(ByVal curByteSize As Decimal) As String
        Dim r = (New SystemControlEx).VBFormatKBSize(curByteSize)
        Return r
    End Function
    ''' <summary>
    ''' The Long millisecond count is passed as is, with no range or sign check at this layer.
    ''' </summary>
    Public Function VBFromTimeInterval(ByVal lngMiliSecond As Long) As String
        Dim r = (New SystemControlEx).VBFromTimeInterval(lngMiliSecond)
        Return r
    End Function
    Public Function VBStrStr(ByVal strFirst As String, ByVal strSrch As String, ByVal blnOption As Boolean) As String
        Dim r = (New SystemControlEx).VBStrStr(strFirst, strSrch, blnOption)
        Return r
    End Function
    ''' <summary>
    ''' Passes on the inverted result: False means success.
    ''' </summary>
    Public Function VBMakeSureDirectoryPathExists(ByVal strPathName As String) As Boolean
        ' No negation happens in this wrapper; the inversion lies in SystemControlEx's own result,
        ' so adding Not here would flip the meaning for every existing caller.
        Dim r = (New SystemControlEx).VBMakeSureDirectoryPathExists(strPathName)
        Return r
    End Function

End Class
