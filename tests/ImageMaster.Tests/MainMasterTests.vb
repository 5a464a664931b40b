Imports ImageMaster

Public Class MainMasterTests

    <Fact>
    Public Sub StartShowsThePropertyOrTheStartFailure()
        NewProgramFolder()
        Using form As New MainMaster()
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("物件番号:1001")))
        End Using

        DefineCommon._DreamBukkenNo = "9999"
        Using answer As New MessageBoxAnswer(), form As New MainMaster()
            form.Show()
            Assert.True(WaitFor(Function() answer.Texts.Count > 0))
            Assert.Contains("指定された物件が見つかりませんでした", answer.Texts(0))
        End Using
    End Sub

End Class
