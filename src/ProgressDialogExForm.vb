''' <summary>
''' The window ProgressDialogEx shows: the RL3 progress window plus a transfer line under the bar.
''' </summary>
Public Class ProgressDialogExForm

End Class
