''' <summary>
''' Edits one image's full comment and easy comment, chosen by FileIndex, inside the image form
''' given as OwnerForm. Read must run after OwnerForm and FileIndex are set. It loads both comments
''' from a profile key for a new record, or otherwise from the owner's image table. It then fills
''' both combo boxes with rank entries, and Preset puts the comments into the text boxes. The loaded
''' values stay in _Comment and _EasyComment, so the TextChanged handlers can flag the owner form as
''' changed. The rank and refresh buttons edit the rank lists or copy a chosen entry into its text
''' box.
''' </summary>
Public Class ImageCommentTool
    Inherits System.Windows.Forms.UserControl
    Implements IImageTool

    ''' <summary>画像コメント</summary>
    Private _Comment As String
    ''' <summary>簡易画像コメント</summary>
    Private _EasyComment As String
    ''' <summary>ファイルインデックス</summary>
    Private _FileIndex As Long
    ''' <summary>、当クラスで使用する親フォーム</summary>
    Private _ownerForm As frmImageShow = Nothing

    Public Sub New()
        Me.InitializeComponent()
    End Sub

#Region "プロパティー定義"

    ''' <summary>画像コメント</summary>
    Public Property ImageComment() As String
        Get
            ' Reads the live text box, while the setter only stores the field, which reaches the
            ' text box when Preset runs.
            Return Me.txtImageComment.Text()
        End Get
        Set(ByVal Value As String)
            _Comment = Value
        End Set
    End Property

    ''' <summary>画像簡易コメント</summary>
    Public Property ImageEasyComment() As String
        Get
            Return Me.txtImageSimpleComment.Text()
        End Get
        Set(ByVal Value As String)
            _EasyComment = Value
        End Set
    End Property

    ''' <summary>自分のファイルインデックス</summary>
    Public Property FileIndex() As Long
        Get
            Return _FileIndex
        End Get
        Set(ByVal Value As Long)
            _FileIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' このツールの適用ボタンが押されたときの処理を行います
    ''' </summary>
    Public Sub Apply() Implements IImageTool.Apply

    End Sub
    ''' <summary>親フォーム</summary>
    Public Property OwnerForm() As Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal Value As Form)
            ' The value must be a frmImageShow, since it is stored in a field of that type.
            _ownerForm = Value
        End Set
    End Property

    ReadOnly Property ToolName() As String Implements IImageTool.ToolName
        Get
            Return "画像コメント"
        End Get
    End Property

#End Region

#Region "IImageTool I/F"
    ''' <summary>
    ''' プロパティを初期化します。
    ''' </summary>
    Public Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Dim dtImage As DataTable = Nothing
        Dim keyName As String
        ' Needs OwnerForm to be set first, because _ownerForm is used here without a null check.
        If _ownerForm.ShowType = ImageDefine.ImageShowMode.NewOpen Then
            '#特別に新規の場合
            keyName = "ImageDef"
            Dim kindID As String = String.Empty
            With profile
                .ApplicationName = "DefaultEasyComment"
                ' A BukkenSymbol outside 0 to 4 leaves kindID empty, so the key drops that part.
                Select Case _ownerForm.BukkenSymbol
                    Case 0
                        kindID = "_" & DefineCommon._ID_SYUBETU_KODATE
                    Case 1
                        kindID = "_" & DefineCommon._ID_SYUBETU_MANSYON
                    Case 2
                        kindID = "_" & DefineCommon._ID_SYUBETU_TOCHI
                    Case 3
                        kindID = "_" & DefineCommon._ID_SYUBETU_TATEZEN
                    Case 4
                        kindID = "_" & DefineCommon._ID_SYUBETU_TATEICHI
                End Select
                ' Example: BukkenSymbol 1 and FileIndex 3 give "ImageDef_" & _ID_SYUBETU_MANSYON &
                ' "_3", while symbol 7 gives "ImageDef_3".
                .KeyName = keyName & kindID & "_" & _FileIndex
                _EasyComment = .GetString("")
                _Comment = String.Empty
            End With
        Else
            dtImage = _ownerForm.dtImage
            ' With no rows or no matching row, both fields keep whatever they already held.
            If dtImage.Rows.Count <> 0 Then
                Dim Filter As String = String.Empty
                Dim grpKind As Integer = 0
                Dim img As Integer = 0
                grpKind = DefineCommon.gImageObj.Photo_GroupGet(_FileIndex)
                img = DefineCommon.gImageObj.Photo_OrderNumber(_FileIndex)
                ' Example: group 2 and order number 5 give "種類=2 AND  表示順=5"; only the first
                ' matching row is used.
                Filter = "種類=" & grpKind & " AND  表示順=" & img
                Using dvImage As New DataView(dtImage)
                    dvImage.RowFilter = Filter
                    If dvImage.Count <> 0 Then
                        _Comment = dvImage(0).Item("コメント").ToString
                        _EasyComment = dvImage(0).Item("簡易コメント").ToString

                    End If
                End Using
            End If
        End If
        ComboItemRead(Me.cmbComment)
        ComboItemRead(Me.cmbEazyComment)

        Preset()
    End Sub
#Region "comboにランク登録された項目を追加する"
    ''' <summary>
    ''' Fills a combo from GetRankSrch, using 1 for the combo named cmbComment and 2 for any other.
    ''' </summary>
    Private Sub ComboItemRead(ByVal cmb As ComboBox)
        Dim dbRank As New DBRank(Nothing, Nothing)
        Dim dt As DataTable = Nothing
        cmb.Items.Clear()
        Try
            Dim worker As String = ""
            If cmb.Name = "cmbComment" Then
                dt = dbRank.GetRankSrch(1, worker)
            Else
                dt = dbRank.GetRankSrch(2, worker)
            End If

            ' An empty result leaves the combo cleared, without even the blank first entry.
            If dt.Rows.Count = 0 Then
                Exit Sub
            End If
            ' The blank first entry lets the user pick no rank; rank names follow in table order.
            cmb.Items.Add("") '「」を先頭行に追加する
            Using dataview As New DataView(dt)
                With cmb
                    For i As Integer = 0 To dataview.Count - 1
                        .Items.Add(dataview(i).Item("ランク名称").ToString)
                    Next
                End With
            End Using
        Catch ex As Exception
            ' On an exception, the combo keeps whatever items were added before the failure.
            Exit Sub
        Finally
            dt = Nothing
        End Try
    End Sub
