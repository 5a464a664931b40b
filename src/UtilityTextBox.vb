' A Windows Forms text box that filters typed and pasted characters. AvailableType sets the
' permitted-character set, IME mode, alignment and leave format together, while DeniedChars is
' stripped under every type. WndProc intercepts WM_CHAR and WM_PASTE and routes them to OnChar and
' OnPaste. OnEnter re-filters the existing text through GetPermitedString, and OnLeave reformats
' numeric text with LeaveFormat. Exceptions in these handlers are swallowed, so bad input leaves
' the text unchanged rather than failing.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.TextBox

Partial Public Class UtilityTextBox
    Protected Const GW_CHILD As Integer = 5
    Protected Const EM_SETREADONLY As Integer = &HCF
    Protected Const EM_EMPTYUNDOBUFFER As Integer = &HCD

    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Protected Shared Function SendMessage(ByVal hWnd As System.IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Protected Shared Function GetWindow(ByVal hwnd As System.IntPtr, ByVal wCmd As Integer) As System.IntPtr
    End Function

    ''' <summary>
    ''' When non-empty, this is a whitelist; empty means no whitelist filtering. Only the
    ''' AvailableType setter assigns it.
    ''' </summary>
    Protected _permitedChars As String = String.Empty
    ''' <summary>
    ''' Holds the menu present after construction so the ReadOnly setter can restore it after
    ''' swapping in an empty one.
    ''' </summary>
    Protected _contextMenu As ContextMenu = Nothing

    Enum EnumAvailableType
        None
        Number
        UInt
        Int
        UValue
        Value
    End Enum
    Protected _availableType As EnumAvailableType = EnumAvailableType.None
    Protected _defineChars As String = String.Empty
    ''' <summary>
    ''' Semicolon is denied by default and is removed after the whitelist pass, whatever
    ''' AvailableType is.
    ''' </summary>
    Protected _deniedChars As String = ";"
    Protected _leaveFormat As String = String.Empty

    Public Sub New()
        InitializeComponent()

        ' Must follow InitializeComponent so any menu assigned there is the one ReadOnly restores.
        Me._contextMenu = Me.ContextMenu
    End Sub

#Region "ユーザー定義プロパティ"
    <DefaultValue(GetType(EnumAvailableType), "None"), _
     Category("入力補助"), _
     Description("コントロールの入力タイプを取得または設定します。")> _
    Public Overloads Property AvailableType() As EnumAvailableType
        Get
            Return Me._availableType
        End Get
        Set(ByVal value As EnumAvailableType)
            ' Every assignment overwrites ImeMode, TextAlign, LeaveFormat and the permitted set,
            ' so a custom LeaveFormat has to be set after AvailableType.
            Select Case value
                Case EnumAvailableType.None
                    Me.ImeMode = Windows.Forms.ImeMode.NoControl
                Case Else
                    Me.ImeMode = Windows.Forms.ImeMode.Disable
            End Select

            Select Case value
                Case EnumAvailableType.UInt, EnumAvailableType.Int, EnumAvailableType.UValue, EnumAvailableType.Value
                    Me.TextAlign = HorizontalAlignment.Right
                Case Else
                    Me.TextAlign = HorizontalAlignment.Left
            End Select

            Select Case value
                Case EnumAvailableType.UInt, EnumAvailableType.Int
                    ' Example: UInt text "1234567" becomes "1,234,567" on leave, and Value text
                    ' "1234.5" becomes "1,234.50".
                    Me.LeaveFormat = "#,##0"
                Case EnumAvailableType.UValue, EnumAvailableType.Value
                    Me.LeaveFormat = "#,##0.00"
                Case Else
                    Me.LeaveFormat = String.Empty
            End Select

            Select Case value
                Case EnumAvailableType.Number
                    ' Number shares the UInt digit set but keeps left alignment and an empty
                    ' LeaveFormat, so OnLeave reformats it only if LeaveFormat is set explicitly.
                    Me._permitedChars = "0123456789"
                Case EnumAvailableType.UInt
                    Me._permitedChars = "0123456789"
                Case EnumAvailableType.Int
                    ' Signs are accepted at any position, so "1-2" can be typed; Decimal.Parse in
                    ' OnLeave then throws and the text stays as typed.
                    Me._permitedChars = "0123456789+-"
                Case EnumAvailableType.UValue
                    Me._permitedChars = "0123456789."
                Case EnumAvailableType.Value
                    Me._permitedChars = "0123456789.+-"
                Case Else
                    Me._permitedChars = String.Empty
            End Select

            Me._availableType = value
        End Set
    End Property

    <Description("ユーザ定義の入力許可文字を取得または設定します。AvailableType が UserDefine に設定されている場合のみ有効です。"), _
     Category("入力補助"), _
     DefaultValue("")> _
    Public Property DefineChars() As String
        Get
            Return _defineChars
        End Get
        Set(ByVal value As String)
            _defineChars = value
        End Set
    End Property

    <Category("入力補助"), _
     Description("常に禁止する入力文字を取得または設定します。"), _
     DefaultValue(";")> _
    Public Property DeniedChars() As String
        Get
            Return _deniedChars
        End Get
        Set(ByVal value As String)
            _deniedChars = value
        End Set
    End Property

    <Category("入力補助"), _
     DefaultValue(""), _
     Description("コントロールがフォーカスを失った際の再フォーマットの書式を取得または設定します。")> _
    Public Property LeaveFormat() As String
        Get
            Return Me._leaveFormat
        End Get
        Set(ByVal value As String)
            Me._leaveFormat = value
        End Set
    End Property

    <Category("動作"), _
     Description("エディットコントロールの中の文字列を変更できるかどうかを設定します。"), _
     DefaultValue(False)> _
    Public Shadows Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' An empty menu stands in while read-only; clearing the flag restores the menu
            ' captured in the constructor.
            If value Then
                Me.ContextMenu = New System.Windows.Forms.ContextMenu
            Else
                Me.ContextMenu = Me._contextMenu
            End If
            ' Empties the undo buffer of the handle's first child window before the read-only
            ' state changes.
            SendMessage(GetWindow(Me.Handle, GW_CHILD), EM_EMPTYUNDOBUFFER, CInt(value), &H0)
            MyBase.ReadOnly = value
        End Set
    End Property
#End Region

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        Try
            ' Text assigned while unfocused is re-filtered on entry against the current permitted
            ' set, denied set and MaxLength.
            Me.Text = Me.GetPermitedString(Me.Text)
        Catch
        End Try

        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        ' An empty LeaveFormat skips reformatting, and None never reaches the parse because it is
        ' not in the case list.
        If Me.LeaveFormat <> String.Empty Then
            Try
                Select Case Me._availableType
                    Case EnumAvailableType.Number, EnumAvailableType.UInt, EnumAvailableType.Int, EnumAvailableType.UValue, EnumAvailableType.Value
                        If Me.Text <> "" Then
                            ' Parsing follows the current culture; text it cannot parse throws and
                            ' is left unchanged.
                            Dim num As Decimal = Decimal.Parse(Me.Text)
                            Me.Text = num.ToString(LeaveFormat)
                        End If
                End Select
            Catch
            End Try
        End If

        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Windows.Forms.Message)
        Select Case m.Msg
            ' WM_CHAR: a character marked handled returns without reaching the base, so the edit
            ' control never inserts it.
            Case &H102
                Dim e As New Windows.Forms.KeyPressEventArgs(ChrW(m.WParam.ToInt32))
                Me.OnChar(e)
                If e.Handled Then
                    Return
                End If
            ' WM_PASTE never reaches the base; OnPaste inserts the filtered text itself, so
            ' pasting is filtered even under None.
            Case &H302 '貼り付け
                Me.OnPaste(New EventArgs)

                Return
        End Select
        MyBase.WndProc(m)
    End Sub

    <Description("文字列がクライアント領域に送信された時に呼び出されます")> _
    Protected Overridable Sub OnChar(ByVal e As KeyPressEventArgs)
        Try
            ' CR, LF, backspace, tab and Ctrl+A/C/V/X/Z pass through; every other control
            ' character is blocked.
            If Char.IsControl(e.KeyChar) Then
                Select Case e.KeyChar
                    Case ControlChars.Cr, ControlChars.Lf '改行
                        Return
                    Case ControlChars.Back, ControlChars.Tab, ChrW(&H1), ChrW(&H3), ChrW(&H16), ChrW(&H18), ChrW(&H1A)
                        Return
                    Case Else
                        e.Handled = True
                        Return
                End Select
            End If

            ' The denied check runs first, so a character in both sets is blocked.
            If DeniedChars <> String.Empty Then
                If DeniedChars.IndexOf(e.KeyChar) >= 0 Then
                    e.Handled = True
                    Return
                End If
            End If

            ' With an empty permitted set, any character not denied is accepted.
            If Me._permitedChars <> String.Empty Then
                If Me._permitedChars.IndexOf(e.KeyChar) < 0 Then
                    e.Handled = True
                    Return
                End If
            End If
        Catch
        End Try
    End Sub

    <Description("[貼り付け]した時に呼び出されます")> _
    Protected Overridable Sub OnPaste(ByVal e As EventArgs)
        Try
            ' Non-text clipboard data yields Nothing, ToString throws, and the Catch turns the
            ' paste into a no-op.
            Dim src As String = Clipboard.GetDataObject.GetData(DataFormats.Text).ToString()
            If src <> String.Empty Then
                ' Replaces the selection or inserts at the caret; the length limit inside
                ' GetPermitedString applies to the pasted text alone, independent of existing
                ' text.
                Me.SelectedText = Me.GetPermitedString(src)
            End If
        Catch
        End Try
    End Sub

    Protected Overridable Function GetPermitedString(ByVal src As String) As String
        Dim dest As String = String.Empty
        ' Keeps the order of accepted characters, for example Int turns "+1,2a3" into "+123".
        If Me._permitedChars <> String.Empty Then
            Dim c As Char
            For Each c In src
                If Me._permitedChars.IndexOf(c) >= 0 Then
                    dest &= c
                End If
            Next
        Else
            dest = src
        End If

        If Me.DeniedChars <> String.Empty Then
            Dim c As Char
            ' Denied removal follows the whitelist, for example "1;2" under None becomes "12".
            For Each c In Me.DeniedChars
                dest = dest.Replace(CStr(c), String.Empty)
            Next
        End If

        ' A MaxLength of 0 disables truncation here.
        If dest.Length > Me.MaxLength AndAlso Me.MaxLength > 0 Then
            dest = dest.Substring(0, Me.MaxLength)
        End If

        Return dest
    End Function
End Class
