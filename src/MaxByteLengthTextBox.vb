' Limits a TextBox by the Shift_JIS byte count of its text rather than its character count.
' WndProc intercepts the character message and passes it to OnChar, which cancels a keystroke
' whose bytes would push the text past MaxByteLength once the selection is replaced. It also
' intercepts the paste message and, when MaxLength alone cannot hold the limit, lets OnPaste
' insert only as much clipboard text as fits. The shadowed ReadOnly swaps in an empty context menu
' while the box is read-only.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Text

Public Class MaxByteLengthTextBox
	Inherits System.Windows.Forms.TextBox

#Region "メンバー定数"
	Protected Const GW_CHILD As Integer = 5
	Protected Const EM_SETREADONLY As Integer = &HCF
	Protected Const EM_EMPTYUNDOBUFFER As Integer = &HCD
#End Region

#Region "メンバー変数"
	''' <summary>
	''' Captures the menu present when the field initialises, so the ReadOnly setter can restore it
	''' after swapping in an empty one.
	''' </summary>
	Protected _contextMenu As ContextMenu = Me.ContextMenu
	Protected _maxByteLength As Integer = 65535
#End Region

#Region "API関数宣言"
	<DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
	Protected Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

	End Function
	<DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
	Protected Shared Function GetWindow(ByVal hWnd As IntPtr, ByVal wCmd As Integer) As IntPtr

	End Function
#End Region

#Region "取り扱う文字の最大バイト数"
	<Description("エディット コントロールに入力できる最大文字バイト数を指定します。")> _
	<Category("動作")> _
	<DefaultValue(65535)> _
	Public Overridable Property MaxByteLength() As Integer
		Get
			Return _maxByteLength
		End Get
		Set(ByVal value As Integer)
			If _maxByteLength <> value Then
				_maxByteLength = value
			End If
		End Set
	End Property
#End Region

	<DefaultValue(False)> _
	<Description("エディットコントロールの中の文字列を変更できるかどうかを設定します。")> _
	<Category("動作")> _
	Public Shadows Property [ReadOnly]() As Boolean
		Get
			Return MyBase.ReadOnly
		End Get
		Set(ByVal value As Boolean)
			If value Then
				Me.ContextMenu = New ContextMenu()
			Else
				Me.ContextMenu = _contextMenu
			End If
			' Me.Handle creates the window handle if none exists yet; -1 turns read-only on and 0
			' turns it off, before the base property is updated.
			SendMessage(Me.Handle, EM_SETREADONLY, If(value, -1, 0), 0)
			MyBase.ReadOnly = value
		End Set
	End Property

#Region "Windowsのメッセージ処理"
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		Select Case m.Msg
			Case &H102
				' WParam carries the typed character; if OnChar marks it Handled, the message
				' never reaches the base TextBox and the character is not inserted.
				Dim e As New KeyPressEventArgs(ChrW(m.WParam.ToInt32()))
				OnChar(e)
				If e.Handled Then
					Return
				End If
				Exit Select

			Case &H302
				' Shift_JIS uses at most two bytes per character, so when MaxLength * 2 does not
				' exceed MaxByteLength the character limit already keeps the bytes in range and
				' the normal paste runs; with the default MaxLength 32767, 65534 is not above
				' 65535.
				If MyBase.MaxLength * 2 > MaxByteLength Then
					OnPaste(New System.EventArgs())
					Return
				End If
				Exit Select
		End Select

		MyBase.WndProc(m)
	End Sub
#End Region

#Region "キー入力時にテキストボックスに入力可能かを判断"
	Protected Overridable Sub OnChar(ByVal e As KeyPressEventArgs)
		' Any exception here leaves e.Handled False, so the keystroke goes through unchecked.
		Try
			'Ctrl or Alt キーの可能性を排除
			If Char.IsControl(e.KeyChar) Then
				Return
			End If

			'テキストボックスの現在のサイズと入力された文字数
			Dim NAGASA, NYUURYOKU, HANNOU As Integer
			Dim sjisEnc As [Encoding] = [Encoding].GetEncoding("Shift_JIS")
			'ここにはSJISに対応する例外処理（万ー対応できない場合に救える）
			NAGASA = sjisEnc.GetByteCount(Me.Text)
			NYUURYOKU = sjisEnc.GetByteCount(e.KeyChar.ToString())
			HANNOU = sjisEnc.GetByteCount(Me.SelectedText)
			'反応コードを記述エリア
			'選択部分が取り換わるので、ｍｅ．SelectedTextを文字数から引いてやる必要があります。
			If NAGASA + NYUURYOKU - HANNOU > MaxByteLength Then
				e.Handled = True
			End If
		Catch
			' ignore
		End Try
	End Sub
#End Region

#Region "クリップボードから貼り付け時の処理"
	Protected Overridable Sub OnPaste(ByVal e As System.EventArgs)
		Try
			Dim NUMBER As Integer 'クリップボードにある文字数のバイト数
			Dim clipboardData As Object = Clipboard.GetDataObject().GetData(DataFormats.Text)
			If clipboardData Is Nothing Then
				Return
			End If
			'アンダーの文字列にコピーデータを代入(元の文字列も残す)
			Dim HIKISUU_moto As [Encoding] = [Encoding].GetEncoding("Shift_JIS")
			Dim HIKISUU_han As String = clipboardData.ToString()
			Dim TOTAL, KOREKARA, HANNOU As Integer


			'ここにはSJISに対応する例外処理（万ー対応できない場合に救える）
			TOTAL = HIKISUU_moto.GetByteCount(Me.Text)
			NUMBER = HIKISUU_moto.GetByteCount(HIKISUU_han)
			HANNOU = HIKISUU_moto.GetByteCount(Me.SelectedText)
			' Room left once the selection is removed: limit 10, text 8 bytes, selection 2 bytes
			' gives 10 - (8 - 2) = 4; zero or less drops the paste.
			KOREKARA = MaxByteLength - (TOTAL - HANNOU)

			'反応コードを記述
			'コピーデータで置き換える
			'コピーデータの文字数と置き換える文字数を比較してコピーデータが少なければ
			'そのまま置き換え
			If KOREKARA <= 0 Then
				Return
			End If
			If KOREKARA >= NUMBER Then
				'クリップボードにあるデータがSelectする文字数より小さい場合
				Me.SelectedText = HIKISUU_han
				Return
			End If
			'クリップボードにあるデータがSelectする文字数より大きい場合
			'超えない文字数だけコピー
			Dim MOJISUU As Integer = 0
			' Grows the prefix one character at a time while it fits; with room 4 and clipboard
			' "abあい" the prefixes cost 1, 2, 4, 6, so "abあ" is inserted.
			Do While MOJISUU < HIKISUU_han.Length AndAlso HIKISUU_moto.GetByteCount(HIKISUU_han.Substring(0, MOJISUU + 1)) <= KOREKARA
				MOJISUU += 1
			Loop
			Me.SelectedText = HIKISUU_han.Substring(0, MOJISUU)
		Catch
			' ignore
		End Try

	End Sub
#End Region
End Class
