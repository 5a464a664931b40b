Namespace Global.RL3.Windows.Forms

    ''' <summary>
    ''' The window ProgressDialog shows: a message, a progress bar and a cancel button. ProgressDialog
    ''' (and derived dialogs) set the controls and handle their events, so the form has no code.
    ''' </summary>
    Public Class ProgressDialogForm

    End Class

End Namespace
