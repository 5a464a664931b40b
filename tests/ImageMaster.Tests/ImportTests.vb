Imports System.IO
Imports ImageMaster

''' <summary>
''' Drops image files onto MainMaster through its private Label3_DragDrop handler and checks what
''' the import does with them. The tests check the frmImageSelect tiles, the frmMultiImage page
''' picker for a multi-page TIFF, the JPEGs written under B_Jpeg and B_Html, and the 画像マスタ rows. The
''' dialogs open while the drop is being handled, so each test starts a 200 ms WinForms Timer
''' beforehand. Its Tick finds the visible dialog, drives it, then saves or closes it. Test images
''' are drawn on the fly, and the TIFF is assembled byte by byte.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Writes a single-colour image of the given size and format and returns the path, so the call
    ''' can stand wherever a path is needed.
    ''' </summary>
    Private Shared Function MakeImage(path As String, w As Integer, h As Integer, c As Color, format As Imaging.ImageFormat) As String
        Using bmp As New Bitmap(w, h)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(c)
            End Using
            bmp.Save(path, format)
        End Using
        Return path
    End Function

    ''' <summary>A two-page uncompressed RGB TIFF (libgdiplus cannot SaveAdd): page 1 red 80x60, page 2 blue 40x30.</summary>
    Private Shared Function MakeTiff(path As String) As String
        ' Each page is laid out in turn: its three 16-bit sample sizes, its pixel bytes, then its
        ' directory. The directory's offset is patched into the link field left by the header or
        ' by the previous directory.
        Using w As New BinaryWriter(File.Create(path))
            ' The first Int32 is the little-endian TIFF header. The second reserves the four-byte
            ' offset of the first directory at byte 4, which the loop patches.
            w.Write(&H2A4949) : w.Write(0)
            ' link is the file position of the offset field to fill when the next directory is
            ' written: 4 for the header, then the end of each directory in turn.
            Dim link As Long = 4
            For Each page In {Tuple.Create(80, 60, Color.Red), Tuple.Create(40, 30, Color.Blue)}
                ' bps marks where this page's sample sizes start. The 258 entry points here, and
                ' the 273 entry points six bytes later, where the pixels begin.
                Dim bps As Long = w.BaseStream.Position
                w.Write(New Short() {8, 8, 8}.SelectMany(AddressOf BitConverter.GetBytes).ToArray())
                ' Pixels are written as R, G, B bytes with no row padding. Page 1 therefore takes
                ' 80 × 60 × 3 = 14400 bytes, the value of its 279 entry.
                For i As Integer = 1 To page.Item1 * page.Item2
                    w.Write(New Byte() {page.Item3.R, page.Item3.G, page.Item3.B})
                Next
                ' On page 1 the sizes start at 8 and the pixels at 14, so the directory begins at
                ' 14 + 14400 = 14414. That value is written into the header field at byte 4.
                Dim ifd As Long = w.BaseStream.Position
                ' Seeks back to the link field, writes this directory's offset, then returns to
                ' the end so appending continues.
                w.Seek(CInt(link), SeekOrigin.Begin) : w.Write(CInt(ifd)) : w.Seek(0, SeekOrigin.End)
                ' Each entry is tag, type, count and value. The three sample sizes exceed four
                ' bytes, so their entry carries an offset. Values are written as Int32, which in
                ' little-endian order puts a 16-bit value in the first two bytes.
                Dim entries = {({256, 4, 1, page.Item1}), ({257, 4, 1, page.Item2}), ({258, 3, 3, CInt(bps)}), ({259, 3, 1, 1}), ({262, 3, 1, 2}),
                               ({273, 4, 1, CInt(bps) + 6}), ({277, 3, 1, 3}), ({278, 4, 1, page.Item2}), ({279, 4, 1, page.Item1 * page.Item2 * 3}), ({284, 3, 1, 1})}
                ' The entry count comes first, followed by ten entries of 12 bytes each.
                w.Write(CShort(entries.Length))
                For Each e In entries
                    w.Write(CShort(e(0))) : w.Write(CShort(e(1))) : w.Write(e(2)) : w.Write(e(3))
                Next
                ' The next-directory offset follows the entries. It is written as 0 and
                ' overwritten only if another page follows, so the last page ends the chain.
                link = w.BaseStream.Position
                w.Write(0)
            Next
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Builds a FileDrop DataObject with the paths in the given order and calls the private
    ''' Label3_DragDrop directly, with the drop label as sender.
    ''' </summary>
    Private Shared Sub Drop(form As MainMaster, files As String())
        Dim data As New DataObject(DataFormats.FileDrop, files)
        Dim handler = GetType(MainMaster).GetMethod("Label3_DragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        handler.Invoke(form, {form.ddlabel, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
    End Sub

    <Fact>
    Public Sub DroppedFilesOpenTheSelectDialogAsTiles()
        Dim folder As String = NewProgramFolder()
        Dim a As String = MakeImage(Path.Combine(folder, "a.png"), 120, 90, Color.Red, Imaging.ImageFormat.Png)
        Dim b As String = MakeImage(Path.Combine(folder, "b.bmp"), 100, 80, Color.Blue, Imaging.ImageFormat.Bmp)
        Dim notes As String = Path.Combine(folder, "notes.txt")
        File.WriteAllText(notes, "")
        Dim names As New List(Of String)
        Dim target As String = Nothing
        Using answer As New MessageBoxAnswer(), form As New MainMaster(), closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        Dim dlg = Application.OpenForms.OfType(Of frmImageSelect)().FirstOrDefault()
                                        ' The timer keeps ticking until the selection dialog is
                                        ' visible, then stops, so the dialog is handled only once.
                                        If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                        closer.Stop()
                                        names.Add(dlg.Text)
                                        Dim tiles = dlg.pnlMoveRegion.Controls.OfType(Of ucImageBox)()
                                        names.AddRange(tiles.Select(Function(u) u.lblName.Text))
                                        ' Dragged 1.3 cells, the first tile covers most of the second and a little of the empty third.
                                        Dim first = tiles.First(Function(u) u.Tag.ToString() = "0")
                                        Mouse(first, "OnMouseDown", 20, 20)
                                        ' The move is the gap between the first two tiles times 13
                                        ' \ 10, with integer division. With tiles 150 pixels
                                        ' apart, the pointer moves 195 pixels.
                                        Mouse(first, "OnMouseMove", 20 + (tiles.First(Function(u) u.Tag.ToString() = "1").Left - first.Left) * 13 \ 10, 20)
                                        ' The tiles marked ImageSelect after the move show the
                                        ' cell the drag would land on. Tile 1 alone is expected.
                                        target = String.Join(",", tiles.Where(Function(u) u.ImageSelect).Select(Function(u) u.Tag.ToString()))
                                        dlg.Close()
                                    End Sub
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("物件番号:1001")))
            closer.Start()
            ' notes.txt lies between the two images. The title count of 2, the two tile names and
            ' the empty answer.Texts show it is skipped without a message.
            Drop(form, {a, notes, b})
            WaitFor(Function() names.Count > 0 OrElse answer.Texts.Count > 0)
            Assert.Empty(answer.Texts)
            Assert.EndsWith("枚数：2", names(0))
            Assert.Equal({"a", "b"}, names.Skip(1).OrderBy(Function(n) n).ToArray())
            Assert.Equal("1", target)
        End Using
    End Sub

    ''' <summary>
    ''' Calls Control's protected OnMouseDown or OnMouseMove on the tile's picture box, so the
    ''' tile's mouse handlers run as for a left-button press at (x, y).
    ''' </summary>
    Private Shared Sub Mouse(tile As ucImageBox, handler As String, x As Integer, y As Integer)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(tile.picImage, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XSetInputFocus(display As IntPtr, window As IntPtr, revertTo As Integer, time As IntPtr) As Integer
    End Function

    ''' <summary>Gives the X focus to the form, as clicking into it does (Xvfb has no window manager to do it).</summary>
    Private Shared Sub Focus(form As Form)
        ' Mono's X11 backend keeps its display connection in a private static field of XplatUIX11,
        ' read here by reflection and handed to Xlib.
        Dim display = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms").GetField("DisplayHandle", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        XSetInputFocus(CType(display, IntPtr), form.Handle, 1, IntPtr.Zero)
        ' The focus change is taken as done once WinForms reports the form as the active form.
        WaitFor(Function() Form.ActiveForm Is form)
    End Sub

    ''' <summary>
    ''' Writes consecutive key and value strings into one section. An odd number of strings makes
    ''' keyValues(i + 1) throw IndexOutOfRangeException.
    ''' </summary>
    Private Shared Sub WriteIni(file As String, section As String, ParamArray keyValues As String())
        Using ini As New IniProfile(file)
            ini.ApplicationName = section
            For i As Integer = 0 To keyValues.Length - 1 Step 2
                ini.KeyName = keyValues(i)
                ini.SetString(keyValues(i + 1))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ReorderedTilesAreImportedResizedWatermarkedAndShownAfterTheShiftedOnes()
        Dim folder As String = NewProgramFolder()
        Dim a As String = MakeImage(Path.Combine(folder, "a.png"), 120, 90, Color.Red, Imaging.ImageFormat.Png)
        Dim b As String = MakeImage(Path.Combine(folder, "b.bmp"), 100, 80, Color.Blue, Imaging.ImageFormat.Bmp)
        ' Path of the JPEG for slot f. Slot 5 is under B_Html and every other slot under B_Jpeg;
        ' for example, jpg(4) is B_Jpeg/4/k1001p4.jpg.
        Dim jpg As Func(Of Integer, String) = Function(f) Path.Combine(folder, If(f = 5, "B_Html", "B_Jpeg"), f.ToString(), "k1001p" & f & ".jpg")
        Directory.CreateDirectory(Path.GetDirectoryName(jpg(4)))
        MakeImage(jpg(4), 50, 50, Color.Lime, Imaging.ImageFormat.Jpeg)
        ' A file with no row stands in the slot that the shifted image moves to.
        Directory.CreateDirectory(Path.GetDirectoryName(jpg(6)))
        MakeImage(jpg(6), 50, 50, Color.Magenta, Imaging.ImageFormat.Jpeg)
        ' The existing row is order 1 of kind 2, with easy comment old, and it goes with the lime
        ' file at slot 4. After the two new images take orders 1 and 2, it is expected as order 3
        ' in slot 6.
        Using db As New DBImage(Nothing, Nothing)
            db.AddImageMst(New MstImageInfo With {.ImageMastBukkenNo = 1001, .ImageMastSyurui = 2, .ImageMastOrder = 1, .ImageMastComment = "", .ImageMastEasyComment = "old"})
            db.DBClose()
        End Using
        Using answer As New MessageBoxAnswer(), form As New MainMaster(), driver As New Timer With {.Interval = 200}
            AddHandler driver.Tick, Sub()
                                        Dim dlg = Application.OpenForms.OfType(Of frmImageSelect)().FirstOrDefault()
                                        If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                        driver.Stop()
                                        Dim tileB = dlg.pnlMoveRegion.Controls.OfType(Of ucImageBox)().First(Function(u) u.Tag.ToString() = "1")
                                        Mouse(tileB, "OnMouseDown", 20, 20)
                                        ' The move is minus the tile's Left plus 10 pixels. That
                                        ' puts tile B at about x = 10 in the panel, over cell 0,
                                        ' so b is ordered before a.
                                        Mouse(tileB, "OnMouseMove", 20 - tileB.Left + 10, 20)
                                        Mouse(tileB, "OnMouseUp", 20, 20)
                                        Focus(dlg)
                                        dlg.chkToroku.Checked = True
                                        dlg.pbSave.PerformClick()
                                    End Sub
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("物件番号:1001")))
            ' The assertions below bear out these settings. Only slot 4 is resized, and only slot
            ' 5 carries the ABC text. The first new row gets the easy comment entrance, and only
            ' the second new row is 公開.
            WriteIni(DefineCommon._SystemDataFile, "ResizeSet", "ResSet4", "1")
            WriteIni(DefineCommon._SystemDataFile, "SecretSet", "Set5", "1")
            WriteIni(DefineCommon._SystemDataFile, "ImageProperty", "SelectResize", "1", "SpecWidth", "60", "SpecHeight", "60", "SecretString", "ABC", "SecretOpacity", "100", "FontSize", "40")
            WriteIni(DefineCommon._SystemDataFile, "DefaultEasyComment", "ImageDef_k_4", "entrance")
            WriteIni(DefineCommon._SystemDataFile, "Default", "Default_ImageHP", "010000000000000000000")
            driver.Start()
            Drop(form, {a, b})
            ' The import is finished once slot 5's file exists and the form is enabled again.
            Assert.True(WaitFor(Function() File.Exists(jpg(5)) AndAlso form.Enabled))
            Assert.Empty(answer.Texts)
            ' ImagePath is built with backslashes. Replacing them lets Path.GetFileName split the
            ' path on Mono's forward-slash file system.
            Dim shown = form.pnlMoveRegion.Controls.OfType(Of ucImageBox)().Where(Function(u) u.Visible).Select(Function(u) Path.GetFileName(u.ImagePath.Replace("\", "/")))
            Assert.Equal({"k1001p4.jpg", "k1001p5.jpg", "k1001p6.jpg"}, shown.OrderBy(Function(n) n).ToArray())
        End Using
        Using first As New Bitmap(jpg(4)), second As New Bitmap(jpg(5)), shifted As New Bitmap(jpg(6))
            ' b is 100 × 80 and blue, and it is fitted into 60 × 60 keeping its aspect. The factor
            ' 60 / 100 gives 60 × 48.
            Assert.Equal(New Size(60, 48), first.Size)
            Assert.True(first.GetPixel(30, 24).B > 200)
            Assert.Equal(New Size(120, 90), second.Size)
            ' a keeps its 120 × 90 size. Some pixel on the middle row is less red than the
            ' background, showing the text was drawn across it.
            Assert.Contains(Enumerable.Range(0, 120), Function(x) second.GetPixel(x, 45).R < 100)
            ' Slot 6 now holds the lime image moved from slot 4, replacing the magenta file that
            ' stood there.
            Assert.True(shifted.GetPixel(25, 25).G > 200)
        End Using
        Using db As New DBImage(Nothing, Nothing)
            Dim rows = db.GetImageMst(2, "ASC").Rows
            Assert.Equal({1L, 2L, 3L}, rows.Cast(Of DataRow)().Select(Function(r) CLng(r("表示順"))).ToArray())
            ' Rows in display order are: b with the default easy comment, then a, then the shifted
            ' old row.
            Assert.Equal({"entrance", "", "old"}, rows.Cast(Of DataRow)().Select(Function(r) r("簡易コメント").ToString()).ToArray())
            Assert.Equal({0L, 1L, 0L}, rows.Cast(Of DataRow)().Select(Function(r) CLng(r("公開"))).ToArray())
            db.DBClose()
        End Using
    End Sub

    <Fact>
    Public Sub AFailedImportIsReportedAndItsProgressClosed()
        Dim folder As String = NewProgramFolder()
        Dim a As String = MakeImage(Path.Combine(folder, "a.png"), 120, 90, Color.Red, Imaging.ImageFormat.Png)
        ' A file stands where the folder of the first slot is to be made.
        Directory.CreateDirectory(Path.Combine(folder, "B_Jpeg"))
        File.WriteAllText(Path.Combine(folder, "B_Jpeg", "4"), "")
        Using answer As New MessageBoxAnswer(), form As New MainMaster(), driver As New Timer With {.Interval = 200}
            AddHandler driver.Tick, Sub()
                                        Dim dlg = Application.OpenForms.OfType(Of frmImageSelect)().FirstOrDefault()
                                        If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                        driver.Stop()
                                        dlg.pbSave.PerformClick()
                                    End Sub
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("物件番号:1001")))
            driver.Start()
            Drop(form, {a})
            ' Exactly one message is expected, read once the form has been re-enabled.
            Assert.True(WaitFor(Function() answer.Texts.Count > 0 AndAlso form.Enabled))
            Assert.StartsWith("画像の取込に失敗しました。", answer.Texts.Single())
            ' The progress dialog must also be gone after the failure.
            Assert.True(WaitFor(Function() Not Application.OpenForms.OfType(Of ProgressDialogExForm)().Any()))
        End Using
    End Sub

    <Fact>
    Public Sub MultiPageFileShowsEachPageAndImportsTheChosenOneOrNoneOnCancel()
        Dim folder As String = NewProgramFolder()
        Dim tif As String = MakeTiff(Path.Combine(folder, "plan.tif"))
        Dim seen As New List(Of String)
        Dim tileSizes As New List(Of Size)
        Dim cancel As Boolean = False
        Using answer As New MessageBoxAnswer(), form As New MainMaster(), driver As New Timer With {.Interval = 200}
            AddHandler driver.Tick, Sub()
                                        Dim pages = Application.OpenForms.OfType(Of frmMultiImage)().FirstOrDefault()
                                        ' On the second drop cancel is set, so the page picker is
                                        ' closed without a choice and no selection dialog follows.
                                        If pages IsNot Nothing AndAlso pages.Visible AndAlso cancel Then
                                            pages.closeButton.PerformClick()
                                        ElseIf pages IsNot Nothing AndAlso pages.Visible Then
                                            ' Each record is the page counter plus the page width:
                                            ' 1 / 2 80, then 2 / 2 40 after Next, then page 1
                                            ' again after Previous.
                                            seen.Add(pages.pageCountLabel.Text & " " & pages.widthLabel.Text)
                                            pages.nextToolButton.PerformClick()
                                            seen.Add(pages.pageCountLabel.Text & " " & pages.widthLabel.Text)
                                            pages.previousToolButton.PerformClick()
                                            seen.Add(pages.pageCountLabel.Text & " " & pages.widthLabel.Text)
                                            ' Next is pressed once more before OK, so page 2 (40 ×
                                            ' 30) is the one imported.
                                            pages.nextToolButton.PerformClick()
                                            pages.okButton.PerformClick()
                                        End If
                                        Dim dlg = Application.OpenForms.OfType(Of frmImageSelect)().FirstOrDefault()
                                        If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                        ' The tile's file is read into memory first, so the Image
                                        ' does not hold the file open.
                                        Using img As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(dlg.pnlMoveRegion.Controls.OfType(Of ucImageBox)().Single().ImagePath)))
                                            tileSizes.Add(img.Size)
                                        End Using
                                        dlg.Close()
                                    End Sub
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("物件番号:1001")))
            driver.Start()
            Drop(form, {tif})
            Assert.True(WaitFor(Function() tileSizes.Count > 0 OrElse answer.Texts.Count > 0))
            ' cancel is set only after the first drop has produced its tile or a message.
            cancel = True
            Drop(form, {tif})
            ' A cancelled drop gives nothing to wait for, so the test waits a fixed two seconds
            ' for any stray dialog or message.
            Dim until As Date = Now.AddSeconds(2)
            WaitFor(Function() Now > until)
            Assert.Empty(answer.Texts)
        End Using
        Assert.Equal({"1 / 2 80", "2 / 2 40", "1 / 2 80"}, seen.ToArray())
        ' Only the first drop reached the selection dialog, and the cancelled drop added no size.
        Assert.Equal({New Size(40, 30)}, tileSizes.ToArray())
    End Sub

    <Fact>
    Public Sub PlanBitmapIsConvertedIntoTheJpegBesideIt()
        Dim folder As String = NewProgramFolder()
        ' A plan bitmap with an upper-case .BMP extension sits in the slot the .JPG path below
        ' names.
        Directory.CreateDirectory(Path.Combine(folder, "B_Jpeg", "1"))
        MakeImage(Path.Combine(folder, "B_Jpeg", "1", "k1001p1.BMP"), 64, 48, Color.Blue, Imaging.ImageFormat.Bmp)
        Using answer As New MessageBoxAnswer(), form As New MainMaster()
            ' The path is passed in Windows form, with backslashes and an upper-case .JPG
            ' extension.
            GetType(MainMaster).GetMethod("PlanConvertPicture", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(form, {folder & "\B_Jpeg\1\k1001p1.JPG"})
        End Using
        ' Afterwards the folder holds only the lower-case .jpg file; the BMP is gone.
        Assert.Equal({"k1001p1.jpg"}, Directory.GetFiles(Path.Combine(folder, "B_Jpeg", "1")).Select(AddressOf Path.GetFileName).ToArray())
        Using jpg As Image = Image.FromFile(Path.Combine(folder, "B_Jpeg", "1", "k1001p1.jpg"))
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, jpg.RawFormat.Guid)
            Assert.Equal(New Size(64, 48), jpg.Size)
        End Using
    End Sub

    <Fact>
    Public Sub PlanDropPastPlan4IsRefusedBeforeTheDialog()
        Dim folder As String = NewProgramFolder()
        Using db As New DBImage(Nothing, Nothing)
            ' Three plans are already recorded, so two dropped files would make five.
            For order As Integer = 1 To 3
                db.AddImageMst(New MstImageInfo With {.ImageMastBukkenNo = 1001, .ImageMastSyurui = 1, .ImageMastOrder = order, .ImageMastComment = "", .ImageMastEasyComment = ""})
            Next
            db.DBClose()
        End Using
        Dim files = {MakeImage(Path.Combine(folder, "a.png"), 40, 30, Color.Red, Imaging.ImageFormat.Png), MakeImage(Path.Combine(folder, "b.png"), 40, 30, Color.Blue, Imaging.ImageFormat.Png)}
        Using answer As New MessageBoxAnswer(), form As New MainMaster()
            form.Show()
            Assert.True(WaitFor(Function() form.Text.Contains("物件番号:1001")))
            ' rdbMode1 switches to plans, so the drop is counted against the plan limit and
            ' refused before frmImageSelect opens.
            form.rdbMode1.PerformClick()
            Drop(form, files)
            Assert.True(WaitFor(Function() answer.Texts.Count > 0))
            Assert.StartsWith("登録枚数及び、移動した場合の間取の最大枚数を超えています。", answer.Texts(0))
            Assert.Empty(Application.OpenForms.OfType(Of frmImageSelect)())
        End Using
    End Sub

End Class
