Imports System.IO
Imports ImageMaster
Imports ImageMaster.Tests.ViewerTests

''' <summary>
''' The viewer's editing tools (画像 menu panels, undo/redo, 表示), on 写真1 (400 × 300) opened from
''' its tile as the user opens it.
''' </summary>
Public Class ToolTests

    ''' <summary>Opens 写真1 in the viewer and runs action on it; the action ends by closing it.</summary>
    Private Shared Sub InViewer(action As Action(Of frmImageShow), Optional answer As DialogResult = DialogResult.OK)
        ' The answerer replies to every box with the given result. The viewer is opened by
        ' double-clicking the tile, which runs the action. Disposal runs in reverse order: viewer,
        ' main form, then answerer.
        Using answers As New MessageBoxAnswer(answer), main = StartMain(), viewer = OnViewer(action)
            DoubleClickTile(main)
        End Using
    End Sub

    Private Shared Function ImageSize(viewer As frmImageShow) As Size
        ' The size is read from mainImageKit's image, which follows each edit, not from the
        ' control's size.
        Return New Size(viewer.mainImageKit.ImageWidth, viewer.mainImageKit.ImageHeight)
    End Function

    <Fact>
    Public Sub UndoRedoFromMenuAndToolButtonsAndRevert()
        ' changedAfterRevert starts True, so the final assertion fails if the action never reaches
        ' IsChanged.
        Dim sizes As New List(Of Size), changedAfterRevert As Boolean = True
        InViewer(Sub(v)
                     v.rotateMenuItem.PerformClick()
                     Dim tool = ShownTool(Of ImageRotateTool)(v)
                     ' The first expected size in the assertion below shows that this button turns
                     ' the 400 × 300 picture into 300 × 400.
                     tool.rotateFlipButton1.PerformClick()
                     sizes.Add(ImageSize(v))
                     ' Undo and redo become enabled only after the edit settles, so each click
                     ' waits for Enabled first.
                     Assert.True(WaitFor(Function() v.undoMenuItem.Enabled))
                     v.undoMenuItem.PerformClick()
                     sizes.Add(ImageSize(v))
                     Assert.True(WaitFor(Function() v.redoMenuItem.Enabled))
                     v.redoMenuItem.PerformClick()
                     sizes.Add(ImageSize(v))
                     Assert.True(WaitFor(Function() tool.undoToolButton.Enabled))
                     tool.undoToolButton.PerformClick()
                     sizes.Add(ImageSize(v))
                     Assert.True(WaitFor(Function() tool.redoToolButton.Enabled))
                     tool.redoToolButton.PerformClick()
                     sizes.Add(ImageSize(v))
                     ' A further rotation gives refresh something to revert. After refresh,
                     ' IsChanged must report False.
                     tool.rotateFlipButton3.PerformClick()
                     Assert.True(WaitFor(Function() v.refreshMenuItem.Enabled))
                     v.refreshMenuItem.PerformClick()
                     changedAfterRevert = v.IsChanged()
                     v.closeMenuItem.PerformClick()
                 End Sub, DialogResult.Yes)
        ' Each step swaps width and height: rotate, menu undo, menu redo, tool undo, tool redo.
        Assert.Equal({New Size(300, 400), New Size(400, 300), New Size(300, 400), New Size(400, 300), New Size(300, 400)}, sizes)
        Assert.False(changedAfterRevert)
    End Sub

    <Fact>
    Public Sub ResizeToTheGivenSizeKeepingTheAspectOrNot()
        Dim labels As New List(Of String), sizes As New List(Of Size)
        InViewer(Sub(v)
                     v.resizeMenuItem.PerformClick()
                     Dim tool = ShownTool(Of ImageResizeTool)(v)
                     ' With a 200 × 200 box and aspect kept, 400 × 300 scales by the smaller
                     ' ratio, 200/400 = 0.5, to 200 × 150. destinateLabel shows this size before
                     ' execute.
                     tool.specRadioButton.Checked = True
                     tool.specWidthUpDown.Value = 200
                     tool.specHeightUpDown.Value = 200
                     tool.aspectRadioButton.Checked = True
                     labels.Add(tool.destinateLabel.Text)
                     tool.executeButton.PerformClick()
                     sizes.Add(ImageSize(v))
                     ' Without aspect, the current 200 × 150 image is stretched to exactly 200 ×
                     ' 200.
                     tool.variantRadioButton.Checked = True
                     labels.Add(tool.destinateLabel.Text)
                     tool.executeButton.PerformClick()
                     sizes.Add(ImageSize(v))
                     Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                     v.saveMenuItem.PerformClick()
                 End Sub)
        Assert.Equal({"200 × 150", "200 × 200"}, labels)
        Assert.Equal({New Size(200, 150), New Size(200, 200)}, sizes)
        ' Saving writes B_Jpeg\4\k1001p4.jpg, and the file is reloaded to prove the saved size and
        ' not just the on-screen one.
        Using img = Image.FromFile(Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg"))
            Assert.Equal(New Size(200, 200), img.Size)
        End Using
    End Sub

    <Fact>
    Public Sub TrimToTheMarginBoxes()
        Dim size As Size
        InViewer(Sub(v)
                     v.trimMenuItem.PerformClick()
                     Dim tool = ShownTool(Of ImageTrimTool)(v)
                     ' The margins are cut from each side: width 400 − 50 − 100 = 250, height 300
                     ' − 20 − 80 = 200.
                     tool.leftUpDown.Value = 50
                     tool.rightUpDown.Value = 100
                     tool.topUpDown.Value = 20
                     tool.bottomUpDown.Value = 80
                     tool.executeButton.PerformClick()
                     size = ImageSize(v)
                     Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                     v.saveMenuItem.PerformClick()
                 End Sub)
        Assert.Equal(New Size(250, 200), size)
    End Sub

    <Fact>
    Public Sub RotateAndFlipAndTurnByAnAngleWithTheFillColour()
        Dim sizes As New List(Of Size)
        InViewer(Sub(v)
                     v.rotateMenuItem.PerformClick()
                     Dim tool = ShownTool(Of ImageRotateTool)(v)
                     ' sizes(0) and sizes(2) are expected as 300 × 400, so buttons 2 and 4 each
                     ' swap the sides; sizes(1) is not checked.
                     For Each button In {tool.rotateFlipButton2, tool.rotateFlipButton3, tool.rotateFlipButton4}
                         button.PerformClick()
                         sizes.Add(ImageSize(v))
                     Next
                     tool.cutRegionCheckBox.Checked = False
                     tool.sourceCheckBox.Checked = False
                     tool.backgroundPictureBox.BackColor = Color.Red
                     tool.angleUpDown.Value = 45
                     ' Turning the 300 × 400 image by 45° needs a bounding width of about (300 +
                     ' 400) × 0.707 ≈ 495, hence the test for more than 450. The saved corner
                     ' pixel must be mostly red, the chosen fill colour.
                     tool.executeButton.PerformClick()
                     sizes.Add(ImageSize(v))
                     Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                     v.saveMenuItem.PerformClick()
                 End Sub)
        Assert.Equal(New Size(300, 400), sizes(0))
        Assert.Equal(New Size(300, 400), sizes(2))
        Assert.True(sizes(3).Width > 450, sizes(3).ToString())
        Using img As New Bitmap(Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg"))
            Dim corner = img.GetPixel(2, 2)
            Assert.True(corner.R > 200 AndAlso corner.G < 60 AndAlso corner.B < 60, corner.ToString())
        End Using
    End Sub

    ''' <summary>Sets a dark watermark (the tool's default tone) at the opacity and saves; the pixels changed inside and outside its region, and the darkest one inside it (R+G+B).</summary>
    Private Shared Function Watermark(opacity As Integer) As Integer()
        Dim region As Rectangle, file As String = Nothing, original As Bitmap = Nothing
        InViewer(Sub(v)
                     file = Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg")
                     ' original is loaded inside the action, before the watermark is executed, so
                     ' it holds the picture as first opened.
                     original = New Bitmap(file)
                     v.secretMenuItem.PerformClick()
                     Dim tool = ShownTool(Of ImageSecretTool)(v)
                     tool.stringTextBox.Text = "SAMPLE"
                     tool.opacityUpDown.Value = opacity
                     tool.executeButton.PerformClick()
                     ' The region is read after execute from the kit's Rect bounds. It is later
                     ' used in image pixel coordinates.
                     region = Rectangle.FromLTRB(v.mainImageKit.RectLeft, v.mainImageKit.RectTop, v.mainImageKit.RectRight, v.mainImageKit.RectBottom)
                     Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                     v.saveMenuItem.PerformClick()
                 End Sub)
        ' darkest starts at 765, which is 3 × 255, the largest possible R + G + B sum.
        Dim changedInside As Integer, changedOutside As Integer, darkest As Integer = 765
        Using before As Bitmap = original, saved As New Bitmap(file)
            ' The loops assume the saved image is still 400 × 300, since the watermark must not
            ' change the size.
            For y As Integer = 0 To 299
                For x As Integer = 0 To 399
                    Dim a = before.GetPixel(x, y), b = saved.GetPixel(x, y)
                    ' A pixel counts as changed only when its summed channel difference exceeds
                    ' 90. Small shifts, such as those from saving as JPEG again, are left out.
                    If Math.Abs(CInt(a.R) - b.R) + Math.Abs(CInt(a.G) - b.G) + Math.Abs(CInt(a.B) - b.B) > 90 Then
                        If region.Contains(x, y) Then changedInside += 1 Else changedOutside += 1
                    End If
                    ' darkest is taken over every pixel inside the region, whether or not it
                    ' counted as changed.
                    If region.Contains(x, y) Then darkest = Math.Min(darkest, CInt(b.R) + b.G + b.B)
                Next
            Next
        End Using
        Return {changedInside, changedOutside, darkest}
    End Function

    <Fact>
    Public Sub WatermarkDrawsTheTextInTheChosenRegionAtItsOpacity()
        ' At full opacity, more than 20 pixels must change inside the region, none outside, and
        ' the darkest sum must be below 60.
        Dim full = Watermark(100)
        Assert.True(full(0) > 20, full(0) & " changed in the region")
        Assert.Equal(0, full(1))
        Assert.True(full(2) < 60, "a full mark is black: " & full(2))
        Dim faint = Watermark(30)
        Assert.True(faint(0) > 20, faint(0) & " changed in the region")
        ' At 30, pixels still change, but the darkest inside stays above 200, so no near-black
        ' text is drawn.
        Assert.True(faint(2) > 200, "the picture shows through a 30 % mark: " & faint(2))
    End Sub

    ''' <summary>The screen point over image pixel p, for an image shown unscaled in the viewer.</summary>
    Private Shared Function OnScreen(viewer As frmImageShow, p As Point) As Point
        Dim kit = viewer.mainImageKit
        ' An image smaller than the client area is centred. For example, a client 600 wide showing
        ' 400 pixels gives origin X 100, so image X 40 is client X 140. Max(0) keeps the origin at
        ' 0 when the image is larger.
        Dim origin As New Point(Math.Max(0, (kit.ClientSize.Width - kit.ImageWidth) \ 2), Math.Max(0, (kit.ClientSize.Height - kit.ImageHeight) \ 2))
        Return kit.PointToScreen(New Point(origin.X + p.X, origin.Y + p.Y))
    End Function

    <Fact>
    Public Sub FreeDrawingAndStampsAreKeptWhenEditingEnds()
        ' The stamp is a 40 × 40 black bitmap with a lime square spanning 5 to 35 on both axes.
        Dim stamp As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bmp")
        Using bmp As New Bitmap(40, 40)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.Black)
                g.FillRectangle(Brushes.Lime, 5, 5, 30, 30)
            End Using
            bmp.Save(stamp, Imaging.ImageFormat.Bmp)
        End Using
        Dim stampPanel As Boolean
        InViewer(Sub(v)
                     v.Activate()
                     v.editToolMenuItem.PerformClick()
                     ' The edit bar is found as the one visible form titled 編集. Its single
                     ' ToolStrip holds the function buttons, looked up by their text.
                     Dim bar = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "編集" AndAlso f.Visible)
                     Dim functions = bar.Controls.OfType(Of ToolStrip)().Single().Items.Cast(Of ToolStripItem)()
                     functions.Single(Function(b) b.Text = "フリー描画").PerformClick()
                     ' The drag follows image row 250 from x 40 to 360, so saved pixel (300, 250)
                     ' must lie on the drawn line.
                     DragMouse(OnScreen(v, New Point(40, 250)), OnScreen(v, New Point(200, 250)), OnScreen(v, New Point(360, 250)))
                     functions.Single(Function(b) b.Text = "スタンプ").PerformClick()
                     stampPanel = WaitFor(Function() v.toolPanel.Controls.OfType(Of ImageStampTool)().Any())
                     ' AnswerFileDialog supplies the stamp path to the open dialog that
                     ' openToolButton raises.
                     Using dialog = AnswerFileDialog(stamp)
                         ShownTool(Of ImageStampTool)(v).openToolButton.PerformClick()
                     End Using
                     ' A click at image (300, 60) places the stamp. Lime is expected there. At
                     ' (283, 43), which lies in the black frame if the stamp is centred on the
                     ' click, blue above 140 is expected rather than black.
                     DragMouse(OnScreen(v, New Point(300, 60)))
                     Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                     v.saveMenuItem.PerformClick()
                 End Sub)
        Assert.True(stampPanel)
        Using saved As New Bitmap(Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg"))
            Dim line = saved.GetPixel(300, 250), inStamp = saved.GetPixel(300, 60), besideStamp = saved.GetPixel(283, 43)
            Assert.True(line.R < 60 AndAlso line.G < 60 AndAlso line.B < 60, "line " & line.ToString())
            Assert.True(inStamp.G > 200 AndAlso inStamp.R < 60, "stamp " & inStamp.ToString())
            Assert.True(besideStamp.B > 140, "transparent part " & besideStamp.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub CommentIsFilledFromTheRegisteredListAndSavedWithTheShortComment()
        Dim listed As New List(Of String)
        Using answers As New MessageBoxAnswer(), main = StartMain()
            Dim rank As New MstRank()
            ' Two rank rows are added before the viewer opens. The expected list shows each combo
            ' holding a blank entry followed by one of these names.
            rank.AddRankMst(New MstRankInfo With {.ChangeFlagNumber = 1, .RankName = "南向きの明るい居間"})
            rank.AddRankMst(New MstRankInfo With {.ChangeFlagNumber = 2, .RankName = "駅近"})
            Using viewer = OnViewer(Sub(v)
                                        v.commentMenuItem.PerformClick()
                                        Dim tool = ShownTool(Of ImageCommentTool)(v)
                                        listed.AddRange(tool.cmbComment.Items.Cast(Of String)().Concat(tool.cmbEazyComment.Items.Cast(Of String)()))
                                        tool.cmbComment.SelectedItem = "南向きの明るい居間"
                                        ' Refresh raises the one message box that is checked after
                                        ' the viewer closes.
                                        tool.btnRefresh.PerformClick()
                                        tool.txtImageSimpleComment.Text = "駅近"
                                        Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                                        v.saveMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.Contains("選択されたコメントをテキストに反映します", answers.Texts.Single())
        End Using
        Assert.Equal({"", "南向きの明るい居間", "", "駅近"}, listed)
        ' The photo table must hold a single row, with both the long and the short comment saved.
        Dim row = PhotoRows().Rows.Cast(Of DataRow)().Single()
        Assert.Equal("南向きの明るい居間", row("コメント"))
        Assert.Equal("駅近", row("簡易コメント"))
    End Sub

    <Fact>
    Public Sub SlotDefaultsAreWrittenAndANewImageIsResizedWatermarkedAndCommentedByThem()
        Using answers As New MessageBoxAnswer(), main = StartMain()
            Dim buttonFace As Integer
            Using viewer = OnViewer(Sub(v)
                                        v.commentSettingMenuItem.PerformClick()
                                        Dim commentSetting = ShownTool(Of ImageCommentSettingTool)(v)
                                        commentSetting.rbMode2.Checked = True
                                        ' The colour is read while rbMode1 is unselected; the
                                        ' expected value is SystemColors.Control.
                                        buttonFace = commentSetting.rbMode1.BackColor.ToArgb()
                                        commentSetting.rbMode1.Checked = True
                                        ' Row 5 of the grid is expected in the settings file as
                                        ' _5=駅近. The two checkboxes below are expected as ResSet5
                                        ' and Set5.
                                        commentSetting.DataGridView1.Rows(5).Cells("コメント").Value = "駅近"
                                        v.resizeSettingMenuItem.PerformClick()
                                        ShownTool(Of ImageResizeSettingTool)(v).chkGazo2.Checked = True
                                        v.secretSettingMenuItem.PerformClick()
                                        ShownTool(Of ImageSecretSettingTool)(v).chkGazo2.Checked = True
                                        ' The resize and watermark values are set but never
                                        ' executed; closing the viewer leaves them for the next
                                        ' new image.
                                        v.resizeMenuItem.PerformClick()
                                        Dim resize = ShownTool(Of ImageResizeTool)(v)
                                        resize.specRadioButton.Checked = True
                                        resize.specWidthUpDown.Value = 200
                                        resize.specHeightUpDown.Value = 200
                                        resize.aspectRadioButton.Checked = True
                                        v.secretMenuItem.PerformClick()
                                        ShownTool(Of ImageSecretTool)(v).stringTextBox.Text = "SAMPLE"
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.Equal(SystemColors.Control.ToArgb(), buttonFace)   ' an unselected kind button
            ' The backslashes in _SystemDataFile are replaced so the path opens where '/' is the
            ' separator.
            Dim settings As String = File.ReadAllText(DefineCommon._SystemDataFile.Replace("\"c, "/"c))
            Assert.Contains("ResSet5=1", settings)
            Assert.Contains("Set5=1", settings)
            Assert.Contains("_5=駅近", settings)

            Dim source As String = Path.Combine(SystemProperty.AppPath, "new.jpg")
            ' A 640 × 480 source fitted to 200 × 200 with aspect kept scales by 200/640 = 0.3125,
            ' giving 200 × 150.
            MakeJpeg(source, 640, 480)
            Dim size As Size, changed As Boolean
            Using dialog = AnswerFileDialog(source),
                  viewer = OnViewer(Sub(v)
                                        size = New Size(v.mainImageKit.ImageWidth, v.mainImageKit.ImageHeight)
                                        ' Undo becoming enabled shows that the resize and
                                        ' watermark were applied as edits on opening, not baked
                                        ' into the source.
                                        changed = WaitFor(Function() v.undoMenuItem.Enabled)
                                        v.saveMenuItem.PerformClick()
                                    End Sub)
                ' The 登録 menu raises the file dialog, answered with the new jpeg, and then opens
                ' the viewer, which runs the action.
                main.登録ToolStripMenuItem.PerformClick()
            End Using
            Assert.Equal(New Size(200, 150), size)
            Assert.True(changed, "resize and watermark can be undone")
            Assert.Empty(answers.Texts)
            ' The new image's row, 表示順 2, must carry the 簡易コメント set in the settings grid.
            Assert.Equal("駅近", PhotoRows().Rows.Cast(Of DataRow)().Single(Function(r) CLng(r("表示順")) = 2)("簡易コメント"))
        End Using
    End Sub

    <Fact>
    Public Sub PanWindowRulerAndGridWithItsSpacing()
        Dim panShown As Boolean, ruler, grid As IMAGEKIT7Lib.UnitConstants, space As Integer, spanShown As Boolean
        InViewer(Sub(v)
                     v.ratio200MenuItem.PerformClick()
                     v.panMenuItem.PerformClick()
                     ' The pan window is recognised as a visible form titled with the image file
                     ' name.
                     panShown = Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Text = "k1001p4.jpg" AndAlso f.Visible)
                     v.rulerMenuItem.PerformClick()
                     v.gridMenuItem.PerformClick()
                     ' spanToolUpDown is expected to be visible once the grid is on; the spacing
                     ' is then set to 30 through it.
                     spanShown = v.spanToolUpDown.Visible
                     v.spanToolUpDown.Value = 30
                     ruler = v.mainImageKit.Grad
                     grid = v.mainImageKit.Grid
                     space = v.mainImageKit.GridSpace
                     v.closeMenuItem.PerformClick()
                 End Sub)
        Assert.True(panShown)
        Assert.Equal(IMAGEKIT7Lib.UnitConstants.UnitPixelConst, ruler)
        Assert.Equal(IMAGEKIT7Lib.UnitConstants.UnitPixelConst, grid)
        Assert.True(spanShown)
        Assert.Equal(30, space)
        Dim settings As String = File.ReadAllText(DefineCommon._SystemDataFile.Replace("\"c, "/"c))
        ' These keys are read from the settings file after the viewer has closed.
        For Each key In {"ShowPanWindow=1", "ShowRuler=1", "ShowGrid=1", "GridSpan=30"}
            Assert.Contains(key, settings)
        Next
    End Sub

    <Fact>
    Public Sub ToolPanelCloseButtonHidesIt()
        Dim shown As Boolean, collapsed As Boolean
        InViewer(Sub(v)
                     v.trimMenuItem.PerformClick()
                     ' The trim tool opens in Panel2. Closing it must both collapse Panel2 and
                     ' remove the tool control from toolPanel.
                     shown = Not v.SplitContainer1.Panel2Collapsed
                     v.toolCloseToolButton.PerformClick()
                     collapsed = v.SplitContainer1.Panel2Collapsed AndAlso v.toolPanel.Controls.Count = 0
                     v.closeMenuItem.PerformClick()
                 End Sub)
        Assert.True(shown)
        Assert.True(collapsed)
    End Sub

End Class
