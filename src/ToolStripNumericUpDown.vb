' Hosts a NumericUpDown so it can sit in a ToolStrip or StatusStrip, exposing Value, Minimum,
' Maximum and TextAlign as pass-through properties. The inner control's ValueChanged is hooked and
' unhooked through the host's subscribe and unsubscribe overrides and re-raised as this item's own
' ValueChanged.
Imports System.ComponentModel
Imports System.Windows.Forms.Design

<System.Windows.Forms.Design.ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.ToolStrip Or ToolStripItemDesignerAvailability.StatusStrip)> _
Public Class ToolStripNumericUpDown
	Inherits System.Windows.Forms.ToolStripControlHost

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New(ByVal container As System.ComponentModel.IContainer)
		' Runs the parameterless constructor first so the hosted control exists before the item
		' joins the container.
		MyClass.New()

		'Windows.Forms クラス作成デザイナのサポートに必要です
		If (container IsNot Nothing) Then
			container.Add(Me)
		End If

	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New(New NumericUpDown())

		'この呼び出しは、コンポーネント デザイナで必要です。
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
	End Sub

	''' <summary>
	''' Hidden from the property grid and from designer serialization, so generated code sets only
	''' the forwarding properties, never the inner control.
	''' </summary>
	<DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
			<Browsable(False)> _
	Public ReadOnly Property NumericUpDown() As NumericUpDown
		Get
			Return DirectCast(Me.Control, NumericUpDown)
		End Get
	End Property

#Region "数値設定プロパティ"

	Public Property Value() As Decimal
		Get
			Return NumericUpDown.Value
		End Get
		Set(ByVal value As Decimal)
			' NumericUpDown rejects a value outside Minimum..Maximum with
			' ArgumentOutOfRangeException, so set the range before the value.
			NumericUpDown.Value = value
		End Set
	End Property

	Public Property Minimum() As Decimal
		Get
			Return NumericUpDown.Minimum
		End Get
		Set(ByVal value As Decimal)
			NumericUpDown.Minimum = value
		End Set
	End Property

	Public Property Maximum() As Decimal
		Get
			Return NumericUpDown.Maximum
		End Get
		Set(ByVal value As Decimal)
			NumericUpDown.Maximum = value
		End Set
	End Property

	Public Property TextAlign() As HorizontalAlignment
		Get
			Return NumericUpDown.TextAlign
		End Get
		Set(ByVal value As HorizontalAlignment)
			NumericUpDown.TextAlign = value
		End Set
	End Property
#End Region

	Public Event ValueChanged As System.EventHandler
	Protected Sub OnValueChanged(ByVal sender As Object, ByVal e As EventArgs)
		' The inner control's sender is dropped; handlers receive this ToolStrip item instead.
		RaiseEvent ValueChanged(Me, e)
	End Sub

	Protected Overrides Sub OnSubscribeControlEvents(ByVal c As System.Windows.Forms.Control)
		MyBase.OnSubscribeControlEvents(c)
		' The base class calls this pair when the hosted control is attached or detached, so each
		' attach adds one handler and each detach removes it.
		AddHandler DirectCast(Me.Control, NumericUpDown).ValueChanged, AddressOf OnValueChanged
	End Sub
	Protected Overrides Sub OnUnsubscribeControlEvents(ByVal c As System.Windows.Forms.Control)
		MyBase.OnUnsubscribeControlEvents(c)
		RemoveHandler DirectCast(Me.Control, NumericUpDown).ValueChanged, AddressOf OnValueChanged
	End Sub

End Class
