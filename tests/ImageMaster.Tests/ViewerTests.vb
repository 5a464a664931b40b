Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ImageMaster

''' <summary>
''' The image viewer (frmImageShow) as MainMaster opens it: from 登録 and from a double-clicked tile,
''' modal, driven from a timer while it is open.
''' </summary>
Public Class ViewerTests

    ''' <summary>
    ''' Private instance members are reached through reflection, because the tests call event
    ''' handlers and read fields that MainMaster and the tools don't expose.
    ''' </summary>
    Friend Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>A JPEG of the given size written to path.</summary>
    Friend Shared Sub MakeJpeg(path As String, width As Integer, height As Integer)
        ' Creating the folder first lets callers name paths under B_Jpeg subfolders that don't
        ' exist yet. CreateDirectory does nothing when the folder is already there.
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        Using bmp As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.SteelBlue)
                ' The ellipse covers the top-left quarter, so the picture isn't one flat colour.
                ' Integer division keeps the sizes whole; for 400×300 the ellipse is 200×150 at
                ' (10,10).
                g.FillEllipse(Brushes.Orange, 10, 10, width \ 2, height \ 2)
            End Using
            bmp.Save(path, Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    ''' <summary>写真 order 1 of property 1001 (folder 4, not published): its file and its 画像マスタ row.</summary>
    Friend Shared Function SeedPhoto(folder As String) As String
        ' The slot folder "4" and the "p4" in the file name go together. The registration test
        ' expects the next file in folder "5", named k1001p5.jpg.
        Dim file As String = Path.Combine(folder, "B_Jpeg", "4", "k1001p4.jpg")
        MakeJpeg(file, 400, 300)
        Using db As New DBImage(Nothing, Nothing)
            ' Kind 2 is the kind PhotoRows reads back, so this row is the one the tests count and
            ' change. Its comment "外観" is what EditComment reports as shown before an edit.
            db.AddImageMst(New MstImageInfo With {.ImageMastBukkenNo = 1001, .ImageMastSyurui = 2, .ImageMastOrder = 1,
                                                  .ImageMastComment = "外観", .ImageMastEasyComment = ""})
            db.DBClose()
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Returns every kind-2 画像マスタ row as a DataTable, read through a fresh DBImage, so the tests
    ''' see what the program has committed. The Return inside Using still disposes the connection
    ''' object.
    ''' </summary>
    Friend Shared Function PhotoRows() As DataTable
        Using db As New DBImage(Nothing, Nothing)
            Dim rows = db.GetImageMst(2)
            db.DBClose()
            Return rows
        End Using
    End Function

    ''' <summary>Adds an Exif block with GPS data (35°40'12.34"N 139°45'30"E, WGS-84) to a JPEG, as a camera writes it, in either byte order.</summary>
    Friend Shared Sub AddGps(path As String, Optional bigEndian As Boolean = False)
        Dim tiff As New List(Of Byte)
        ' Each multi-byte value goes through here. BitConverter gives host-order bytes, which are
        ' little-endian on the machines these tests run on. Reversing them gives the Motorola
        ' (big-endian) order a big-endian TIFF header announces.
        Dim ordered = Sub(bytes As Byte()) tiff.AddRange(If(bigEndian, bytes.Reverse(), bytes))
        Dim u16 = Sub(v As Integer) ordered(BitConverter.GetBytes(CUShort(v)))
        Dim u32 = Sub(v As Long) ordered(BitConverter.GetBytes(CUInt(v)))
        ' Bytes and characters that fit in the entry stand there as they are; anything else is a number.
        Dim entry = Sub(tag As Integer, type As Integer, count As Integer, value As Long)
                        u16(tag) : u16(type) : u32(count)
                        ' TIFF types 1 (BYTE) and 2 (ASCII) with at most four items are stored
                        ' inline as a byte sequence, so they are copied in plain little-endian
                        ' byte order and never reversed. That makes 0x202 become bytes 2,2,0,0 and
                        ' "N" become 'N',0, in either byte order. Other values are numbers and go
                        ' through u32.
                        If type <= 2 AndAlso count <= 4 Then tiff.AddRange(BitConverter.GetBytes(CUInt(value))) Else u32(value)
                    End Sub
        ' "II"/"MM" and 42 form the TIFF header in the chosen order. The u32(8) that follows is
        ' the offset of IFD0, which starts right after the 8-byte header.
        tiff.AddRange(If(bigEndian, New Byte() {&H4D, &H4D, 0, &H2A}, New Byte() {&H49, &H49, &H2A, 0})) : u32(8)
        ' IFD0 holds a count of 1, one GPS-pointer entry (tag 8825h, LONG) and a next-IFD offset
        ' of 0. It ends at byte 8+2+12+4 = 26, which is where that entry points.
        u16(1) : entry(&H8825, 4, 1, 26) : u32(0)      ' IFD0: where the GPS IFD is
        ' Where the values too big for an entry begin: the GPS IFD at 26, plus its 2-byte count,
        ' six 12-byte entries and a 4-byte next-IFD link, gives 104. Latitude's three rationals
        ' take 104–127, longitude's take 128–151, and the datum string starts at 152.
        Dim data As Integer = 26 + 2 + 6 * 12 + 4
        u16(6)
        entry(&H0, 1, 4, &H202)                         ' GPSVersionID 2.2.0.0
        entry(&H1, 2, 2, AscW("N"c))
        entry(&H2, 5, 3, data)
        entry(&H3, 2, 2, AscW("E"c))
        entry(&H4, 5, 3, data + 24)
        ' The count of 7 is "WGS-84" plus its terminating NUL, written last at data+48.
        entry(&H12, 2, 7, data + 48)
        u32(0)
        ' Six RATIONAL numerator/denominator pairs: latitude 35/1 40/1 1234/100, then longitude
        ' 139/1 45/1 30/1. These are the strings the GPS test expects in the message.
        For Each v In {35, 1, 40, 1, 1234, 100, 139, 1, 45, 1, 30, 1}
            u32(v)
        Next
        tiff.AddRange(Text.Encoding.ASCII.GetBytes("WGS-84" & ChrW(0)))
        ' An APP1 Exif payload is "Exif" followed by two zero bytes, then the TIFF block.
        Dim app1 = Text.Encoding.ASCII.GetBytes("Exif" & ChrW(0) & ChrW(0)).Concat(tiff).ToArray()
        Dim jpeg = File.ReadAllBytes(path)
        ' A new SOI and an APP1 marker come first. The segment length is written big-endian and
        ' counts its own two length bytes. Skip(2) drops the file's original SOI, so the Exif
        ' segment lands directly after the one that remains.
        File.WriteAllBytes(path, New Byte() {&HFF, &HD8, &HFF, &HE1, CByte((app1.Length + 2) >> 8), CByte((app1.Length + 2) And &HFF)}.Concat(app1).Concat(jpeg.Skip(2)).ToArray())
    End Sub

    ''' <summary>
    ''' Native X11 and XTest entry points. They let the tests send real pointer and keyboard events
    ''' through the X server, so the viewer's own message loop handles them as user input.
    ''' </summary>
    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XKeysymToKeycode(display As IntPtr, keysym As IntPtr) As Byte
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XFlush(display As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeKeyEvent(display As IntPtr, keycode As UInteger, press As Boolean, delay As IntPtr) As Boolean
    End Function

    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeMotionEvent(display As IntPtr, screen As Integer, x As Integer, y As Integer, delay As IntPtr) As Boolean
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeButtonEvent(display As IntPtr, button As UInteger, press As Boolean, delay As IntPtr) As Boolean
    End Function

    ''' <summary>Lets the forms run for the given time.</summary>
    Friend Shared Sub Pump(milliseconds As Integer)
        ' The limit is wall-clock time. Events keep being processed until then, even if the forms
        ' are idle.
        Dim limit As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < limit
            Application.DoEvents()
            ' The short sleep keeps the loop from spinning a core between DoEvents calls.
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Moves the X pointer through the screen points with the left button held (one point: a click).</summary>
    Friend Shared Sub DragMouse(ParamArray points As Point())
        ' A zero name opens the default display from the DISPLAY environment.
        Dim display = XOpenDisplay(IntPtr.Zero)
        For i As Integer = 0 To points.Length - 1
            ' Screen -1 means the pointer's current screen in XTest. The button is pressed only
            ' after the pointer reaches the first point, so the later points form a drag from
            ' there.
            XTestFakeMotionEvent(display, -1, points(i).X, points(i).Y, IntPtr.Zero)
            If i = 0 Then XTestFakeButtonEvent(display, 1, True, IntPtr.Zero)
            XFlush(display)
            ' Each step is flushed and then pumped, so the form sees every motion before the next
            ' one arrives.
            Pump(60)
        Next
        XTestFakeButtonEvent(display, 1, False, IntPtr.Zero)
        XCloseDisplay(display)
        ' The extra pump lets the release and any click handling finish before the caller checks
        ' results.
        Pump(200)
    End Sub

    ''' <summary>Types a key chord on the X keyboard (keysyms, pressed in order, released in reverse).</summary>
    Friend Shared Sub PressKeys(ParamArray keysyms As Integer())
        Dim display = XOpenDisplay(IntPtr.Zero)
        ' Keysyms become keycodes for the current keyboard mapping. 0xFFE3 (Control_L) and 0xFFE1
        ' (Shift_L) are the modifier keysyms named at the call sites.
        Dim codes = keysyms.Select(Function(k) CUInt(XKeysymToKeycode(display, New IntPtr(k)))).ToArray()
        For Each c In codes
            XTestFakeKeyEvent(display, c, True, IntPtr.Zero)
        Next
        ' Releasing in reverse keeps the modifiers held until the last key is up, so the target
        ' sees a true chord such as Ctrl+S.
        For Each c In codes.Reverse()
            XTestFakeKeyEvent(display, c, False, IntPtr.Zero)
        Next
        XCloseDisplay(display)
    End Sub

    ''' <summary>A program folder as installed (with B_Temp), the command line the program was started with, and MainMaster shown with its grid.</summary>
    Friend Shared Function StartMain(Optional editMode As Integer = 0) As MainMaster
        Dim folder As String = NewProgramFolder()
        Directory.CreateDirectory(Path.Combine(folder, "B_Temp"))
        ' These shared settings have to be in place before MainMaster is created, because the form
        ' reads them as it starts. editMode 2 is the read-only case in the tests below.
        DefineCommon._DreamUserNumber = "1"
        DefineCommon._DreamEditMode = editMode
        CommandLineControl.cmbInfo = New CommandLineInfo()
        ' The photo and its row exist before the form opens, so the first load shows property 1001
        ' with one tile.
        SeedPhoto(folder)
        Dim main As New MainMaster()
        main.Show()
        ' The main form fills its caption and tiles after Show. Waiting for both keeps later tile
        ' lookups from running against an empty grid.
        Assert.True(WaitFor(Function() main.Text.Contains("物件番号:1001") AndAlso Tiles(main).Length > 0))
        Return main
    End Function

    Friend Shared Function Tiles(main As MainMaster) As ucImageBox()
        Dim boxes = TryCast(GetType(MainMaster).GetField("m_DynamicUC", Hidden).GetValue(main), ucImageBox())
        ' The tile array can hold unused slots. Only tiles with a non-empty ImageMemo count as
        ' showing an image, so Length is 0 once the photo is deleted.
        Return If(boxes, New ucImageBox() {}).Where(Function(b) b IsNot Nothing AndAlso b.ImageMemo <> "").ToArray()
    End Function

    ''' <summary>Double-clicks the first tile as the user does; returns when the viewer it opens has closed.</summary>
    Friend Shared Sub DoubleClickTile(main As MainMaster)
        ' The private double-click handler is called directly with a left double-click. Because
        ' the viewer opens modally, Invoke returns only after it closes, so the OnViewer timer
        ' must already be running.
        GetType(MainMaster).GetMethod("ControlImageBoxDblClickEvent", Hidden).Invoke(main,
            New Object() {Tiles(main)(0), New MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0)})
    End Sub

    ''' <summary>Runs action once on the viewer when it is shown with its image; the action closes it.</summary>
    Friend Shared Function OnViewer(action As Action(Of frmImageShow)) As Timer
        ' A WinForms Timer ticks on the UI thread. Since the modal viewer pumps messages, these
        ' ticks still arrive while DoubleClickTile or a menu click is blocked.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                Dim viewer = Application.OpenForms.OfType(Of frmImageShow)().FirstOrDefault()
                ' Ticks that come before the viewer is visible and able to process its image are
                ' ignored. The action therefore never runs against a half-loaded viewer.
                If viewer Is Nothing OrElse Not viewer.Visible OrElse Not viewer.CanProcessing() Then Return
                ' Stopping before the action matters. The action clicks menus and waits, which
                ' pumps messages, and a still-running timer could re-enter and run the action a
                ' second time.
                t.Stop()
                action(viewer)
            End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Answers the next file dialog (the stand-in's open or save dialog) as a user does: types the
    ''' path into its file-name box and presses Open/Save.
    ''' </summary>
    Friend Shared Function AnswerFileDialog(fileName As String) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                ' The dialog is found by its type name among the open forms. Ticks keep firing
                ' until one is visible.
                Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
                If dialog Is Nothing Then Return
                t.Stop()
                ' The file-name box is picked as the editable, still-empty combo box. Other
                ' editable combos in the dialog already carry text.
                dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.Text = "").Text = fileName
                dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
            End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Edits the image's comment in the viewer's 画像コメント panel, as the user types it; returns the comment shown before.</summary>
    Friend Shared Function EditComment(viewer As frmImageShow, comment As String) As String
        ' The menu item opens the comment tool in toolPanel. ShownTool expects exactly one such
        ' tool to be shown there.
        viewer.commentMenuItem.PerformClick()
        Dim box = ShownTool(Of ImageCommentTool)(viewer).txtImageComment
        ' Assigning to the function name sets its return value, so the old text is captured before
        ' the new text replaces it.
        EditComment = box.Text
        box.Text = comment
    End Function

    Friend Shared Function ShownTool(Of T As Control)(viewer As frmImageShow) As T
        ' Single throws if the panel holds none or more than one tool of type T. A test fails
        ' outright instead of acting on the wrong tool.
        Return viewer.toolPanel.Controls.OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub RegisterOpensTheViewerAndSaveWritesTheNextSlot()
        Using answer As New MessageBoxAnswer(), main = StartMain()
            Dim source As String = Path.Combine(SystemProperty.AppPath, "new.jpg")
            MakeJpeg(source, 640, 480)
            Dim tooWide As String = Path.Combine(SystemProperty.AppPath, "wide.jpg")
            ' An image 5000 pixels wide is over the 4096-pixel limit that the one expected message
            ' mentions.
            MakeJpeg(tooWide, 5000, 20)
            Dim caption As String = Nothing
            Using dialog = AnswerFileDialog(source),
                  viewer = OnViewer(Sub(v)
                                        caption = v.fileNameLabel.Text
                                        ' A file past 4096 pixels is refused and leaves the shown image as it is.
                                        Using wide = AnswerFileDialog(tooWide)
                                            v.openMenuItem.PerformClick()
                                        End Using
                                        ' Saving is offered only once the viewer is ready, so the
                                        ' click waits for the menu item to be enabled.
                                        Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                                        v.saveMenuItem.PerformClick()
                                    End Sub)
                ' 登録 first opens the file dialog, which the outer timer answers with new.jpg. It
                ' then shows the viewer modally, so this call returns once the viewer has closed.
                main.登録ToolStripMenuItem.PerformClick()
            End Using
            Assert.Equal("new.jpg", caption)
            Assert.Contains("4096", answer.Texts.Single())
            ' The new file takes slot 5, after the seeded slot 4. Its width of 640 shows it was
            ' new.jpg and not the refused wide image.
            Dim saved As String = Path.Combine(SystemProperty.AppPath, "B_Jpeg", "5", "k1001p5.jpg")
            Using img = Image.FromFile(saved)
                Assert.Equal(640, img.Width)
            End Using
            ' The table now holds two kind-2 rows. Their display orders run 1 and 2, even though
            ' the file went to slot 5.
            Assert.Equal({1L, 2L}, PhotoRows().Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("表示順"))))
            ' The grid refreshes after the viewer closes. Waiting for a tile with index 5 shows
            ' the new photo was loaded.
            Assert.True(WaitFor(Function() Tiles(main).Any(Function(b) b.ImageIndex = 5)))
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickShowsTheImageAndSaveAfterAnEditRewritesFileAndRow()
        Using answer As New MessageBoxAnswer(), main = StartMain()
            Dim file As String = Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg")
            ' The file is backdated a day. A modification time within the last minute then proves
            ' that the save rewrote it.
            IO.File.SetLastWriteTime(file, Now.AddDays(-1))
            Dim caption As String = Nothing, width As Integer, shownComment As String = Nothing
            Using viewer = OnViewer(Sub(v)
                                        caption = v.Text
                                        width = v.mainImageKit.ImageWidth
                                        shownComment = EditComment(v, "南側から")
                                        Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                                        v.saveMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.Contains("写真1", caption)
            Assert.Equal(400, width)
            Assert.Equal("外観", shownComment)
            Assert.True(IO.File.GetLastWriteTime(file) > Now.AddMinutes(-1))
            ' Single also checks that saving changed the existing row and added no second one.
            Assert.Equal("南側から", PhotoRows().Rows.Cast(Of DataRow)().Single()("コメント"))
            ' Editing and saving produced no message box.
            Assert.Empty(answer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesFileAndRowAfterConfirmation()
        ' The OK answer confirms the deletion prompt, which must be the only message shown.
        Using answer As New MessageBoxAnswer(DialogResult.OK), main = StartMain()
            Using viewer = OnViewer(Sub(v) v.deleteMenuItem.PerformClick())
                DoubleClickTile(main)
            End Using
            Assert.Contains("画像ファイルを削除します", answer.Texts.Single())
            Assert.False(File.Exists(Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg")))
            Assert.Equal(0, PhotoRows().Rows.Count)
            ' Removing the row and file also empties the grid. Tiles counts only tiles that show
            ' an image.
            Assert.True(WaitFor(Function() Tiles(main).Length = 0))
        End Using
    End Sub

    <Fact>
    Public Sub CloseWithUnsavedChangesAsksFirst()
        Using main = StartMain()
            Dim asked As New List(Of String), stayedOpen As Boolean
            Using viewer = OnViewer(Sub(v)
                                        ' Closing right after opening, with nothing changed, shows
                                        ' no prompt. With no MessageBoxAnswer in place here, a
                                        ' prompt would block the test.
                                        v.closeMenuItem.PerformClick()
                                        Assert.False(v.Visible, "an unchanged image closes without asking")
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Using viewer = OnViewer(Sub(v)
                                        EditComment(v, "南側から")
                                        Using cancel As New MessageBoxAnswer(DialogResult.Cancel)
                                            ' Cancel at the unsaved-changes prompt keeps the
                                            ' viewer open. A second close answered No then closes
                                            ' it without saving, so two prompts are recorded.
                                            v.closeMenuItem.PerformClick()
                                            asked.AddRange(cancel.Texts)
                                        End Using
                                        stayedOpen = v.Visible
                                        Using no As New MessageBoxAnswer(DialogResult.No)
                                            v.closeMenuItem.PerformClick()
                                            asked.AddRange(no.Texts)
                                        End Using
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.True(stayedOpen)
            Assert.Equal(2, asked.Count)
            Assert.Contains("画像が保存されていません", asked(0))
            ' After the No answer, no viewer is left among the open forms.
            Assert.True(Application.OpenForms.OfType(Of frmImageShow)().Count = 0)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsWritesACopyUnlessStockOnly()
        Using answer As New MessageBoxAnswer(), main = StartMain()
            Dim copy As String = Path.Combine(SystemProperty.AppPath, "copy.jpg")
            Using dialog = AnswerFileDialog(copy),
                  viewer = OnViewer(Sub(v)
                                        Assert.True(WaitFor(Function() v.saveAsMenuItem.Enabled))
                                        v.saveAsMenuItem.PerformClick()
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Using img = Image.FromFile(copy)
                Assert.Equal(400, img.Width)
            End Using
            ' Save As writes only the copy at the chosen path. The 画像マスタ still holds the single
            ' row.
            Assert.Equal(1, PhotoRows().Rows.Count)

            ' With stock-only authority turned on, the next viewer has to keep Save As disabled.
            CommandLineControl.cmbInfo.IsStockOnlyAuthrority = True
            Dim enabled As Boolean = True
            Using viewer = OnViewer(Sub(v)
                                        ' The result is True only if WaitFor never sees the item
                                        ' disabled. So the assertion fails if Save As stays
                                        ' enabled.
                                        enabled = Not WaitFor(Function() Not v.saveAsMenuItem.Enabled)
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.False(enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SaveOptionsSetQualityPerKindWithSizesAndPreview()
        Using answer As New MessageBoxAnswer(), main = StartMain()
            ' The ini is written before the viewer opens, so kind 2's own quality flags are in
            ' place when the save-option tool reads them.
            IO.File.WriteAllText(Path.Combine(SystemProperty.AppPath, "B_system", "1B_SysDat.ini"),
                              "[ImageProperty]" & vbCrLf & "JpegParamsApplied2=1" & vbCrLf & "JpegFileSizeUpperLimit2=1" & vbCrLf)
            Dim before As String = Nothing, after As String = Nothing, preview As Integer, upperLimit As Boolean
            Using viewer = OnViewer(Sub(v)
                                        v.saveOptionMenuItem.PerformClick()
                                        Dim tool = ShownTool(Of ImageSaveOptionTool)(v)
                                        ' With the kind's parameters applied, the tool opens in
                                        ' mode 3.
                                        Assert.True(tool.rbMode3.Checked)
                                        upperLimit = tool.upperLimitLabel.Visible
                                        tool.quantumRadioButton.PerformClick()
                                        tool.quantumTrackBar.Value = 30
                                        ' Setting Value raises no mouse event. Calling the MouseUp
                                        ' handler runs the step that recomputes the sizes and
                                        ' preview, as releasing the slider would.
                                        GetType(ImageSaveOptionTool).GetMethod("quantumTrackBar_MouseUp", Hidden).Invoke(tool,
                                            New Object() {tool.quantumTrackBar, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                                        before = tool.saveBeforeLabel.Text
                                        after = tool.saveAfterLabel.Text
                                        preview = tool.testImageKit.ImageWidth
                                        ' Switching to mode 2 selects the file-size radio button.
                                        ' The quality settings made above are still what the ini
                                        ' is expected to hold afterwards.
                                        tool.rbMode2.PerformClick()
                                        Assert.True(tool.filesizeRadioButton.Checked)
                                        EditComment(v, "南側から")
                                        Assert.True(WaitFor(Function() v.saveMenuItem.Enabled))
                                        v.saveMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Dim file As String = Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg")
            ' The after-size label starts with the saved file's length in bytes, grouped with
            ' thousands separators, as the "#,0" format gives.
            Assert.StartsWith(New FileInfo(file).Length.ToString("#,0"), after)
            Assert.NotEqual(before, after)
            Assert.Equal(400, preview)
            Assert.True(upperLimit, "the kind's own upper-limit setting is read")
            Using ini As New IniProfile(DefineCommon._SystemDataFile)
                ini.ApplicationName = "ImageProperty"
                ini.KeyName = "SavePriority2"
                ' The -1 default makes a missing key fail the check. SavePriority2 0 and
                ' JpegQuantum2 30 come from the kind-2 choices, and SavePriority1 is 1.
                Assert.Equal(0, ini.GetInteger(-1))
                ini.KeyName = "JpegQuantum2"
                Assert.Equal(30, ini.GetInteger(-1))
                ini.KeyName = "SavePriority1"
                Assert.Equal(1, ini.GetInteger(-1))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PrintMakesThePageAndPropertiesAskTheShell()
        Using answer As New MessageBoxAnswer(DialogResult.OK), main = StartMain()
            Dim propertyMessages As Integer = -1
            Using viewer = OnViewer(Sub(v)
                                        v.printMenuItem.PerformClick()
                                        v.propertyMenuItem.PerformClick()
                                        ' Two messages have been answered by this point.
                                        propertyMessages = answer.Texts.Count
                                        ' The image file is deleted before the second property
                                        ' request, which then adds one more message, for three in
                                        ' total.
                                        File.Delete(Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg"))
                                        v.propertyMenuItem.PerformClick()
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            ' The second message ends with the path of the printed page image. Splitting on both
            ' line-break characters and dropping empty parts leaves that path as the last entry.
            Dim page As String = answer.Texts(1).Split({ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries).Last()
            Using img = Image.FromFile(page)
                ' The page image is 1240 pixels wide.
                Assert.Equal(1240, img.Width)
            End Using
            Assert.Equal(2, propertyMessages)
            Assert.Equal(3, answer.Texts.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomMenuItemsAndSplitButton()
        Using answer As New MessageBoxAnswer(), main = StartMain()
            Dim labels As New List(Of String), scale As Single, listed As Boolean
            Using viewer = OnViewer(Sub(v)
                                        v.ratio200MenuItem.PerformClick()
                                        labels.Add(v.zoomPropertyLabel.Text)
                                        ' The display scale is read right after choosing 200%, so
                                        ' it is expected to be 2.0.
                                        scale = v.mainImageKit.DispScaleX
                                        For Each item In {v.zoomScaleMenuItem, v.zoomWidthMenuItem, v.zoomHeightMenuItem}
                                            item.PerformClick()
                                            labels.Add(v.zoomPropertyLabel.Text)
                                        Next
                                        ' Clicking the split button's main part gives "実寸：800%",
                                        ' the fifth label.
                                        v.zoomToolButton.PerformButtonClick()
                                        labels.Add(v.zoomPropertyLabel.Text)
                                        ' Calling the MouseEnter handler directly gets the
                                        ' drop-down ready before it is opened. The 400% item is
                                        ' then listed and can be clicked.
                                        GetType(frmImageShow).GetMethod("zoomMenuItem_MouseEnter", Hidden).Invoke(v, {v.zoomToolButton, EventArgs.Empty})
                                        v.zoomToolButton.ShowDropDown()
                                        listed = v.ratio400MenuItem.Visible
                                        v.ratio400MenuItem.PerformClick()
                                        labels.Add(v.zoomPropertyLabel.Text)
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.Equal({"実寸：200%", "ｲﾒｰｼﾞ全体", "ｲﾒｰｼﾞ幅", "ｲﾒｰｼﾞ高さ", "実寸：800%", "実寸：400%"}, labels)
            Assert.True(listed, "the split button's drop-down lists the zoom items")
            Assert.Equal(2.0F, scale)
        End Using
    End Sub

    <Fact>
    Public Sub ReadOnlyModeOpensTheViewerWithoutEditing()
        Using answer As New MessageBoxAnswer(), main = StartMain(editMode:=2)
            Dim available As New List(Of Boolean)
            ' Created before the viewer opens, this timer closes the viewer a second after the
            ' keys are sent if it is still open. The modal viewer then returns control without any
            ' saving or deleting.
            Using closeLater As New Timer With {.Interval = 1000},
                  viewer = OnViewer(Sub(v)
                                        available.AddRange({v.saveMenuItem.Available, v.deleteMenuItem.Available, v.imageMenuItem.Available, v.printMenuItem.Available})
                                        ' The hidden items' shortcut keys run none of them. The viewer's own message
                                        ' loop takes the keys (it runs shortcuts, DoEvents does not); then it closes.
                                        v.Activate()
                                        v.mainImageKit.Focus()
                                        PressKeys(&HFFE3, AscW("d"c))   ' Control_L, d
                                        PressKeys(&HFFE3, AscW("s"c))
                                        AddHandler closeLater.Tick, Sub()
                                                                        closeLater.Stop()
                                                                        If v.Visible Then v.closeMenuItem.PerformClick()
                                                                    End Sub
                                        closeLater.Start()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            ' In read-only mode save, delete and image are hidden and print stays available. That
            ' matches the order they are added above.
            Assert.Equal({False, False, False, True}, available)
            Assert.Empty(answer.Texts)
            ' Neither Ctrl+D nor Ctrl+S deleted or saved anything, and no message box appeared.
            Assert.True(File.Exists(Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg")))
            Assert.Equal(1, PhotoRows().Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreReadOnOpenAndWrittenOnClose()
        Using answer As New MessageBoxAnswer(), main = StartMain()
            Dim settings As String = Path.Combine(SystemProperty.AppPath, "B_system", "1B_SysDat.ini")
            ' This ini replaces the settings file before the first viewer opens, so the grid and
            ' span are read from it.
            File.WriteAllText(settings, "[ImageProperty]" & vbCrLf & "ShowGrid=1" & vbCrLf & "GridSpan=25" & vbCrLf)
            Dim grid As Boolean, span As Decimal, location As Point
            Using viewer = OnViewer(Sub(v)
                                        grid = v.gridMenuItem.Checked
                                        span = v.spanToolUpDown.Value
                                        v.rulerMenuItem.PerformClick()
                                        ' This position is written on close. After the reopen
                                        ' further down, the viewer must come back at it.
                                        v.Location = New Point(123, 45)
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.True(grid)
            Assert.Equal(25D, span)
            Assert.Contains("ShowRuler=1", File.ReadAllText(settings))

            ' 登録 with its file dialog cancelled closes the viewer without moving the stored position.
            Dim cancel As New Timer With {.Interval = 100}
            AddHandler cancel.Tick,
                Sub()
                    Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
                    If dialog Is Nothing Then Return
                    cancel.Stop()
                    dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick()
                End Sub
            ' The cancel timer is started before 登録 because the file dialog is modal and blocks
            ' the call until a button is clicked.
            cancel.Start()
            main.登録ToolStripMenuItem.PerformClick()
            ' The timer is disposed once 登録 returns, so it cannot answer a later dialog.
            cancel.Dispose()
            Using viewer = OnViewer(Sub(v)
                                        location = v.Location
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            ' The reopened viewer is at the position stored when the first viewer closed.
            Assert.Equal(New Point(123, 45), location)
        End Using
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ShiftCtrlCShowsTheGpsInformation(bigEndian As Boolean)
        Using answer As New MessageBoxAnswer(), main = StartMain()
            ' GPS Exif is added to the seeded photo in the byte order of this test case, before
            ' the viewer loads it.
            AddGps(Path.Combine(SystemProperty.AppPath, "B_Jpeg", "4", "k1001p4.jpg"), bigEndian)
            Using viewer = OnViewer(Sub(v)
                                        v.Activate()
                                        v.mainImageKit.Focus()
                                        PressKeys(&HFFE1, &HFFE3, AscW("c"c))   ' Shift_L, Control_L, c
                                        ' Closing waits until the key chord has produced its
                                        ' message. The asserts then find exactly one text.
                                        WaitFor(Function() answer.Texts.Count > 0)
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            ' Each rational is shown as numerator/denominator, as it was written, in both byte
            ' orders.
            Assert.Contains("Latitude：N 35/1 40/1 1234/100", answer.Texts.Single())
            Assert.Contains("Longitude：E 139/1 45/1 30/1", answer.Texts.Single())
            Assert.Contains("MapDatum：WGS-84", answer.Texts.Single())
        End Using
    End Sub

    ''' <summary>Waits for the image viewer that xdg-open hands images to here (feh) to show a file whose path ends with fileEnd, then closes it.</summary>
    Private Shared Function OutsideViewerShowed(fileEnd As String) As Boolean
        Dim shown As Process = Nothing
        WaitFor(Function()
                    ' /proc cmdline holds NUL-separated arguments. With the trailing NUL trimmed,
                    ' the path argument sits at the end, so EndsWith matches it.
                    shown = Process.GetProcessesByName("feh").FirstOrDefault(
                        Function(p) File.ReadAllText("/proc/" & p.Id & "/cmdline").TrimEnd(ChrW(0)).EndsWith(fileEnd))
                    Return shown IsNot Nothing
                End Function)
        ' The process is killed so that a later call does not find this same process again.
        If shown IsNot Nothing Then shown.Kill()
        Return shown IsNot Nothing
    End Function

    <Fact>
    Public Sub OutsideProgramShowsTheSourceAndTheEditedImage()
        Using answer As New MessageBoxAnswer(), main = StartMain()
            Dim source, edited, preview As Boolean
            Using viewer = OnViewer(Sub(v)
                                        ' Backslashes become slashes so the path matches the one
                                        ' that appears in the outside process's command line.
                                        Dim temporary As String = v._temporaryFile.Replace("\", "/")
                                        v.explorerSourceMenuItem.PerformClick()
                                        source = OutsideViewerShowed(Path.Combine("B_Jpeg", "4", "k1001p4.jpg"))
                                        v.explorerEditableMenuItem.PerformClick()
                                        ' The editable copy is the temporary file. Opening the
                                        ' preview from the save-option tool is expected to show
                                        ' the same file.
                                        edited = OutsideViewerShowed(temporary)
                                        v.saveOptionMenuItem.PerformClick()
                                        Dim tool = ShownTool(Of ImageSaveOptionTool)(v)
                                        ' The double-click handler is called directly, as a
                                        ' double-click on the preview would.
                                        GetType(ImageSaveOptionTool).GetMethod("testImageKit_DblClick", Hidden).Invoke(tool,
                                            New Object() {tool.testImageKit, EventArgs.Empty})
                                        preview = OutsideViewerShowed(temporary)
                                        v.closeMenuItem.PerformClick()
                                    End Sub)
                DoubleClickTile(main)
            End Using
            Assert.True(source)
            Assert.True(edited)
            Assert.True(preview)
            ' Opening the outside viewer three times produced no message boxes.
            Assert.Empty(answer.Texts)
        End Using
    End Sub

End Class
