' Extends the base progress dialog with a second text line for transfer details. Run builds a
' ProgressDialogExForm from the inherited settings and adds the stored transfer text. It
' optionally centres the form on its owner, shows it modally and disposes it on close. Transfer
' may be set from any thread: it stores the text for the next Run and, if a form exists, marshals
' the label update to the form's thread.
Imports RL3.Windows.Forms

Public Class ProgressDialogEx
    Inherits ProgressDialog

    Protected _Transfer As String = String.Empty

    Protected Overrides Sub Run()
        _form = New ProgressDialogExForm

        _form.Text = _title
        _form.TopMost = _topmost

        ' Handle the necessary events.
        AddHandler _form.CanceledButton.Click, AddressOf CanceledButton_Click
        AddHandler _form.Closing, AddressOf Form_Closing
        AddHandler _form.Activated, AddressOf Form_Activated

        ' Initialize the form's objects.
        _form.messageLabel.Text = _message
        _form.CanceledButton.Visible = _allowCancel

        ' Initialize the ProgressBar.
        _form.processProgressBar.MarqueeAnimationSpeed = _marqueeSpeed
        _form.processProgressBar.Style = _progressStyle
        _form.processProgressBar.Minimum = _minimum
        _form.processProgressBar.Maximum = _maximum
        _form.processProgressBar.Value = _value

        With CType(_form, ProgressDialogExForm)
            ' Text set through Transfer before the form existed is applied here.
            .transferLabel.Text = _Transfer
        End With

        ' Check to see if we should center this form over its owner Form.
        If _ownerForm IsNot Nothing Then

            _form.StartPosition = FormStartPosition.Manual
            ' Integer-divides the size difference: an owner at Left 100 with Width 800 and a form
            ' 400 wide give Left 100 + 400 \ 2 = 300.
            _form.Left = _ownerForm.Left _
            + (_ownerForm.Width - _form.Width) \ 2
            _form.Top = _ownerForm.Top _
            + (_ownerForm.Height - _form.Height) \ 2

        End If

        ' Show the form.
        _form.ShowDialog()

        ' Reset the form's objects.
        _form.messageLabel.Text = String.Empty
        _form.processProgressBar.Value = 0

        ' Release resources.
        _form.Dispose()
    End Sub

    Public Overridable WriteOnly Property Transfer() As String
        Set(ByVal value As String)
            _Transfer = value

            If _form IsNot Nothing Then
                If _form.InvokeRequired = True Then
                    ' The new text travels as the sender argument, which TransferHandler writes
                    ' into the label.
                    _form.Invoke(New EventHandler(AddressOf TransferHandler), value, Nothing)
                Else
                    Me.TransferHandler(value, Nothing)
                End If
            End If
        End Set
    End Property
    Protected Overridable Sub TransferHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If _form IsNot Nothing And _form.IsDisposed = False Then
            Dim dlg = CType(_form, ProgressDialogExForm)
            dlg.transferLabel.Text = sender
        End If
    End Sub

End Class
