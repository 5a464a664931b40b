''' <summary>
''' Provides the image effect tool as a toolbar user control implementing IImageTool, whose undo and
''' redo buttons hand the work to the owning frmImageShow. OwnerForm must hold that form before the
''' mouse-enter or click handlers run, because each of them calls into it directly. Read, Write and
''' Apply log a debug entry, and any exception from their Try block is logged as an error and thrown
''' again. The toolstrip's MouseEnter is wired in the constructor to the same focus handler the
''' control uses and is released on Disposed.
''' </summary>
Public Class ImageEffectTool
  Inherits UserControl
  Implements IImageTool

  ''' <summary>
  ''' 開いている画像の番号
  ''' </summary>
  Protected Friend Property FileIndex() As Long
    Get
      Return _fileIndex
    End Get
    Set(ByVal value As Long)
      _fileIndex = value
    End Set
  End Property
  ''' <summary>
  ''' Holds the FileIndex value. The default is 0, and the value is read and written only through
  ''' the property.
  ''' </summary>
  Private _fileIndex As Long = 0

  ''' <summary>
  ''' ツール名
  ''' </summary>
  Protected Friend ReadOnly Property ToolName() As String Implements IImageTool.ToolName
    Get
      Return "画像効果"
    End Get
  End Property

  ''' <summary>
  ''' オーナーフォーム
  ''' </summary>
  Protected Friend Property OwnerForm() As Form
    Get
      Return _ownerForm
    End Get
    Set(ByVal value As Form)
      ' Only a frmImageShow can become the owner: any other form makes the cast throw
      ' InvalidCastException. Assigning Nothing clears the owner.
      _ownerForm = CType(value, frmImageShow)
    End Set
  End Property
  Private _ownerForm As frmImageShow = Nothing

  ''' <summary>
  ''' 設定のReadを行う
  ''' </summary>
  ''' <param name="profile">設定情報　読み込み、書き込みを行うIniProfile</param>
  Protected Friend Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
    Logger.LogWrite(Me.Name + ".Read", Logger.MessageType.Debug, Nothing)
    Try
    Catch ex As Exception
      Logger.LogWrite(Me.Name + ".Read", Logger.MessageType.Err, ex)
      ' The logged exception is rethrown, so Read fails for its caller exactly as the body did.
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' 設定のWriteを行う
  ''' </summary>
  ''' <param name="profile">設定情報　読み込み、書き込みを行うIniProfile</param>
  Protected Friend Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
    Logger.LogWrite(Me.Name + ".Write", Logger.MessageType.Debug, Nothing)
    Try
    Catch ex As Exception
      Logger.LogWrite(Me.Name + ".Write", Logger.MessageType.Err, ex)
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' 設定変更時の処理を行う
  ''' </summary>
  Protected Friend Sub Apply() Implements IImageTool.Apply
    Logger.LogWrite(Me.Name + ".Apply", Logger.MessageType.Debug, Nothing)
    Try
    Catch ex As Exception
      Logger.LogWrite(Me.Name + ".Apply", Logger.MessageType.Err, ex)
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  Sub New()

    ' この呼び出しはデザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。
    AddHandler ToolStrip1.MouseEnter, AddressOf ImageEffectTool_MouseEnter
  End Sub

  Private Sub ImageSecretTool_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' Pairs with the AddHandler in the constructor and drops the toolstrip's reference to this
    ' control once it is disposed.
    RemoveHandler ToolStrip1.MouseEnter, AddressOf ImageEffectTool_MouseEnter
  End Sub

  ''' <summary>
  ''' マウスカーソルがツールに入ったとき親フォームにフォーカスがあたる
  ''' </summary>
  Private Sub ImageEffectTool_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
    ' Enabled is checked first, so a disabled owner never takes focus. Without an owner, this line
    ' raises NullReferenceException.
    If _ownerForm.Enabled Then _ownerForm.Focus()
  End Sub

  ''' <summary>
  ''' 元に戻す
  ''' </summary>
  Private Sub undoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles undoToolButton.Click
    Logger.LogWrite(Me.Name + ".undoToolButton_Click", Logger.MessageType.Debug, Nothing)
    ' Undo and redo are carried out by the owner form. This tool keeps no history of its own.
    _ownerForm.Undo()
  End Sub

  ''' <summary>
  ''' やり直し
  ''' </summary>
  Private Sub redoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles redoToolButton.Click
    Logger.LogWrite(Me.Name + ".redoToolButton_Click", Logger.MessageType.Debug, Nothing)
    _ownerForm.Redo()
  End Sub

End Class
