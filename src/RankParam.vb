' Defines MstRankInfo, one land rank master row passed through MstRank, and RankParam, a public
' add flag plus three integer settings.
Option Strict On
Option Explicit On

Public Class MstRankInfo

    Public Property RankNumber As Long
    Public Property ChangeFlagNumber As Long
    Public Property RankName As String
    Public Property SortNumber As Long

End Class

Public Class RankParam
    Public IsAddStatus As Boolean
    Public Property ParamAddES As Integer
    Public Property ParamAddJHS As Integer
    Public Property ParamAddLandmark As Integer
End Class
