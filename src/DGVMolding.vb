' Applies a fixed read-only layout to a DataGridView that shows rank rows. The layout hides helper
' columns, blocks editing, sorting and resizing, and shades alternate rows. DataGridViewMolding
' picks the layout from the enum, and both image types share ImageCommentDGVMolding.
Imports System.Windows.Forms

''' <summary>
''' 汎用エリアＤｇｖMoldingクラス
''' </summary>
''' <remarks></remarks>
''' <history>
''' 2017.07.07  DgvMoldingをコピーして作成
''' </history>
Public Class DGVMolding

    ''' <summary>
    ''' データグリッドビュータイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DATAGRIDVIEW_TYPE
        None = 0
        ImageComment
        ImageEazyComment
    End Enum

    ''' <summary>
    ''' データグリッドビュー整形
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Public Shared Sub DataGridViewMolding(ByVal dgv As DataGridView, ByVal type As DATAGRIDVIEW_TYPE)

        Select Case type
            ' None, or any other value, leaves the grid untouched.
            Case DATAGRIDVIEW_TYPE.ImageComment, DATAGRIDVIEW_TYPE.ImageEazyComment
                ImageCommentDGVMolding(dgv)
        End Select

    End Sub

    ''' <summary>
    ''' データグリッドビュー整形
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <remarks></remarks>
    Private Shared Sub ImageCommentDGVMolding(ByVal dgv As DataGridView)

        ' Must run after the grid is bound to a table with the 表示順位, 切替フラグ, ランク名称 and 番号 columns
        ' that DBRank selects. A missing column makes Columns return Nothing, and the call throws.
        With dgv

            '非表示にするカラム
            .Columns("表示順位").Visible = False
            .Columns("切替フラグ").Visible = False

            'カラム連目を設定
            .Columns("ランク名称").HeaderText = "名称"

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            ' Cells can only be changed from code, so the grid acts as a read-only list.
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .MultiSelect = False
            .ScrollBars = ScrollBars.Both

            .Columns("番号").Width = 40
            .Columns("番号").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            'ソート禁止にする
            For Each col As DataGridViewColumn In .Columns
                ' Disabling header sorting keeps rows in the 表示順位 order they were loaded in.
                col.SortMode = DataGridViewColumnSortMode.NotSortable
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next

            Dim style As New DataGridViewCellStyle

            Dim iCnt As Integer = 0
            'スタイル設定
            style.BackColor = Color.Lavender

            For iRow As Integer = 0 To .Rows.Count - 1
                .Rows(iRow).Height = 40
                ' iCnt tracks iRow, so rows 0, 2, 4 share one lavender style and odd rows keep the
                ' default. Rows added after this call are neither shaded nor resized.
                If iCnt Mod 2 = 0 Then
                    .Rows(iRow).DefaultCellStyle = style
                End If
                iCnt += 1
            Next


        End With
    End Sub

End Class
