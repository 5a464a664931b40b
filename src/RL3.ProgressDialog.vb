Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Threading

Namespace Global.RL3.Windows.Forms

    ''' <summary>
    ''' Progress window shown over an owner form while a long job runs on the owner's (UI) thread.
    ''' </summary>
    ''' <remarks>
    ''' The job blocks the UI thread and does not pump messages, so the window lives on a thread of
    ''' its own: Show starts that thread, which calls Run; Run builds the form and shows it with
    ''' ShowDialog, which returns only when Close closes it. Message, Value, TopMost and AllowCancel
    ''' store the value (Run applies it to a new form) and pass it to a form that is up through
    ''' BeginInvoke. Only the members ProgressDialogEx, MainMaster and frmImageSelect use are here.
    ''' </remarks>
    Public Class ProgressDialog

        ''' <summary>How long Show waits for the window to come up, and Close for it to go.</summary>
        Private Const WaitTimeout As Integer = 5000

        Protected _form As ProgressDialogForm = Nothing
        Protected _title As String = "処理中"
        Protected _message As String = String.Empty
        Protected _topmost As Boolean = False
        Protected _allowCancel As Boolean = False
        Protected _marqueeSpeed As Integer = 100
        Protected _progressStyle As ProgressBarStyle = ProgressBarStyle.Continuous
        Protected _minimum As Integer = 0
        Protected _maximum As Integer = 100
        Protected _value As Integer = 0
        Protected _ownerForm As Form = Nothing

        Private _thread As Thread = Nothing
        Private ReadOnly _activated As New ManualResetEvent(False)
        ' Set by Close. Until then Form_Closing refuses to close the window (Alt+F4 and the like),
        ' since the job that owns it is still running.
        Private _closeRequested As Boolean = False

        ''' <summary>Shows the dialog over owner and returns once it is up.</summary>
        Public Sub Show(ByVal owner As Form)
            If _thread IsNot Nothing AndAlso _thread.IsAlive Then
                ' Already showing (the callers reuse an instance until they close it).
                Return
            End If

            _ownerForm = owner
            _closeRequested = False
            _activated.Reset()

            _thread = New Thread(AddressOf ThreadMain)
            _thread.Name = "ProgressDialog"
            _thread.IsBackground = True
            _thread.SetApartmentState(ApartmentState.STA)
            _thread.Start()

            ' Wait until Message/Value can reach the form (its handle exists and it is visible).
            WaitUntil(Function() _activated.WaitOne(0) OrElse IsFormUp() OrElse Not _thread.IsAlive)
        End Sub

        ''' <summary>Closes the dialog and waits for its thread to end.</summary>
        Public Sub Close()
            _closeRequested = True

            Dim t As Thread = _thread
            If t Is Nothing Then
                Return
            End If

            ' Show normally returns with the form up; if it timed out, give the form a last chance.
            WaitUntil(Function() IsFormUp() OrElse Not t.IsAlive)
            ' DialogResult ends the modal form; Mono's Close() is refused while another modal form (frmImageSelect) is active.
            InvokeOnForm(Sub(f) f.DialogResult = DialogResult.Cancel)

            If t IsNot Thread.CurrentThread Then
                t.Join(WaitTimeout)
            End If
            _thread = Nothing
        End Sub

        ''' <summary>Keeps the window above other windows.</summary>
        Public Property TopMost() As Boolean
            Get
                Return _topmost
            End Get
            Set(ByVal value As Boolean)
                _topmost = value
                InvokeOnForm(Sub(f) f.TopMost = value)
            End Set
        End Property

        ''' <summary>Whether the cancel button is shown.</summary>
        Public Property AllowCancel() As Boolean
            Get
                Return _allowCancel
            End Get
            Set(ByVal value As Boolean)
                _allowCancel = value
                InvokeOnForm(Sub(f) f.CanceledButton.Visible = value)
            End Set
        End Property

        ''' <summary>Text above the progress bar.</summary>
        Public Property Message() As String
            Get
                Return _message
            End Get
            Set(ByVal value As String)
                _message = value
                InvokeOnForm(Sub(f) f.messageLabel.Text = value)
            End Set
        End Property

        ''' <summary>Progress bar position, kept within Minimum..Maximum (0..100 by default).</summary>
        Public Property Value() As Integer
            Get
                Return _value
            End Get
            Set(ByVal value As Integer)
                _value = Math.Max(_minimum, Math.Min(_maximum, value))
                Dim v As Integer = _value
                InvokeOnForm(Sub(f) f.processProgressBar.Value = v)
            End Set
        End Property

        ''' <summary>Builds the form and shows it; runs on the dialog's own thread and returns when it closes.</summary>
        Protected Overridable Sub Run()
            _form = New ProgressDialogForm

            _form.Text = _title
            _form.TopMost = _topmost

            AddHandler _form.CanceledButton.Click, AddressOf CanceledButton_Click
            AddHandler _form.Closing, AddressOf Form_Closing
            AddHandler _form.Activated, AddressOf Form_Activated

            _form.messageLabel.Text = _message
            _form.CanceledButton.Visible = _allowCancel

            _form.processProgressBar.MarqueeAnimationSpeed = _marqueeSpeed
            _form.processProgressBar.Style = _progressStyle
            _form.processProgressBar.Minimum = _minimum
            _form.processProgressBar.Maximum = _maximum
            _form.processProgressBar.Value = _value

            If _ownerForm IsNot Nothing Then
                _form.StartPosition = FormStartPosition.Manual
                _form.Left = _ownerForm.Left + (_ownerForm.Width - _form.Width) \ 2
                _form.Top = _ownerForm.Top + (_ownerForm.Height - _form.Height) \ 2
            End If

            _form.ShowDialog()

            _form.messageLabel.Text = String.Empty
            _form.processProgressBar.Value = 0
            _form.Dispose()
        End Sub

        ''' <summary>The cancel button: disables itself (no caller asks whether the job was cancelled).</summary>
        Protected Sub CanceledButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            If _form IsNot Nothing Then
                _form.CanceledButton.Enabled = False
            End If
        End Sub

        ''' <summary>Only Close may close the window; a user's close counts as cancel when allowed.</summary>
        Protected Sub Form_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
            If Not _closeRequested Then
                e.Cancel = True
                If _allowCancel Then
                    CanceledButton_Click(sender, EventArgs.Empty)
                End If
            End If
        End Sub

        ''' <summary>The window is up: releases Show.</summary>
        Protected Sub Form_Activated(ByVal sender As Object, ByVal e As EventArgs)
            _activated.Set()
        End Sub

        Private Sub ThreadMain()
            Try
                Run()
            Catch ex As Exception
                ' A failing progress window must not take the job or the application down.
                Trace.WriteLine("ProgressDialog: " & ex.ToString())
            Finally
                _activated.Set()
            End Try
        End Sub

        Private Function IsFormUp() As Boolean
            Dim f As ProgressDialogForm = _form
            Return f IsNot Nothing AndAlso Not f.IsDisposed AndAlso f.IsHandleCreated AndAlso f.Visible
        End Function

        Private Shared Sub WaitUntil(ByVal condition As Func(Of Boolean))
            Dim sw As Stopwatch = Stopwatch.StartNew()
            Do Until condition() OrElse sw.ElapsedMilliseconds > WaitTimeout
                Thread.Sleep(10)
            Loop
        End Sub

        ''' <summary>Runs action on the form's thread if the form is up, without waiting for it (a waiting Invoke can hang under Mono); does nothing otherwise.</summary>
        Private Sub InvokeOnForm(ByVal action As Action(Of ProgressDialogForm))
            Dim f As ProgressDialogForm = _form
            If f Is Nothing OrElse f.IsDisposed OrElse Not f.IsHandleCreated Then
                Return
            End If
            Try
                If f.InvokeRequired Then
                    f.BeginInvoke(New MethodInvoker(Sub() If Not f.IsDisposed Then action(f)))
                Else
                    action(f)
                End If
            Catch ex As ObjectDisposedException
                ' Closed in between: the stored value is used by the next Run.
            Catch ex As InvalidOperationException
                ' Handle gone in between: same.
            End Try
        End Sub

    End Class

End Namespace