#End Region

    Public Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write

    End Sub
    Private Sub Preset()
        Me.txtImageComment.Text = _Comment
        Me.txtImageSimpleComment.Text = _EasyComment

        ' The Tag fields keep the loaded values alongside the text.
        Me.txtImageComment.Tag = _Comment
        Me.txtImageSimpleComment.Tag = _EasyComment
    End Sub
#End Region

#Region "画像コメントが手入力で書き換えたとき"
    Private Sub txtImageComment_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImageComment.TextChanged
        ' Preset sets the text equal to the field, so loading does not raise the flag; any
        ' differing text, typed or copied from a combo, does.
        If _Comment <> Me.txtImageComment.Text Then
            _ownerForm._imageChanged = True
        End If

    End Sub
#End Region

#Region "簡易画像コメントが手入力で書き換えたとき"
    Private Sub txtImageSimpleComment_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImageSimpleComment.TextChanged
        If _EasyComment <> Me.txtImageSimpleComment.Text Then
            _ownerForm._imageChanged = True
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Both buttons share this handler and are told apart by their caption text, so changing a
    ''' caption changes which list is edited.
    ''' </summary>
    Private Sub btnCommentRank1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommentRank.Click, btnCommentRank2.Click
        Dim btn As Button = DirectCast(sender, Button)
        Using frmgrp As New frmGroup
            If btn.Text = "画像コメント" Then
                frmgrp.ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment
            Else
                frmgrp.ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageEazyComment
            End If
            frmgrp.ShowDialog()
            ' The combo reloads only when the dialog reports an edit, which discards the current
            ' combo selection.
            If frmgrp.IsEdit = True Then
                If btn.Text = "画像コメント" Then
                    Me.ComboItemRead(Me.cmbComment)
                Else
                    Me.ComboItemRead(Me.cmbEazyComment)
                End If
            End If
        End Using
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click, btnRefresh2.Click
        Dim btn As Button
        Dim ret As Integer = 0
        btn = DirectCast(sender, Button)

        Dim choicecmb As String = String.Empty
        ' The refresh buttons are told apart by control Name instead of caption.
        If btn.Name = "btnRefresh" Then
            choicecmb = Me.cmbComment.Text
        Else
            choicecmb = Me.cmbEazyComment.Text
        End If

        ' A blank combo selection does nothing and shows no prompt.
        If choicecmb <> "" Then
            ret = MsgBox("選択されたコメントをテキストに反映しますが、よろしいですか？", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "コメント反映")
            ' The value 1 is the MsgBox result for OK, so Cancel leaves the text untouched.
            If ret = 1 Then
                If btn.Name = "btnRefresh" Then
                    Me.txtImageComment.Text = Me.cmbComment.Text
                Else
                    Me.txtImageSimpleComment.Text = Me.cmbEazyComment.Text
                End If
            End If
        End If

    End Sub


End Class
