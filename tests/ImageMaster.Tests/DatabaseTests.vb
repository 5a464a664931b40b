Imports ImageMaster

Public Class DatabaseTests

    Private Shared Function Image(order As Long, comment As String) As MstImageInfo
        Return New MstImageInfo With {.ImageMastBukkenNo = 1001, .ImageMastSyurui = 2, .ImageMastOrder = order,
                                      .ImageMastHpOpen = 1, .ImageMastMember = 0, .ImageMastComment = comment, .ImageMastEasyComment = "it's"}
    End Function

    <Fact>
    Public Sub PropertyRowIsReadFromEitherTable()
        NewProgramFolder()
        Using db As New DBImage(Nothing, Nothing)
            ' The test expects one row from B_取扱物件, with 公開オプション 1 and HP公開 true, and no rows from
            ' B_不要物件.
            Dim row = db.GetDreamMst("B_取扱物件").Rows(0)
            Assert.Equal(1L, CLng(row("公開オプション")))
            Assert.True(CBool(row("HP公開")))
            Assert.Equal(0, db.GetDreamMst("B_不要物件").Rows.Count)
            db.DBClose()
        End Using
    End Sub

    <Fact>
    Public Sub ImageRowsAreAddedUpdatedShiftedAndDeleted()
        NewProgramFolder()
        Using db As New DBImage(Nothing, Nothing)
            Assert.True(db.AddImageMst(Image(1, "玄関")))
            Assert.True(db.AddImageMst(Image(2, "居間")))
            Dim rows = db.GetImageMst(2, "DESC")
            Assert.Equal("居間", rows.Rows(0)("コメント"))
            Assert.Equal("it's", rows.Rows(1)("簡易コメント"))

            Dim first = Image(1, "外観")
            first.ImageMastID = CLng(rows.Rows(1)("ID"))
            Assert.True(db.UpdateImageData(first))
            ' The row first stored at order 1 is expected to be found at order 2 once
            ' UpdateImageOrder(1, 2) has run.
            Assert.True(db.UpdateImageOrder(1, 2))
            Assert.Equal("外観", db.GetSelectImageData(2, 2).Rows(0)("コメント"))

            Assert.True(db.DeleteImageData(first))
            Assert.Equal(1L, db.GetImageCount(2))
            Assert.Equal(0, db.GetImageMst(1).Rows.Count)
            db.DBClose()
        End Using
    End Sub

    <Fact>
    Public Sub MaxQueriesGiveTheNextNumberThroughSwitch()
        NewProgramFolder()
        Using db As New DBImage(Nothing, Nothing)
            ' On an empty table the next image number is 1 and the highest order is 0; after one
            ' row at order 3 they become 4 and 3.
            Assert.Equal(1L, db.GetMaxImageNumber(2))
            Assert.Equal(0L, db.GetMaxImageOrder(2))
            db.AddImageMst(Image(3, ""))
            Assert.Equal(4L, db.GetMaxImageNumber(2))
            Assert.Equal(3L, db.GetMaxImageOrder(2))
            db.DBClose()
        End Using
    End Sub

    <Fact>
    Public Sub RankListIsAddedRenamedReorderedAndDeleted()
        NewProgramFolder()
        Dim rank As New MstRank()
        Assert.True(rank.AddRankMst(New MstRankInfo With {.ChangeFlagNumber = 1, .RankName = "南向き"}))
        Assert.True(rank.AddRankMst(New MstRankInfo With {.ChangeFlagNumber = 1, .RankName = "駅近"}))
        Assert.True(rank.AddRankMst(New MstRankInfo With {.ChangeFlagNumber = 2, .RankName = "角部屋"}))
        ' Ranks were added in the order 南向き, 駅近, 角部屋, so rank 2 is 駅近 and is renamed here.
        Assert.True(rank.UpdateRankMst(New MstRankInfo With {.RankNumber = 2, .ChangeFlagNumber = 1, .RankName = "駅徒歩5分", .SortNumber = 2}))

        ' AllowUserToAddRows False keeps the grid's blank new row out, so only ranks 2 and 1 are
        ' listed, in that order, and rank 2 is expected first afterwards.
        Using grid As New DataGridView With {.AllowUserToAddRows = False}
            grid.Columns.Add("番号", "番号")
            grid.Rows.Add(New Object() {2L})
            grid.Rows.Add(New Object() {1L})
            Assert.True(rank.UpdateDisplayOrder(grid, 1))
        End Using
        Dim table = rank.GetRankMst(1)
        Assert.Equal("駅徒歩5分", table.Rows(0)("ランク名称"))
        Assert.Equal("南向き", table.Rows(1)("ランク名称"))

        ' Deleting rank 2 under flag 1 leaves one row there and leaves 角部屋 under flag 2.
        Assert.True(rank.DeleteRankMst(2, 1))
        Assert.Equal(1, rank.GetRankMst(1).Rows.Count)
        Assert.Equal(1, rank.GetRankMst(2).Rows.Count)
    End Sub

End Class
