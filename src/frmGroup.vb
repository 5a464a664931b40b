''' <summary>
''' Maintains a list of rank names in the dgvRank grid for one of two sets, chosen by ImageMode:
''' ImageComment reads and writes set 1, and any other mode uses set 2. ImageMode must be assigned
''' before the form loads, because the Load handler uses it to fetch rows, format the grid and pick
''' the title and name length. Double-clicking a row copies that record into _mstRankInfo and
''' switches the buttons to update and delete, while Init clears the selection and returns to add
''' mode. Add, update and delete go through _mstRank and then reload the grid. The four sort buttons
''' reorder the bound DataTable in memory, and that order is written back on update and when the
''' form closes.
''' </summary>
Public Class frmGroup

    ''' <summary>
    ''' Set to True after any successful add, update, delete or sort; nothing in this form resets it
    ''' to False.
    ''' </summary>
    Public Property IsEdit() As Boolean
        Get
            Return _IsEdit
        End Get
        Set(ByVal value As Boolean)
            _IsEdit = value
        End Set
    End Property
    Private _IsEdit As Boolean


    ''' <summary>
    ''' Selects which set of rank rows the form works on; Load and every reload read it, so it has
    ''' to be assigned before the form is first shown.
    ''' </summary>
    Public Property ImageMode As DGVMolding.DATAGRIDVIEW_TYPE
        Get
            Dim mode As DGVMolding.DATAGRIDVIEW_TYPE = _ImageMode
            Return mode
        End Get
        Set(ByVal value As DGVMolding.DATAGRIDVIEW_TYPE)
            _ImageMode = value
        End Set
    End Property
    ''' <summary>
    ''' マスタアクセスクラス
    ''' </summary>
    ''' <remarks></remarks>
    Private _mstRank As New MstRank

    ''' <summary>
    ''' マスタ1レコード取得データ保持クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private _mstRankInfo As MstRankInfo

    ''' <summary>
    '''  編集モード付値
    ''' </summary>
    ''' <remarks></remarks>
    Private _ImageMode As DGVMolding.DATAGRIDVIEW_TYPE

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        AddHandler Me.FormClosed, AddressOf Form_Exit
        ' All four sort buttons share one handler, which tells them apart by the button's Name, so
        ' renaming a button in the designer stops its sort kind from being chosen.
        AddHandler btnTop.Click, AddressOf SortButton_Click
        AddHandler btnUp.Click, AddressOf SortButton_Click
        AddHandler btnDown.Click, AddressOf SortButton_Click
        AddHandler btnBottom.Click, AddressOf SortButton_Click
    End Sub

    ''' <summary>
    ''' フォームクロース(閉じ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form_Exit(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Detaches the handlers that the constructor attached, once the form has closed.
        RemoveHandler Me.FormClosed, AddressOf Form_Exit
        RemoveHandler btnTop.Click, AddressOf SortButton_Click
        RemoveHandler btnUp.Click, AddressOf SortButton_Click
        RemoveHandler btnDown.Click, AddressOf SortButton_Click
        RemoveHandler btnBottom.Click, AddressOf SortButton_Click
    End Sub

    ''' <summary>
    ''' ソート用ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SortButton_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' With no rows there is no current row to move, so nothing is sorted.
        If dgvRank.RowCount = 0 Then
            Exit Sub
        End If

        Dim btnSort As Button = CType(sender, Button)
        Dim moveCell As Integer
        Dim rowCount As Integer
        Dim sortTbl As New SortTable
        Dim sortKind As SortTable.SortType

        '選択されているリストがどこのセルかを取得する
        Call dgvRank.Select()
        moveCell = dgvRank.CurrentRow.Index
        ' Despite its name this holds the last valid row index; it is used below both as the upper
        ' bound and as the Bottom target.
        rowCount = dgvRank.Rows.Count - 1

        '押されたボタンによって処理を変更
        Select Case btnSort.Name
            Case "btnTop"
                sortKind = SortTable.SortType.Top
            Case "btnUp"
                sortKind = SortTable.SortType.Up
            Case "btnDown"
                sortKind = SortTable.SortType.Down
            Case "btnBottom"
                sortKind = SortTable.SortType.Bottom
        End Select

        ' DataSort receives the bound table, the sort kind and the current row index, and returns
        ' a reordered table that replaces the DataSource; the grid is then formatted again, as
        ' after every reload in this form.
        dgvRank.DataSource = sortTbl.DataSort(CType(dgvRank.DataSource, DataTable), sortKind, moveCell)
        DGVMolding.DataGridViewMolding(dgvRank, _ImageMode)

        ' Works out where the moved row now sits so it can be reselected; e.g. with 5 rows and row
        ' 2 current, Up gives 1, Down gives 3, Top gives 0 and Bottom gives 4.
        Select Case sortKind
            Case SortTable.SortType.Top
                moveCell = 0
            Case SortTable.SortType.Up
                moveCell = moveCell - 1
            Case SortTable.SortType.Down
                moveCell = moveCell + 1
            Case SortTable.SortType.Bottom
                moveCell = rowCount
        End Select

        '選択されている部分にフォーカスを移し選択状態にする
        If moveCell >= 0 AndAlso moveCell <= rowCount Then
            ' An in-range target is made current and selected. Up on row 0 gives -1 and falls to
            ' the first-row branch, while Down on the last row gives rowCount + 1 and falls to the
            ' last-row branch.
            dgvRank.CurrentCell = dgvRank.Rows(moveCell).Cells(0)
            dgvRank.Rows(moveCell).Selected = True
        ElseIf moveCell <= 0 Then
            '移動結果が０より少なかった場合
            dgvRank.CurrentCell = dgvRank(0, 0)
        ElseIf moveCell >= rowCount Then
            '移動結果が行数より大きい場合
            dgvRank.CurrentCell = dgvRank.Rows(rowCount).Cells(0)
        End If

        sortTbl.Dispose()
        sortTbl = Nothing
        ' A reorder counts as an edit even though it is only saved when the display order is
        ' written back.
        _IsEdit = True

    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init()

        '名称TEXTBOX
        txtName.Text = String.Empty
        '追加ボタン
        btnAdd.Enabled = True
        '更新ボタン
        btnUpdate.Enabled = False
        '削除ボタン
        btnDelete.Enabled = False
        '選択データをNullクリア
        _mstRankInfo = Nothing

    End Sub

    ''' <summary>
    ''' 名称重複チェック
    ''' </summary>
    ''' <param name="name">チェックする名称</param>
    ''' <returns>True:重複してる,False:重複してない</returns>
    ''' <remarks></remarks>
    Private Function CheckGroupName(ByVal name As String) As Boolean
        ' Duplicates are looked up in the grid's bound DataTable rather than through _mstRank, so
        ' the check only sees rows of the set currently loaded.
        Dim dt As DataTable = CType(dgvRank.DataSource, DataTable)
        Dim rows As DataRow()

        '検索条件設定
        rows = dt.Select("ランク名称 = '" & Replace(name, "'", "''") & "'")

        ' The filter wraps the name in single quotes and doubles any embedded quote, so O'Neil is
        ' searched as 'O''Neil'; any match shows a warning and returns True.
        If rows.Length >= 1 Then
            Dim msg As String

            msg = "入力されたコメントは既に登録されています。"
            MessageBox.Show(msg, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' ロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Init runs first so the form starts in add mode with no record selected.
        Call Init()
        '活用記録区分1
        If _ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment Then

            dgvRank.DataSource = _mstRank.GetRankMst(1)

        Else
            dgvRank.DataSource = _mstRank.GetRankMst(2)
        End If

        Call DGVMolding.DataGridViewMolding(dgvRank, _ImageMode)

        ' The first row is scrolled to and selected only when the set is non-empty, because index
        ' 0 would not exist otherwise.
        If dgvRank.Rows.Count <> 0 Then
            dgvRank.FirstDisplayedScrollingRowIndex = 0
            dgvRank.Rows(0).Cells(0).Selected = True
        End If

        'ボタンタイトル動的処理
        If _ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment Then
            ' The title and the maximum name length also follow the mode: 50 characters for
            ' ImageComment and 10 otherwise.
            Me.Text = "画像コメント"
            Me.txtName.MaxLength = 50
        Else
            Me.Text = "簡易画像コメント"
            Me.txtName.MaxLength = 10
        End If

    End Sub

    ''' <summary>
    ''' フォームクローズイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmGroup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Writes the grid's current row order back on every close, whether or not anything
        ' changed, so that sorts made with the buttons persist.
        _mstRank.UpdateDisplayOrder(dgvRank, _ImageMode)

    End Sub

    ''' <summary>
    ''' 新規ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' Discards the current selection and returns the buttons to add mode.
        Call Init()
    End Sub

    ''' <summary>
    ''' 追加ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        If txtName.Text = String.Empty Then
            '名称が未入力の場合,警告メッセージを表示し処理を抜ける
            MessageBox.Show("名称を入力してください", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The duplicate check runs only when rows exist; with an empty grid there is nothing to
        ' collide with.
        If dgvRank.Rows.Count <> 0 Then
            'グループ名称重複チェック
            If CheckGroupName(txtName.Text) Then
                'グループ名称が重複してたら処理を抜ける
                Exit Sub
            End If

        End If

        _mstRankInfo = New MstRankInfo()
        _mstRankInfo.RankName = txtName.Text       'グループ名称

        '追加モードにより値を付与
        If _ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment Then
            ' The set number is stored as the record's ChangeFlagNumber, using the same value that
            ' is passed to GetRankMst for this mode.
            _mstRankInfo.ChangeFlagNumber = 1
        Else
            _mstRankInfo.ChangeFlagNumber = 2
        End If

        If _mstRank.AddRankMst(_mstRankInfo) = True Then
            'マスタコントロールに追加成功
            'データグリッドに追加データ反映
            '追加モードにより値を付与
            If _ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment Then
                dgvRank.DataSource = _mstRank.GetRankMst(1)
            Else
                dgvRank.DataSource = _mstRank.GetRankMst(2)
            End If

            DGVMolding.DataGridViewMolding(dgvRank, _ImageMode)

            '初期化
            Call Init()

            ' After the reload and after Init clears the selection, the last row becomes current.
            dgvRank.CurrentCell = dgvRank.Rows(dgvRank.Rows.Count - 1).Cells(0)

            _IsEdit = True
        Else
            '追加失敗
            '警告メッセージを表示し処理を抜ける
            MessageBox.Show("データの登録が失敗しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' 更新ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim rowIndex As Integer

        If txtName.Text = String.Empty Then
            '新しい名称が未入力の場合,警告メッセージを表示し処理を抜ける
            MessageBox.Show("名称を入力してください", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' _mstRankInfo is filled here because the update button is enabled only after a
        ' double-click fills it. The duplicate check is skipped when the name is unchanged, since
        ' otherwise the record would match itself.
        If txtName.Text <> _mstRankInfo.RankName Then
            '更新モードの場合,
            'グループ名称重複チェック
            If CheckGroupName(txtName.Text) Then
                'グループ名称が重複してたら処理を抜ける
                Exit Sub
            End If

        End If

        _mstRankInfo.RankName = txtName.Text       'グループ名称

        Call dgvRank.Select()
        ' The row index is captured before the reload so the same position can be restored
        ' afterwards.
        rowIndex = dgvRank.CurrentRow.Index

        '更新モードにより値を付与
        If _mstRank.UpdateRankMst(_mstRankInfo) = True Then
            '更新成功
            'マスタコントロールを更新
            'データグリッドを更新

            Call _mstRank.UpdateDisplayOrder(dgvRank, _ImageMode)

            '更新モードにより値を付与
            If _ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment Then
                ' The grid's display order was saved just before this reload, so any sorting done
                ' before the update is kept rather than lost when the DataSource is replaced.
                dgvRank.DataSource = _mstRank.GetRankMst(1)
            Else
                dgvRank.DataSource = _mstRank.GetRankMst(2)
            End If

            DGVMolding.DataGridViewMolding(dgvRank, _ImageMode)

            ' Scroll position and current cell return to the saved index.
            dgvRank.FirstDisplayedScrollingRowIndex = rowIndex
            dgvRank.CurrentCell = dgvRank.Rows(rowIndex).Cells(0)
            _IsEdit = True
        Else
            '更新失敗
            '警告メッセージを表示し処理を抜ける
            MessageBox.Show("データの更新が失敗しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' 削除ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim rowCount As Integer

        '警告メッセージを表示する
        If MessageBox.Show("選択したデータを削除しますか？", "確認" _
                           , MessageBoxButtons.OKCancel _
                           , MessageBoxIcon.Question _
                           , MessageBoxDefaultButton.Button2) _
                           = System.Windows.Forms.DialogResult.OK Then

            ' The record removed is identified by the number and set flag held in _mstRankInfo
            ' from the last double-click; the current grid row is used only to choose what to
            ' reselect afterwards.
            Call dgvRank.Select()
            ' This is the index of the row above the current one; deleting row 0 gives -1, and
            ' then nothing is scrolled to or reselected.
            rowCount = dgvRank.CurrentRow.Index - 1

            '削除モードにより値を付与
            If _mstRank.DeleteRankMst(_mstRankInfo.RankNumber, _mstRankInfo.ChangeFlagNumber) = True Then
                Dim groupNumber As Integer

                '削除行の次行を取得
                groupNumber = CInt(_mstRankInfo.RankNumber + 1)

                '初期化
                Call Init()
                'マスタコントロールを更新
                'データグリッドを更新
                '削除成功

                '削除モードにより値を付与
                If _ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment Then
                    dgvRank.DataSource = _mstRank.GetRankMst(1)
                Else
                    dgvRank.DataSource = _mstRank.GetRankMst(2)
                End If

                DGVMolding.DataGridViewMolding(dgvRank, _ImageMode)

                ' After a successful delete, Init has already cleared the deleted record from
                ' _mstRankInfo, and the row above the deleted one is scrolled to and selected when
                ' it exists.
                If rowCount >= 0 Then
                    dgvRank.FirstDisplayedScrollingRowIndex = rowCount
                    dgvRank.Rows(rowCount).Selected = True
                End If

                _IsEdit = True

            Else
                '削除失敗
                '警告メッセージを表示し処理を抜ける
                MessageBox.Show("データの削除に失敗しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' データグリッドクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvRank_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRank.CellDoubleClick
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)

        ' Clicks on the header report RowIndex -1 and are ignored, as is any click on an empty
        ' grid.
        If Not (dgv.Rows.Count = 0) And (e.RowIndex >= 0) Then

            'マスタから1レコード取得
            'データグリッドから取得したいレコードのキーを取得
            'マスタ情報保持クラス生成
            _mstRankInfo = New MstRankInfo

            ' The key, set flag, name and sort order are read from the clicked row's named columns
            ' into a fresh _mstRankInfo, which the update and delete handlers then use.
            _mstRankInfo.RankNumber = CLng(dgv.Rows(e.RowIndex).Cells("番号").Value)
            _mstRankInfo.ChangeFlagNumber = CLng(dgv.Rows(e.RowIndex).Cells("切替フラグ").Value)
            _mstRankInfo.RankName = dgv.Rows(e.RowIndex).Cells("ランク名称").Value.ToString()
            _mstRankInfo.SortNumber = CLng(dgv.Rows(e.RowIndex).Cells("表示順位").Value)

            txtName.Text = dgv.Rows(e.RowIndex).Cells("ランク名称").Value.ToString()

            '追加ボタン
            btnAdd.Enabled = False

            '更新ボタン
            btnUpdate.Enabled = True

            '削除ボタン
            btnDelete.Enabled = True

        End If

    End Sub

End Class
