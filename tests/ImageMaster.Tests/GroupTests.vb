Imports System.Reflection
Imports ImageMaster

''' <summary>
''' Drives the comment-list dialog frmGroup through its buttons and grid, and checks what it saves
''' to MstRank and what the main form's comment combo then shows. Private event handlers are reached
''' through Raise by reflection. Message boxes are answered inside MessageBoxAnswer scopes, and
''' their texts are checked afterwards. The constructor makes a fresh program folder for each test,
''' so rows saved by one test never reach another.
''' </summary>
Public Class GroupTests

    Public Sub New()
        NewProgramFolder()
    End Sub

    ''' <summary>
    ''' Invokes a non-public instance method by name with the given sender and event arguments, as
    ''' the control's own event would.
    ''' </summary>
    Private Shared Sub Raise(target As Object, handler As String, ParamArray args As Object())
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    Private Shared Function Names(grid As DataGridView) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("ランク名称").Value.ToString()).ToArray()
    End Function

    Private Shared Sub Add(form As frmGroup, name As String)
        form.txtName.Text = name
        form.btnAdd.PerformClick()
    End Sub

    <Fact>
    Public Sub EntriesAreAddedRenamedDeletedAndReorderedInTheList()
        Dim form As New frmGroup With {.ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment}
        form.Show()
        Add(form, "南向き")
        Add(form, "駅近")
        Add(form, "角部屋")
        ' Both refused entries, the duplicate 駅近 and the empty name, leave the grid unchanged.
        ' Each one records a message, in the order they were tried.
        Using answer As New MessageBoxAnswer()
            Add(form, "駅近")
            Add(form, "")
            Assert.Contains("既に登録されています", answer.Texts(0))
            Assert.Contains("名称を入力してください", answer.Texts(1))
        End Using
        Assert.Equal({"南向き", "駅近", "角部屋"}, Names(form.dgvRank))

        ' Row 1 is 駅近. Double-clicking it loads the name into the text box, so btnUpdate then
        ' renames that entry.
        Raise(form, "dgvRank_CellDoubleClick", form.dgvRank, New DataGridViewCellEventArgs(1, 1))
        Assert.Equal("駅近", form.txtName.Text)
        form.txtName.Text = "駅徒歩5分"
        form.btnUpdate.PerformClick()

        Raise(form, "dgvRank_CellDoubleClick", form.dgvRank, New DataGridViewCellEventArgs(1, 0))
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            form.btnDelete.PerformClick()
        End Using
        Assert.Equal({"駅徒歩5分", "角部屋"}, Names(form.dgvRank))

        ' 角部屋 is now in row 1. Selecting it and pressing btnTop puts it ahead of 駅徒歩5分, and that
        ' is the order read back from the database after Close.
        form.dgvRank.CurrentCell = form.dgvRank.Rows(1).Cells(0)
        form.btnTop.PerformClick()
        form.Close()
        Assert.True(form.IsEdit)
        Dim saved = New MstRank().GetRankMst(1).Rows.Cast(Of DataRow)().Select(Function(r) r("ランク名称").ToString())
        Assert.Equal({"角部屋", "駅徒歩5分"}, saved)
        ' With ImageMode set to ImageComment, the rows are saved to list 1 and list 2 stays empty.
        Assert.Empty(New MstRank().GetRankMst(2).Rows)
    End Sub

    <Fact>
    Public Sub TheCommentButtonOpensTheListAndTheComboShowsIt()
        Using form As New MainMaster(), closer As New Timer With {.Interval = 200}
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("1001")))
            AddHandler closer.Tick, Sub()
                                        ' The timer handles the dialog that btnCommentRank_Click
                                        ' opens while that click is still running. ToList copies
                                        ' OpenForms first, because Close removes the form from it.
                                        For Each dialog In Application.OpenForms.OfType(Of frmGroup)().ToList()
                                            Add(dialog, "南向き")
                                            dialog.Close()
                                        Next
                                    End Sub
            closer.Start()
            Raise(form, "btnCommentRank_Click", form.btnCommentRank, EventArgs.Empty)
            ' The combo holds a blank first item followed by the entry added in the dialog.
            Assert.Equal({"", "南向き"}, form.cmbComment.Items.Cast(Of String)())
            Assert.Empty(form.cmbEazyComment.Items)
        End Using
    End Sub

End Class
