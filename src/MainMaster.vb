' Shows the images of one property in a scrolling grid of ucImageBox controls and lets the user
' edit, add, delete, select and reorder them. Load reads the property through DefineCommon._db,
' builds the ini and temp paths, reads ini options and starts Timer1, whose first tick runs
' LoadImageData. LoadImageData rebuilds the grid through DreamImageLoad, which sizes it with
' RowColSet, fills m_DynamicUC and wires click handlers in registration mode or drag handlers in
' move mode. In registration mode, selections feed the lower panel and save or delete through
' ImageMaker; in move mode MoveColumnIndex picks the cell under a dragged box and
' ControlMouseUpEvent moves the image there. Most methods share m_DynamicUC, m_UcCoordinates,
' m_Row/m_Col, m_BlockNum and the DefineCommon mode flags, and InitStaticControl must run before
' InitContorol because it sets the cell size that InitContorol uses.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Data.OleDb

Partial Public Class MainMaster
    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so Member_Ippan is 0 and Member_Rafu is 3.
    ''' </summary>
    Private Enum Member_ID As Integer
        Member_Ippan
        Member_Mail
        Member_Kaiin
        Member_Rafu
    End Enum

    ''' <summary>
    ''' Slot in m_DynamicUC of the last box selected by a plain or Ctrl click, used as the anchor
    ''' for Shift range selection. LoadImageData resets it to -1, and with -1 a Shift click selects
    ''' only the clicked box and becomes the new anchor.
    ''' </summary>
    Private m_LastClickImage As Integer

    ''' <summary>
    ''' Set by KeyDown only when Shift alone is pressed in registration mode, and cleared by every
    ''' other key press; the click handler reads Control.ModifierKeys rather than this flag.
    ''' </summary>
    Private m_ShiftKeyDown As Boolean
    ''' <summary>
    ''' While True, both mode radio handlers return at once and the select menus skip the
    ''' unsaved-change check. It is raised around Control_Init, load and the revert of a refused
    ''' mode switch, so that setting Checked from code does not start a reload.
    ''' </summary>
    Private m_ControlLockEvent As Boolean
    ''' <summary>
    ''' Set by the Click events of the two checkboxes, which WinForms raises for user clicks and not
    ''' when code assigns Checked.
    ''' </summary>
    Private m_ControlChange As Boolean

    'ボタン色：公開／非公開
    Private Const Cor_PictHPButonnOn As Long = &HC0C0FF
    ''' <summary>
    ''' ColorTranslator.FromWin32 reads these values as 0x00BBGGRR, so the low byte is red:
    ''' &amp;HC0C0FF gives red FF with green and blue C0.
    ''' </summary>
    Private Const Cor_PictHPButonnOff As Long = &H80FF80

    'ボタン色：会員／一般
    Private Const Cor_PictKaiinButonnOn As Long = &HFFFF00
    ''' <summary>
    ''' Same value as the HP off colour, so both checkboxes look alike when unchecked and differ
    ''' only by their text.
    ''' </summary>
    Private Const Cor_PictKaiinButonnOff As Long = &H80FF80

    ''' <summary>
    ''' Last table read from the image master. LoadImageData puts the whole list for the mode here,
    ''' but clicks, double-clicks and ControlChangeCheck overwrite it with a single-image query, so
    ''' its content depends on the most recent call.
    ''' </summary>
    Private m_dtImage As DataTable

    ''' <summary>
    ''' Path helpers used throughout: adding a trailing backslash, stripping a path, changing an
    ''' extension and finding a folder part.
    ''' </summary>
    Private m_shlw As New SystemControl

    ''' <summary>
    ''' Point inside the box where the left button went down; MouseMove shifts the box by the
    ''' cursor's distance from this point, so the grab point stays under the cursor.
    ''' </summary>
    Private m_MousePoint As Point
    ''' <summary>
    ''' Timer2_Tick clears this while it scrolls and sets it again afterwards, so MouseMove neither
    ''' moves the box nor retargets during the scroll.
    ''' </summary>
    Private m_AllowMove As Boolean = True

    ''' <summary>
    ''' One candidate cell for a drop: its slot index and the overlap area with the dragged box,
    ''' collected by MoveColumnIndex.
    ''' </summary>
    Private Structure MoveIndex
        Public dblMenseki As Double
        Public intIndex As Integer
    End Structure

    ''' <summary>
    ''' Boxes currently shown, one slot per grid cell (m_Col * m_Row); each box's Tag holds its own
    ''' slot index as text. Slots past the last image stay Nothing in registration mode, while in
    ''' move mode every slot holds a box.
    ''' </summary>
    Private m_DynamicUC() As ucImageBox = Nothing
    ''' <summary>
    ''' Box under the current drag, set on mouse down and read by Timer2_Tick to decide where to
    ''' scroll.
    ''' </summary>
    Private m_UC As ucImageBox = Nothing
    ''' <summary>
    ''' Staging boxes built by DreamImageLoad, one per display order, then copied into m_DynamicUC
    ''' and released.
    ''' </summary>
    Private m_ImageBox() As ucImageBox = Nothing
    ''' <summary>
    ''' Paths from the last drop on ddlabel, stored by the DragDrop handler and consumed by
    ''' Timer3_Tick.
    ''' </summary>
    Private m_DDImageFiles() As String

    ''' <summary>
    ''' Rectangle of one cell: P1 is the top-left corner and P2 is P1 plus the cell size.
    ''' </summary>
    Private Structure ControlCoordinates
        Dim P1 As Point
        Dim P2 As Point
        Dim Width As Integer
        Dim Height As Integer
    End Structure

    ''' <summary>
    ''' One entry per cell in row-major order, filled by InitContorol and used for snapping boxes
    ''' back and for drop hit tests.
    ''' </summary>
    Private m_UcCoordinates() As ControlCoordinates

    ''' <summary>
    ''' Rows are replaced by RowColSet before each grid is built; m_Col is never reassigned in this
    ''' class, so the grid always has four columns.
    ''' </summary>
    Private m_Row As Integer = 12
    Private m_Col As Integer = 4
    ''' <summary>
    ''' Default cell size only; InitStaticControl replaces both values with the size of
    ''' m_DynamicUC(0).
    ''' </summary>
    Private m_Control_X As Integer = 250
    Private m_Control_Y As Integer = 200
    ''' <summary>
    ''' Half the gap between cells: grid lines are drawn with a pen twice this wide and each box
    ''' sits this far inside its cell, so with 7 the gap is 14 pixels.
    ''' </summary>
    Private m_CorrectionValue As Integer = 7 '補正値

    ''' <summary>
    ''' Target slot picked while dragging; -1 means no target yet, which makes ControlMouseUpEvent
    ''' compute one itself.
    ''' </summary>
    Private m_BlockNum As Integer = -1

    Private m_InitPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
    ''' <summary>
    ''' Same extensions as the pattern Timer3_Tick matches dropped file names against.
    ''' </summary>
    Private m_OpenExt As String = "jpg;jpeg;bmp;png;pcx;fpx;tif;tiff;gif"
    Private m_DispErr As Boolean = False
    ''' <summary>
    ''' Declared without As, these fields are typed Object and hold boxed Integers.
    ''' </summary>
    Private typ_JPEG_DCT = 4
    Private typ_JPEG_PDCT = 5

    ''' <summary>
    ''' Created by ProgressShow and closed and set to Nothing by ProgressClose; ProgressConverting
    ''' updates it only while it is not Nothing, so progress reported outside a show/close pair is
    ''' dropped.
    ''' </summary>
    Private _progressDialog As ProgressDialogEx = Nothing     'プログレス

    ''' <summary>
    ''' Folder numbers touched by the last drag move, split from a comma list and handed to
    ''' ImageSelectRefresh.
    ''' </summary>
    Private m_refIndex() As String
    ''' <summary>
    ''' 一覧の設定行数と列数
    ''' </summary>
    ''' <param name="cnt">画像の枚数を基準にする</param>
    ''' <remarks></remarks>
    Private Sub RowColSet(ByVal cnt As Integer)
        ' Integer despite its name, so the Math.Floor results assigned below are converted to
        ' whole numbers.
        Dim dblValue As Integer = 0
        Dim sabun As Integer
        Dim setRow As Integer = 0, setCol As Integer = 0

        ' 行カウントを取得
        dblValue = 0
        sabun = 0

        ' Registration mode gives just enough rows for cnt images at m_Col per row, at least one:
        ' cnt 9 gives Floor(9/4) = 2 plus 1 for the remainder, so 3 rows; cnt 0 gives 1 row.
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID Then

            ' Floor plans always get one row of m_Col cells, whatever cnt is.
            If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
                setRow = 1
            Else
                ' Floor of the division plus one more row when there is a remainder is a ceiling:
                ' 8 images give 2 rows, 9 give 3.
                dblValue = Math.Floor(CDbl(cnt) / m_Col)
                sabun = cnt Mod m_Col

                '前処理
                If setRow = 0 Then
                    setRow = 1
                End If

                If sabun <> 0 Then
                    dblValue = dblValue + 1
                End If

                ' Zero images still produce one row, so the grid and m_DynamicUC are never empty.
                If dblValue = 0 Then
                    dblValue = 1
                End If

                setRow = dblValue
            End If
        Else
            ' Move mode keeps the same one-row layout for floor plans.
            If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
                setRow = 1
            Else
                ' Move mode shows at least 5 rows, 20 cells, so there are empty cells to drop onto
                ' even with few images.
                If cnt <= 20 Then
                    setRow = 5
                Else
                    ' Above 20 images the rows are the ceiling of cnt / m_Col: 21 images give 5
                    ' plus 1, so 6 rows.
                    dblValue = Math.Floor(CDbl(cnt) / m_Col)
                    sabun = cnt Mod m_Col

                    '前処理
                    If sabun <> 0 Then
                        dblValue = dblValue + 1
                    End If
                    setRow = dblValue
                End If

            End If
        End If

        '操作モード
        m_Row = setRow

    End Sub

    ''' <summary>
    ''' FORMを閉じる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainMaster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Written first, while the form still has its final size and place.
        WindowPosition.WriteWindowPosition(Me)
        oPlanDraw = Nothing
        gImageObj = Nothing
        ' Handlers are detached before each box is disposed, so no event from a disposed box
        ' reaches this form.
        If m_DynamicUC IsNot Nothing Then
            For i As Integer = 0 To m_DynamicUC.Length - 1
                If Not m_DynamicUC(i) Is Nothing Then
                    RemoveHandler m_DynamicUC(i).ControlImageBoxClickEvent, AddressOf ControlImageBoxClickEvent
                    RemoveHandler m_DynamicUC(i).ControlImageBoxDblClickEvent, AddressOf ControlImageBoxDblClickEvent
                    RemoveHandler m_DynamicUC(i).ControlImageBoxValidating, AddressOf ControlImageBoxValidating
                    RemoveHandler m_DynamicUC(i).ControlMouseDownEvent, AddressOf ControlMouseDownEvent
                    RemoveHandler m_DynamicUC(i).ControlMouseMoveEvent, AddressOf ControlMouseMoveEvent
                    RemoveHandler m_DynamicUC(i).ControlMouseUpEvent, AddressOf ControlMouseUpEvent
                    m_DynamicUC(i).Dispose()
                End If
            Next
            GC.Collect()
            ' The panel's collection is cleared only after the boxes in it are disposed.
            pnlMoveRegion.Controls.Clear()
        End If

        If m_DynamicUC IsNot Nothing Then m_UC = Nothing
        ' The shared connection is closed last and set to Nothing, so any later use finds no open
        ' connection.
        If DefineCommon._db IsNot Nothing Then
            DefineCommon._db.DBClose()
            DefineCommon._db = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 物件DBの接続から読み込み
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OpenBukkenDB() As Boolean
        ' True only when LoadBukkenDB found the property in one of its two tables.
        Dim blnResult As Boolean = False

        'DBを既に使っていた場合は閉じておく
        If DefineCommon._db IsNot Nothing Then
            ' A connection already in use is closed and disposed before it is replaced.
            DefineCommon._db.DBClose()
            DefineCommon._db.Dispose()
        End If

        '初期化
        DefineCommon._db = New DBImage(Nothing, Nothing)
        ' Errors from LoadBukkenDB are rethrown to the caller; the Finally block still assigns the
        ' result.
        Try
            blnResult = LoadBukkenDB()
        Catch ex As Exception
            Throw ex
        Finally
            OpenBukkenDB = blnResult
        End Try
    End Function

    ''' <summary>
    ''' キー押下イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainMaster_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Cleared on every key press, so it is True only when the latest press was Shift itself.
        Me.m_ShiftKeyDown = False
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID Then
            ' KeyData is compared whole, so Ctrl+A matches but Ctrl+Shift+A does not; in move mode
            ' neither key is handled.
            If e.KeyData = (Keys.Control Or Keys.A) Then
                全選択ToolStripMenuItem.PerformClick()
            ElseIf e.KeyData = Keys.ShiftKey Then
                Me.m_ShiftKeyDown = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' キー離す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainMaster_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID Then
            ' Delete removes images only when none of the four comment fields has focus, so Delete
            ' inside them still edits text. Mono's PerformClick also runs a hidden item (view-only
            ' mode hides 削除), which .NET's does not, so Available is asked here.
            If e.KeyData = (Keys.Delete) And txtKaniComment.Focused = False And txtComment.Focused = False And cmbEazyComment.Focused = False And cmbComment.Focused = False Then
                If 削除ToolStripMenuItem.Available Then 削除ToolStripMenuItem.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' FORM_LOAD
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainMaster_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Locked first so that Control_Init setting the radio buttons does not trigger a mode
        ' switch and reload; released near the end of the Try.
        m_ControlLockEvent = True

        ' Cleared at start; saves, deletes, moves and registrations set it again.
        DefineCommon._EstMastUpdate = False

        ' Immediately closed and replaced by OpenBukkenDB on the next line.
        DefineCommon._db = New DBImage(Nothing, Nothing)

        ' The property must exist in one of the two tables; otherwise the connection is dropped
        ' and the form closes.
        If Not OpenBukkenDB() Then
            MsgBox("画像マスタの起動に失敗しました。" + vbCrLf + _
                   "指定された物件が見つかりませんでした。", MsgBoxStyle.Critical, "画像マスタ起動失敗")
            DefineCommon._db.DBClose()
            DefineCommon._db = Nothing
            ' The start failed: closing the main form ends the program.
            Me.Close()
            Exit Sub
        End If

        ' Any exception in the setup below is caught and dropped with no message, so the remaining
        ' steps after it, Timer1.Start included, do not run.
        Try
            ' The config and data ini names carry DefineCommon._DreamUserNumber, while the environment ini and
            ' window-position file carry the computer name.
            DefineCommon._SystemConfigFile = m_shlw.VBAddBackslash(SystemProperty.AppPath) + "B_system\" + DefineCommon._DreamUserNumber + "B_SysCfg.ini"

            DefineCommon._SystemDataFile = m_shlw.VBAddBackslash(SystemProperty.AppPath) + "B_system\" + DefineCommon._DreamUserNumber + "B_SysDat.ini"

            DefineCommon._SystemEnvironFile = m_shlw.VBAddBackslash(SystemProperty.AppPath) + "B_system\" + SystemProperty.ComputerName + "B_SysEnv.ini"

            ' The combined path is passed through VBAddBackslash again so the temp folder ends
            ' with a backslash.
            DefineCommon._ImageTempDirectory = m_shlw.VBAddBackslash(m_shlw.VBAddBackslash(SystemProperty.AppPath) + TempFilePath)

            DefineCommon._EstUpdateFile = m_shlw.VBAddBackslash(SystemProperty.AppPath) + DefineCommon._DreamUnName + "imgupd.txt"

            SystemProperty.WinPosPath = m_shlw.VBAddBackslash(SystemProperty.AppPath) + "B_system\" + SystemProperty.ComputerName + "SystemImageWinDat.xml"

            ' Data set is prepared before ReadWindowPosition restores this form's saved size and
            ' place.
            WindowPosition.InitDataSet()
            WindowPosition.ReadWindowPosition(Me)

            ' gImageObj and oPlanDraw must exist before LoadIniFile, which sets oPlanDraw.Delay
            ' and Tag, and before Control_Init, which reads that Tag; gImageObj's path functions
            ' are used by almost every method below.
            gImageObj = New ImageObject
            With gImageObj
                .SymbolIndex = DefineCommon._DreamBukkenSyubetu
                .DRAWSourcePath = DrawFilePath
                .JPEGSourcePath = JpegFilePath
                .HTMLSourcePath = HtmlFilePath
                .ICONSourcePath = IconFilePath
                .TEMPSourcePath = TempFilePath
                .PLANSourcePath = PlanFilePath
                .MEMBERSourcePath = HtmlFilePath & PATH_MEMBERS
            End With

            ''間取セットアップ
            '器が出来ているかどうかを確認
            oPlanDraw = New PlanRoomDraw

            'iniファイルロード
            LoadIniFile()
            'コントロールの初期化
            Call Control_Init()

            ' #4392 2015/09/04 ロード時コメントセット
            ComboItemRead(cmbComment)
            ' Both comment lists are filled from the rank tables before any image is selected.
            ComboItemRead(cmbEazyComment)

            '一覧にイメージコントロール設定
            Call CreateImageControl()

            ' At this point the grid holds a single hidden box from CreateImageControl; the real
            ' images are loaded on Timer1's first tick, after the form is on screen.
            Call FileStatusBarUpdate()

            ' Each scroll click or page moves the image frame 210 pixels.
            Me.pnlFrame.VerticalScroll.LargeChange = 210
            Me.pnlFrame.VerticalScroll.SmallChange = 210

            ' Title shows the property number taken from DefineCommon._DreamBukkenNo.
            Me.Text = "画像編集マスタ [ 物件番号:" + DefineCommon._DreamBukkenNo + " ]"


            ' その他初期化
            m_ControlLockEvent = False
            ' Event lock released here, after the controls have their initial state.
            m_ShiftKeyDown = False

            ' Timer1 runs LoadImageData once and then stops itself.
            Timer1.Start()



        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Edit mode 2 is view-only: the edit panel is disabled and the registration menus and mode
    ''' group are hidden.
    ''' </summary>
    Private Sub ReadModeControl()
        'ReadOnlyの場合は、特定のコントロールを隠す


        If DefineCommon._DreamEditMode = 2 Then
            ' Hidden in view-only mode so no image can be added, drawn, deleted or group-selected.
            Panel1.Enabled = False

            登録ToolStripMenuItem.Visible = False
            RoomDrawToolStripMenuItem.Visible = False
            削除ToolStripMenuItem.Visible = False
            選択ToolStripMenuItem.Visible = False
            '操作モードのコントロール隠す
            GroupBox4.Visible = False
            ddlabel.Visible = False
        End If

        ' With nothing selected ImageSelectCount returns a single empty string, since Split of an
        ' empty string gives one empty element, and the panel is then disabled.
        Dim result As String() = ImageSelectCount()
        If result(0) = String.Empty Then
            Panel1.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' 物件マスターから、物件情報を読みだす
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadBukkenDB() As Boolean
        ' Reads classification, publish option, HP flag and kind of the property into
        ' DefineCommon.
        Dim strTableName As String = String.Empty
        Dim strFilter As String = String.Empty
        Dim intCnt As Integer = 0
        Dim dtMains As DataTable

        ' Stays False unless a table returns a row.
        LoadBukkenDB = False

        ' B_取扱物件 is tried first and B_不要物件 second; the first table with any row wins and only its
        ' first row is read.
        For intCnt = 0 To 1
            If intCnt = 0 Then
                strTableName = "B_取扱物件"
            Else
                strTableName = "B_不要物件"
            End If

            dtMains = DefineCommon._db.GetDreamMst(strTableName)
            ' An empty result moves on to the second table; an empty result from both leaves the
            ' function False.
            If dtMains.Rows.Count <> 0 Then
                Using dv As New DataView(dtMains)
                    ' Val gives 0 for empty or non-numeric text, so a blank classification, option
                    ' or kind becomes 0.
                    DefineCommon._DreamBukkenClass = CInt(Val(dv(0)("物件分類").ToString() & ""))       '2012/03/06  対応分
                    DefineCommon._DreamBukkenOption = CInt(Val(dv(0)("公開オプション").ToString() & "")) '2012/03/06  対応分
                    ' CBool accepts "True"/"False" or numeric text; any other text throws
                    ' InvalidCastException out of LoadBukkenDB.
                    DefineCommon._DreamBukkenHpOpen = CBool(dv(0)("HP公開").ToString & "")
                    DefineCommon._DreamBukkenSyubetu = CInt(Val(dv(0)("種別").ToString() & ""))
                End Using

                LoadBukkenDB = True
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' iniファイル読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadIniFile()
        ' Two ini files are read: the per-user config file and the per-user data file.
        Dim ipcls As IniProfile

        'システム共通の設定データ
        Using ipcfg As New IniProfile(DefineCommon._SystemConfigFile)
            With ipcfg
                ' ジャンルファイル表示登録モード (0:従来どおりリストボックスに登録する / 1:フォルダ一覧で選択された項目に自動で登録する)
                .ApplicationName = "Option"
                .KeyName = "FolderRegMode"
                ' A missing key gives the default passed to GetInteger, here 0.
                DefineCommon._FolderRegMode = .GetInteger(0)

                ' 画像登録メニュー表示
                .KeyName = "ImageGraphic"
                DefineCommon._ImageGraphic = .GetInteger(0)
            End With
        End Using

        'システム一般の設定データ
        ipcls = New IniProfile(DefineCommon._SystemDataFile)
        Using ipcls
            With ipcls
                '画像
                .ApplicationName = "Plan"
                .KeyName = "Delay"
                ' A missing Delay key gives 1000 milliseconds.
                DefineCommon._PlanDelay = .GetInteger(1000)     '間取図生成後、何ミリ秒待機してから画像変換を行なうかを指定

                '間取りデフォルト値セット
                oPlanDraw.Delay = DefineCommon._PlanDelay       '間取生成ディレイ時間
                ' Tag keeps the IsInstall result; Control_Init and the mode radio handler compare
                ' its text to "False" to hide the RoomDraw menu, and PlanExists converts it with
                ' CBool, so it must stay a value whose text is True or False.
                oPlanDraw.Tag = oPlanDraw.IsInstall

                ' 画像・フォルダドロップ時の許容拡張子ロード
                .ApplicationName = "ImageExtension"
                ' A missing AllFiles key gives 0.
                .KeyName = "AllFiles"
                ' DefineCommon._AllFiles is handed to the image dialog as AllowAllFiles.
                DefineCommon._AllFiles = .GetInteger(0)
            End With
        End Using
    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Control_Init()
        ' Lock held so the Checked assignments below do not run the mode handlers.
        m_ControlLockEvent = True

        ' 操作モード
        DefineCommon._ImageSelectMode = SELECT_MODE.PHOTO_ID
        ' Photo mode is set just above, so this test is always False and rdbMode2 is the button
        ' that starts checked.
        If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
            rdbMode1.Checked = True
            rdbMode1.BackColor = Color.SkyBlue
        Else
            rdbMode2.Checked = True
            rdbMode2.BackColor = Color.SkyBlue
        End If

        'マスタモード
        DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID
        ' Registration mode is set just above, so this branch always runs; with photo mode also
        ' set, the test below is False and the RoomDraw menu starts hidden.
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID Then '登録/閲覧
            rdTorokuMode1.Checked = True
            rdTorokuMode1.BackColor = Color.SkyBlue

            ' RoomDraw is offered only in registration mode, for floor plans, and when
            ' oPlanDraw.Tag is not "False".
            If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID And DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID And oPlanDraw.Tag <> "False" Then
                RoomDrawToolStripMenuItem.Visible = True
            Else
                RoomDrawToolStripMenuItem.Visible = False
            End If
        Else  '移動
            rdTorokuMode2.Checked = True
            rdTorokuMode2.BackColor = Color.SkyBlue
            RoomDrawToolStripMenuItem.Visible = False
        End If

        ' Short comment limited to 10 characters, full comment to 50.
        txtKaniComment.MaxLength = 10
        txtComment.MaxLength = 50

        m_ControlLockEvent = False
    End Sub

    ''' <summary>
    ''' コントロール内マウスクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlMouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Right clicks are ignored as in ControlMouseUpEvent, which would not stop Timer2 for them.
        If e.Button = MouseButtons.Right Then Exit Sub

        ' Grab point for MouseMove's offset arithmetic.
        m_MousePoint = e.Location
        ' Kept for Timer2_Tick, which scrolls to keep this box visible.
        m_UC = DirectCast(sender, ucImageBox)
        ' ControlMouseUpEvent works out the target itself only while this is -1.
        m_BlockNum = -1
        ' Brought to the front so the dragged box is drawn above the boxes it passes over.
        m_UC.BringToFront()
        ' Timer2 keeps scrolling while the button is held; ControlMouseUpEvent and a
        ' registration-mode change stop it.
        Me.Timer2.Start()
    End Sub

    ''' <summary>
    ''' コントロール内マウスドラッグ後の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlMouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The sender is located by comparing window handles, so it must be one of the boxes in
        ' m_DynamicUC.
        Dim index As Integer = -1
        Dim i As Integer = 0
        ' Only move-mode boxes carry this handler, and in move mode every slot holds a box, so no
        ' Nothing check is made.
        For i = 0 To m_DynamicUC.Length - 1
            If DirectCast(sender, Control).Handle = m_DynamicUC(i).Handle Then
                index = i
                Exit For
            End If
        Next



        ' Every box built by DreamImageLoad has its slot number in Tag, so the test passes for
        ' them.
        If m_DynamicUC(index).Tag.ToString <> String.Empty Then
            ' Only the left button drags.
            If ((e.Button And MouseButtons.Left) = MouseButtons.Left) Then
                Dim blMove As Boolean = False
                Dim blMove2 As Boolean = False
                Dim ctl As ucImageBox = m_DynamicUC(index)
                ' The horizontal step is applied only when the whole box stays inside
                ' pnlMoveRegion; with Left 7 and a step of -10 the new Left would be -3, so this
                ' axis stays still while the vertical step may still apply.
                If ctl.Left + (e.X - m_MousePoint.X) >= 0 AndAlso _
                   ctl.Left + (e.X - m_MousePoint.X) + ctl.Width <= pnlMoveRegion.Width Then
                    If m_AllowMove = True Then
                        ctl.Left += e.X - m_MousePoint.X
                    End If
                End If

                ' Same rule for the vertical axis, bounded by the top and the panel height.
                If ctl.Top + (e.Y - m_MousePoint.Y) >= 0 AndAlso _
                   ctl.Top + (e.Y - m_MousePoint.Y) + ctl.Height <= pnlMoveRegion.Height Then
                    If m_AllowMove = True Then
                        ctl.Top += e.Y - m_MousePoint.Y
                    End If
                End If

                ' After each step the target cell is recomputed and only that cell's box is
                ' highlighted; a result of -1 leaves every box unhighlighted.
                If m_AllowMove = True Then
                    Dim intIndex As Integer = 0
                    intIndex = MoveColumnIndex(sender, index)

                    ' Stored so ControlMouseUpEvent can use the last target without recomputing
                    ' it.
                    Me.m_BlockNum = intIndex
                    For i = 0 To m_DynamicUC.Length - 1
                        If i = m_BlockNum Then
                            m_DynamicUC(i).ImageSelect = True
                        Else
                            m_DynamicUC(i).ImageSelect = False
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty handler for drag-over on a box.
    ''' </summary>
    Private Sub ControlMouseDragOverEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

    End Sub

    ''' <summary>
    ''' Shows the ImageIndex of the box that received the drop.
    ''' </summary>
    Private Sub ControlMouseDragDropEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ''DragAndDropされた内容を取得
        Dim tempUC As ucImageBox = DirectCast(sender, ucImageBox)
        MsgBox(tempUC.ImageIndex)
    End Sub

    ''' <summary>
    ''' コントロール内マウスクリック開放後の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlMouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Performs the drop: snaps boxes back to their cells and, in move mode, moves the image in
        ' the database one position at a time.
        Dim index As Integer = -1
        Dim i As Integer = 0
        Dim blnResult As Boolean = False

        ' Right-button releases are ignored, matching ControlMouseDownEvent.
        If e.Button = MouseButtons.Right Then Exit Sub

        ' Form and panel stay disabled for the whole move; every exit path below enables both
        ' again.
        Me.Enabled = False
        Me.pnlMoveRegion.Enabled = False


        'コントロールのIndexを取得
        index = CType(DirectCast(sender, ucImageBox).Tag.ToString, Integer)

        ' Long to match the arithmetic below; both stay 0 unless a box with a Tag is released,
        ' which makes the move test below False.
        Dim MoveStartIndex As Long = 0
        Dim MoveEndIndex As Long = 0

        ' 全部の 背景を白にする（青背景のまま残る問題を解消）

        For i = 0 To m_DynamicUC.Length - 1
            ' Clears the highlight MouseMove put on the target box.
            m_DynamicUC(i).ImageSelect = False
        Next

        Dim strMoveImageset As String

        ' A release with no MouseMove target is resolved here; for a box still in its own cell
        ' this gives -1, because the 14-pixel gap keeps it from overlapping any neighbour.
        If m_BlockNum = -1 Then
            m_BlockNum = MoveColumnIndex(sender, index)
        End If

        ' Only boxes carrying a slot number are processed.
        If m_DynamicUC(index).Tag.ToString <> String.Empty Then
            ' Auto-scroll ends with the drag.
            Me.Timer2.Stop()

            Dim intRcnt As Integer = 0
            Dim intSrcIndex As Integer = index
            Dim intDistIndex As Integer = m_BlockNum

            MoveStartIndex = intSrcIndex
            MoveEndIndex = intDistIndex

            ' Dropped on its own cell: nothing moves, and the form is enabled again.
            If intSrcIndex = intDistIndex Then
                Me.pnlMoveRegion.Enabled = True
                Me.Enabled = True
                Exit Sub
            End If

            ' With a valid target every box gets its slot number back in Tag.
            If intDistIndex >= 0 Then
                For i = 0 To m_DynamicUC.Length - 1
                    If m_DynamicUC(i) IsNot Nothing Then
                        m_DynamicUC(i).Tag = i.ToString()
                    End If
                Next
            End If

            ' Every box, the dragged one included, returns to its own cell; the new order shows
            ' only after ImageSelectRefresh reloads the paths of the boxes involved.
            For i = 0 To m_DynamicUC.Length - 1
                If m_DynamicUC(i) IsNot Nothing Then
                    m_DynamicUC(i).Location = New Point(m_UcCoordinates(i).P1.X, m_UcCoordinates(i).P1.Y)
                End If
            Next
        End If

        ' Collects the folder numbers of the positions changed, for ImageSelectRefresh.
        strMoveImageset = ""
        blnResult = False
        ' The database move runs only in move mode, which is also the only mode that wires this
        ' handler.
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.MOVE_ID Then

            ' A target of -1 fails the test, so a drop outside every cell changes nothing in the
            ' database.
            If (MoveStartIndex <> MoveEndIndex) And (MoveStartIndex >= 0 And MoveEndIndex >= 0) Then
                ' Slots are 0-based and display orders 1-based: dragging slot 2 onto slot 5 moves
                ' order 3 to order 6.
                MoveStartIndex = MoveStartIndex + 1
                MoveEndIndex = MoveEndIndex + 1

                Dim IMK As New ImageMaker

                Dim InitOrder As Long = 0
                Dim ToOrder As Long = 0
                Dim NextOrder As Long = 0
                Dim intStep As Integer = 0

                Dim DstOrder As Long = 0

                ' ソートされてたらコード変換
                InitOrder = gImageObj.SrchPictureFolder(DefineCommon._ImageSelectMode, MoveEndIndex + 1)

                ' Step direction: -1 when moving toward the front, +1 toward the back.
                If MoveStartIndex > MoveEndIndex Then
                    intStep = -1
                Else
                    intStep = 1
                End If

                ' 交換位置からターゲット位置までループさせ交換位置のデータをターゲット位置に合わせて移動していく

                ToOrder = MoveStartIndex
                ' Walks one position at a time from the start order to the target: 3 to 6 makes
                ' three calls, with the folder numbers of orders (3,4), (4,5) and (5,6).
                While MoveEndIndex <> ToOrder

                    ' The next position in the walk.
                    NextOrder = ToOrder + intStep

                    InitOrder = gImageObj.SrchPictureFolder(DefineCommon._ImageSelectMode, ToOrder)
                    DstOrder = gImageObj.SrchPictureFolder(DefineCommon._ImageSelectMode, NextOrder)

                    ' A folder number of 0 from either lookup stops the walk with a message; steps
                    ' already done are not undone.
                    If InitOrder = 0 Or DstOrder = 0 Then
                        MsgBox("不正表示順0判定に付き、移動処理を終了します。")
                        Me.pnlMoveRegion.Enabled = True
                        Me.Enabled = True
                        Exit Sub
                    End If

                    ' Each step's result decides whether the walk goes on.
                    blnResult = IMK.SelectImageMove(InitOrder, DstOrder)

                    If blnResult = True Then
                        ' The first step records both folder numbers and each later step only its
                        ' destination, so three steps give four numbers.
                        If strMoveImageset = String.Empty Then
                            strMoveImageset = InitOrder.ToString + "," + DstOrder.ToString
                        Else
                            strMoveImageset = strMoveImageset + "," + DstOrder.ToString
                        End If
                        ToOrder = NextOrder
                    Else
                        '移動前に失敗する処理は無いはず
                        MsgBox("移動時にエラーが起きた為、処理を中止しました。" + vbCrLf + _
                               "画像編集マスタを終了してください。" + vbCrLf + _
                               "※エラーが発生する前までの画像は既に移動されています。", MsgBoxStyle.Critical, "画像移動失敗")
                        ' blnResult stays False, so the refresh and update flag below are skipped.
                        Exit While
                    End If
                End While

                ' Reached with True only when every step of the walk succeeded.
                If blnResult Then
                    DefineCommon._EstMastUpdate = True
                    ' At least two numbers are present after any successful step.
                    m_refIndex = Split(strMoveImageset, ",")
                    If m_refIndex.Length >= 2 Then
                        Me.SuspendLayout()
                        ImageSelectRefresh(m_refIndex)
                        Me.ResumeLayout(False)

                        '写真表示が遅いので暫くスリープさせる
                        Threading.Thread.Sleep(500)
                    End If
                End If

                IMK = Nothing

            End If
        End If

        ' Enabled again on the normal path, after the refresh.
        Me.pnlMoveRegion.Enabled = True
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' 一覧更新
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ImageClearEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' コントロール初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitStaticControl()
        ' Cell size comes from the first box, so every box is taken to have the size of
        ' m_DynamicUC(0), which must exist.
        m_Control_X = m_DynamicUC(0).Width
        m_Control_Y = m_DynamicUC(0).Height

        ' Width is m_Col cells plus a 14-pixel gap per column: 4 * 250 + 4 * 14 = 1056.
        pnlMoveRegion.Width = m_Col * m_Control_X + m_Col * m_CorrectionValue * 2
        ' Same rule vertically: 12 rows of 200 give 12 * 200 + 12 * 14 = 2568.
        pnlMoveRegion.Height = m_Row * m_Control_Y + m_Row * m_CorrectionValue * 2

        '2012/03/06
        pnlFrame.Width = pnlMoveRegion.Width + 20
        pnlFrame.Top = GroupBox1.Top + GroupBox1.Height + 2

        ' Form width follows the frame, so the window resizes with the grid.
        Me.Width = pnlFrame.Width + pnlFrame.Left * 2 + 8

        Panel1.Width = pnlFrame.Width
        '移動モードの場合
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.MOVE_ID Then
            Panel1.Visible = False
            StatusStrip1.Visible = False
            pnlFrame.Height = pnlFrame.Height + Panel1.Height + 70
        Else
            ' Registration mode fixes the frame at 410 and stacks the panel and status strip under
            ' it.
            pnlFrame.Height = 410
            Panel1.Top = pnlFrame.Top + pnlFrame.Height
            StatusStrip1.Top = Panel1.Top + Panel1.Height + 4
            Panel1.Visible = True
            StatusStrip1.Visible = True
        End If
        ' Status strip kept on top and stretched to the form width, like the menu strip.
        StatusStrip1.BringToFront()
        StatusStrip1.Width = Me.Width
        MenuStrip1.Width = Me.Width
        ' Form height stops at the frame in move mode and at the status strip otherwise.
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.MOVE_ID Then
            Me.Height = MenuStrip1.Height + pnlFrame.Top + pnlFrame.Height
        Else
            Me.Height = MenuStrip1.Height + Panel1.Top + Panel1.Height + StatusStrip1.Height + 5
        End If

        '-- １．大きなBitmapオブジェクトを作る
        Dim bm As New Bitmap(picMoveRegion.Width, picMoveRegion.Height)

        '３計算にておける一定の描画間隔の数値を入れて数だけLINEを作る

        'グラフィックオブジェクトを作る
        Dim g As Graphics = Graphics.FromImage(bm)

        'ペンを作成
        Dim p As New Pen(Color.Silver, m_CorrectionValue * 2)

        ' m_Col + 1 vertical lines, so both outer edges are drawn; each line is centred on a cell
        ' boundary, with the 14-pixel pen covering the gap: the line at 264 covers 257 to 271,
        ' between a box ending at 257 and the next starting at 271.
        For i As Integer = 1 To m_Col + 1
            ' Line i sits i - 1 cell widths plus gaps from the left: 0, 264, 528 for 250-pixel
            ' cells.
            Dim Locas_x As Integer = (m_Control_X * (i - 1)) + m_CorrectionValue * 2 * (i - 1)
            g.DrawLine(p, Locas_x, 0, Locas_x, picMoveRegion.Height)
        Next

        ' m_Row + 1 horizontal lines drawn the same way with the cell height.
        For i As Integer = 1 To m_Row + 1
            Dim Locas_y As Integer = (m_Control_Y * (i - 1)) + m_CorrectionValue * 2 * (i - 1)
            g.DrawLine(p, 0, Locas_y, picMoveRegion.Width, Locas_y)
        Next
        ' Pen and Graphics are disposed; the bitmap is kept because it becomes the picture box
        ' image.
        p.Dispose()
        g.Dispose()

        '3 PictureBoxに作成した画像を流しこんで表示

        picMoveRegion.Image = bm

    End Sub

    ''' <summary>
    ''' コントロール座標初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitContorol()
        ' One rectangle per cell, row by row as MoveCompulsion's Renban counts them. Each box sits
        ' m_CorrectionValue inside the grid lines drawn by InitStaticControl, so the first cell
        ' runs from (7,7) to (257,207) for a 250×200 box and the next starts 264 further on.
        ReDim m_UcCoordinates(m_Col * m_Row - 1)
        For i As Integer = 0 To m_UcCoordinates.Length - 1
            With m_UcCoordinates(i)
                ' Column is i Mod m_Col and row is i \ m_Col, so with 4 columns cell 5 is column
                ' 1, row 1, starting at (271, 221) for 250×200 boxes.
                .P1 = New Point((i Mod m_Col) * (m_Control_X + m_CorrectionValue * 2) + m_CorrectionValue, (i \ m_Col) * (m_Control_Y + m_CorrectionValue * 2) + m_CorrectionValue)
                .P2 = New Point(.P1.X + m_Control_X, .P1.Y + m_Control_Y)
                .Width = m_Control_X
                .Height = m_Control_Y
            End With
        Next
    End Sub

    ''' <summary>
    ''' 左のコントロールと接しているかどうかの判定
    ''' </summary>
    ''' <param name="PointX"></param>
    ''' <param name="PointY"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MoveCompulsion(ByVal PointX As Integer, ByVal PointY As Integer) As Boolean

        'テーブルに値を格納する為使用
        Dim Renban As Integer = 1

        '判定の関数に代入する値
        Dim vPointX As Integer = PointX
        ' Tests whether a box placed at (PointX, PointY) has a corner within m_CorrectionValue
        ' outside a cell's matching corner, and sets m_BlockNum to the 1-based number of the first
        ' such cell, unlike the 0-based slot that MoveColumnIndex returns.
        Dim vPointY As Integer = PointY
        'Returnする値
        MoveCompulsion = False
        ' -1 unless a cell matches.
        m_BlockNum = -1

        For iRow As Integer = 1 To m_Row
            For iCol As Integer = 1 To m_Col

                With m_UcCoordinates(Renban - 1)
                    Dim HitHantei As Boolean = False

                    ' Top-left test: the box's left edge lies 0 to 7 pixels left of the cell's
                    ' P1.X and its top 0 to 7 pixels above P1.Y; for cell (7,7), a box at (3,5)
                    ' matches and m_BlockNum becomes 1.
                    If vPointX <= .P1.X And vPointX >= .P1.X - m_CorrectionValue Then
                        If vPointY <= .P1.Y And vPointY >= .P1.Y - m_CorrectionValue Then
                            HitHantei = True
                        End If
                    End If

                    '座標の取得（Zの判定）

                    If vPointX + m_Control_X <= .P2.X + m_CorrectionValue And vPointX + m_Control_X >= .P2.X Then
                        ' Top-right test pairs the right-edge band with the same top band.
                        If vPointY <= .P1.Y And vPointY >= .P1.Y - m_CorrectionValue Then
                            HitHantei = True
                        End If
                    End If

                    '座標の取得（Sの判定）
                    If vPointX <= .P1.X And vPointX >= .P1.X - m_CorrectionValue Then
                        ' Bottom-left test: the box's bottom edge lies 0 to 7 pixels below the
                        ' cell's P2.Y.
                        If vPointY + m_Control_Y <= .P2.Y + m_CorrectionValue And vPointY + m_Control_Y >= .P2.Y Then
                            HitHantei = True
                        End If
                    End If

                    '座標の取得（Xの判定）
                    If vPointX + m_Control_X <= .P2.X + m_CorrectionValue And vPointX + m_Control_X >= .P2.X Then
                        ' Bottom-right test combines the right-edge and bottom-edge bands.
                        If vPointY + m_Control_Y <= .P2.Y + m_CorrectionValue And vPointY + m_Control_Y >= .P2.Y Then
                            HitHantei = True
                        End If
                    End If

                    'STEP7:一つでも該当座標があればTRUEを返す
                    If HitHantei = True Then
                        ' The first matching cell in row-major order wins and the loops end at
                        ' once.
                        m_BlockNum = Renban
                        MoveCompulsion = True
                        GoTo Code_ExitProc
                    End If
                End With

                ' Renban counts cells from 1 in the same row-major order as m_UcCoordinates.
                Renban += 1
            Next
        Next

        ' Reached only when no cell matched.
        m_BlockNum = -1
Code_ExitProc:

    End Function

    ''' <summary>
    ''' Returns the slot of the cell the box ctl overlaps most, skipping slot index (the box's own
    ''' cell); the result is -1 when no cell overlaps or when an overlap equals the largest one seen
    ''' before it.
    ''' </summary>
    Private Function MoveColumnIndex(ByVal ctl As ucImageBox, ByVal index As Integer) As Integer
        Dim intIndex As Integer = 0
        Dim intExIndex As Integer = 0

        '隣接しているボックスの面積
        Dim dblMenseki As Double = 0

        Dim intMeseki As Integer = 0

        ' ListX is never set True here, so candidates are kept only by positive area and the scan
        ' never stops early.
        Dim ListX As Boolean = False

        '隣接座標取得 '①線上は飲み込めず、②複数座標上にある場合は取得できない
        'STEP1:判定フラグ
        Dim PX1 As Boolean = False
        Dim PX2 As Boolean = False
        Dim PY1 As Boolean = False
        Dim PY2 As Boolean = False
        '隣接している重複領域
        Dim dblMesekiTate As Double = 0
        Dim dblMesekiYoko As Double = 0

        '隣接しているブロックの設定
        Dim intMStep As Integer = 0
        ' Starts with one placeholder of area 0 and slot -1; the first candidate overwrites
        ' element 0, since ReDim Preserve to size 0 keeps the same single element.
        Dim tstMoveArray(0) As MoveIndex
        Dim Status As Boolean = False
        tstMoveArray(0).dblMenseki = 0
        tstMoveArray(0).intIndex = -1


        ' Every cell is tested against the box's current position.
        For intMline As Integer = 0 To m_UcCoordinates.Length - 1
            Dim CoorTemp As ControlCoordinates

            'ステップ1座標取得
            If intMline <> index Then
                CoorTemp = m_UcCoordinates(intMline)
            Else
                Continue For
            End If

            'STEP2:フラグの初期化
            PX1 = False
            PX2 = False
            PY1 = False
            PY2 = False
            intMeseki = 0
            dblMenseki = 0
            dblMesekiTate = 0
            dblMesekiYoko = 0

            'STEP3:座標の取得（Zの判定）
            If CoorTemp.P1.X <= ctl.Left And CoorTemp.P2.X >= ctl.Left Then
                ' The box's left edge lies inside the cell's horizontal range, edges included.
                PX1 = True
            End If

            'STEP4:座標の取得（Sの判定）
            If CoorTemp.P2.X >= ctl.Left + m_Control_X And CoorTemp.P1.X <= ctl.Left + m_Control_X Then
                ' The box's right edge lies inside the cell's horizontal range.
                PX2 = True
            End If

            'STEP5:座標の取得（Xの判定）
            If CoorTemp.P1.Y <= ctl.Top And CoorTemp.P2.Y >= ctl.Top Then
                ' The box's top edge lies inside the cell's vertical range.
                PY1 = True
            End If

            'STEP6:座標の取得（Yの判定）
            If CoorTemp.P1.Y <= ctl.Top + m_Control_Y And CoorTemp.P2.Y >= ctl.Top + m_Control_Y Then
                ' The box's bottom edge lies inside the cell's vertical range.
                PY2 = True
            End If

            'STEP7: ~ STEP8:TRUEとなっている項目から面積を計算する
            'ROOP1:Z,S,X,Y　全てTURE
            If PX1 = True And PX2 = True And PY1 = True And PY2 = True Then

                dblMesekiTate = CoorTemp.P2.Y - CoorTemp.P1.Y
                dblMesekiYoko = CoorTemp.P2.X - CoorTemp.P1.X
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP2:Z,S,X　TRUE
            ElseIf PX1 = True And PX2 = True And PY1 = True Then

                ' Box spans the cell's width with its top inside: height runs from the box top to
                ' the cell bottom.
                dblMesekiTate = CoorTemp.P2.Y - ctl.Top
                dblMesekiYoko = CoorTemp.P2.X - CoorTemp.P1.X
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP3:Z,S,Y　TRUE
            ElseIf PX1 = True And PX2 = True And PY2 = True Then

                ' Each case multiplies a height by a width taken from the edges that fall inside
                ' the cell.
                dblMesekiTate = CoorTemp.P2.Y - CoorTemp.P1.Y - (CoorTemp.P1.Y - ctl.Top)
                dblMesekiYoko = CoorTemp.P2.X - CoorTemp.P1.X
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP4:Z,X,Y　TRUE
            ElseIf PX1 = True And PY1 = True And PY2 = True Then

                ' Left, top and bottom edges inside: the full cell height times the part of the
                ' cell width to the right of the box's left edge.
                dblMesekiTate = CoorTemp.P2.Y - CoorTemp.P1.Y
                dblMesekiYoko = CoorTemp.P2.X - CoorTemp.P1.X - (ctl.Left - CoorTemp.P1.X)
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP5:S,X,Y　TRUE()
            ElseIf PX2 = True And PY1 = True And PY2 = True Then
                ' Right, top and bottom inside: a box at Left 140 against cell (271,7)-(521,207)
                ' gives 250 - (271 - 140) = 119 wide by 200 high, area 23800, the real overlap
                ' from 271 to 390.
                dblMesekiTate = CoorTemp.P2.Y - CoorTemp.P1.Y
                dblMesekiYoko = CoorTemp.P2.X - CoorTemp.P1.X - (CoorTemp.P1.X - ctl.Left)
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP6:Z,X　TRUE
            ElseIf PX1 = True And PY1 = True Then
                ' Top-left corner of the box inside the cell: overlap runs from that corner to the
                ' cell's bottom-right.
                dblMesekiTate = CoorTemp.P2.Y - ctl.Top
                dblMesekiYoko = CoorTemp.P2.X - ctl.Left
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP7:S,X　TRUE
            ElseIf PX2 = True And PY1 = True Then
                ' Top-right corner inside the cell.
                dblMesekiTate = CoorTemp.P2.Y - CoorTemp.P1.Y - (ctl.Top - CoorTemp.P1.Y)
                dblMesekiYoko = CoorTemp.P2.X - CoorTemp.P1.X - (CoorTemp.P1.X - ctl.Left)
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP8:Z,Y　TRUE
            ElseIf PX1 = True And PY2 = True Then
                ' Bottom-left corner inside the cell; this case uses ctl.Height for the box
                ' bottom.
                dblMesekiTate = CoorTemp.P2.Y - CoorTemp.P1.Y - (CoorTemp.P2.Y - (ctl.Top + ctl.Height))
                dblMesekiYoko = CoorTemp.P2.X - ctl.Left
                dblMenseki = dblMesekiTate * dblMesekiYoko

                'ROOP9:S,Y　TRUE
            ElseIf PX2 = True And PY2 = True Then
                ' Bottom-right corner inside the cell.
                dblMesekiTate = CoorTemp.P2.Y - CoorTemp.P1.Y - (CoorTemp.P1.Y - ctl.Top)
                dblMesekiYoko = CoorTemp.P2.X - CoorTemp.P1.X - (CoorTemp.P1.X - ctl.Left)
                dblMenseki = dblMesekiTate * dblMesekiYoko

            End If

            ' Only cells with positive overlap become candidates, in slot order.
            If dblMenseki > 0 Or ListX = True Then
                ReDim Preserve tstMoveArray(intIndex)
                tstMoveArray(intIndex).dblMenseki = dblMenseki
                tstMoveArray(intIndex).intIndex = intMline
                intIndex = intIndex + 1
                Status = True
                If ListX = True Then
                    Exit For
                End If
            End If
        Next
        dblMenseki = 0
        intExIndex = -1


        ' Picks the largest area; the candidate slots are kept in slot order.
        If Status = True Then
            For iCnt As Integer = 0 To tstMoveArray.Length - 1
                If tstMoveArray(iCnt).intIndex >= 0 Then
                    ' The first candidate seeds the running maximum.
                    If iCnt = 0 Then
                        dblMenseki = tstMoveArray(iCnt).dblMenseki
                        intExIndex = tstMoveArray(iCnt).intIndex
                    Else
                        If dblMenseki < tstMoveArray(iCnt).dblMenseki Then '面積の大小を合わせる
                            dblMenseki = tstMoveArray(iCnt).dblMenseki
                            intExIndex = tstMoveArray(iCnt).intIndex
                        ElseIf dblMenseki = tstMoveArray(iCnt).dblMenseki Then
                            ' An area equal to the running maximum gives -1 at once, even if a
                            ' larger one follows: areas 10, 10, 20 give -1, while 10, 20, 10 give
                            ' the slot with 20.
                            intExIndex = -1
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        ' -1 when no candidate was found.
        MoveColumnIndex = intExIndex

    End Function


    ''' <summary>
    ''' DBからデータを読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadImageData()
        ' Tears down the grid, reopens the database and rebuilds the grid for the current mode.
        Dim blnResult As Boolean = False
        ' The Shift anchor is reset because the boxes are rebuilt.
        m_LastClickImage = -1
        If m_DynamicUC IsNot Nothing Then
            ' Same teardown as FormClosing: detach handlers, dispose each box, then clear the
            ' panel.
            For iSt As Integer = 0 To m_DynamicUC.Length - 1
                If Not m_DynamicUC(iSt) Is Nothing Then
                    RemoveHandler m_DynamicUC(iSt).ControlImageBoxClickEvent, AddressOf ControlImageBoxClickEvent
                    RemoveHandler m_DynamicUC(iSt).ControlImageBoxDblClickEvent, AddressOf ControlImageBoxDblClickEvent
                    RemoveHandler m_DynamicUC(iSt).ControlImageBoxValidating, AddressOf ControlImageBoxValidating
                    RemoveHandler m_DynamicUC(iSt).ControlMouseDownEvent, AddressOf ControlMouseDownEvent
                    RemoveHandler m_DynamicUC(iSt).ControlMouseMoveEvent, AddressOf ControlMouseMoveEvent
                    RemoveHandler m_DynamicUC(iSt).ControlMouseUpEvent, AddressOf ControlMouseUpEvent
                    m_DynamicUC(iSt).Dispose()
                End If
            Next
            GC.Collect()
            pnlMoveRegion.Controls.Clear()
        End If
        ' Drag box cleared so Timer2_Tick cannot hold a disposed box.
        If m_DynamicUC IsNot Nothing Then m_UC = Nothing

        Try
            'データベース再初期化 #3921
            If DefineCommon._db IsNot Nothing Then
                ' The connection is closed and reopened through OpenBukkenDB, which also rereads
                ' the property fields; its return value is not checked.
                DefineCommon._db.DBClose()
                DefineCommon._db = Nothing
                OpenBukkenDB()
            End If


            If m_dtImage IsNot Nothing Then
                m_dtImage = Nothing
            End If

            ' Full image list for the current mode, ordered ascending.
            m_dtImage = DefineCommon._db.GetImageMst(CType(DefineCommon._ImageSelectMode, Integer), "ASC")

            ' The progress dialog is shown only when there are rows to process.
            If m_dtImage.Rows.Count <> 0 Then
                ProgressShow(False)
                blnResult = DreamImageLoad(m_dtImage)
                ProgressClose()
            Else
                ' No rows counts as success, which leads to the placeholder grid below.
                blnResult = True
            End If

            ' DreamImageLoad returns True only when it built no boxes, so CreateImageControl then
            ' fills the grid with one hidden box; when images were shown the result is False and
            ' this is skipped.
            If blnResult = True Then
                Call CreateImageControl()
            End If
        Catch ex As Exception
            ProgressClose()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 用意されたイメージBOXコントロールを初期化する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateImageControl()

        ' Builds an empty grid holding a single hidden box, used when there are no images to show.
        Me.SuspendLayout()

        ' One slot per cell, but only slot 0 gets a box; InitStaticControl needs it for the cell
        ' size.
        ReDim m_DynamicUC(m_Col * m_Row - 1)
        m_DynamicUC(0) = New ucImageBox

        Me.pnlMoveRegion.Controls.AddRange(m_DynamicUC)

        ' InitStaticControl sets the cell size that InitContorol uses, so this order is required.
        Me.InitStaticControl()
        Me.InitContorol()

        For i As Integer = 0 To m_DynamicUC.Length - 1
            If m_DynamicUC(i) IsNot Nothing Then
                m_DynamicUC(i).Location = New Point(m_UcCoordinates(i).P1.X, m_UcCoordinates(i).P1.Y)
            End If
        Next


        For i As Integer = 0 To m_DynamicUC.Length - 1
            If m_DynamicUC(i) IsNot Nothing Then
                m_DynamicUC(i).BringToFront()
            End If
        Next

        txtComment.Text = ""
        txtKaniComment.Text = ""

        ' Nothing is selected, so ReadModeControl disables the edit panel.
        Call Me.ReadModeControl()
        ' The only box is hidden, so the grid looks empty.
        m_DynamicUC(0).Visible = False
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' DreamIMAGELoad
    ''' </summary>
    ''' <param name="dt">ImageMst</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DreamImageLoad(ByVal dt As DataTable) As Boolean
        ' Builds the boxes for the current mode from dt, placing display order i + 1 in cell i
        ' before packing or keeping cells according to the mode.
        Dim intState As Integer
        Dim strSearch As String = String.Empty
        Dim blnResult As Boolean = False
        Dim intImageOrder As Long = 0
        Dim intImageHpOpen As Long = 0
        Dim intImageMember As Long = 0

        Dim strImageFullPath As String
        Dim lngImagePath As Long

        Dim strPictureFolder As String

        Dim blnImagekind As Boolean = False

        ' Number of images, used as the progress total in registration mode.
        Dim rowCount As Integer = CInt(DefineCommon._db.GetImageCount(CType(DefineCommon._ImageSelectMode, Integer)))
        ' Highest display order, so gaps in the order still get cells when the rows are sized.
        Dim Count As Integer = CInt(DefineCommon._db.GetMaxImageOrder(CType(DefineCommon._ImageSelectMode, Integer)))
        Console.WriteLine("取得数：" & Count)
        Dim intCnt As Long = 0

        blnResult = False

        If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
            ' Floor plans always get one row, since RowColSet ignores the count for them.
            RowColSet(5)
        Else
            RowColSet(Count)
        End If

        ' From here Count is the number of cells: a highest order of 9 in registration mode gives
        ' 3 rows, so 12 cells.
        Count = m_Col * m_Row

        ' データ有り
        If Count > 0 Then
            Dim i As Integer
            Dim j As Integer
            Dim imageKind As Boolean
            Dim imageMember As Long
            Dim imageFeatured As Integer
            Dim imageOrderNumber As Long
            Dim pictureFolder As String

            ' Array再定義
            strSearch = ""
            strImageFullPath = String.Empty
            lngImagePath = 0

            ' One staging box per cell.
            ReDim m_ImageBox(1 * Count - 1)  ' 物件曜日条件数

            Me.SuspendLayout()
            ' Strage snapping
            For i = 0 To Count - 1
                ' Cell i takes the row whose display order is i + 1.
                strSearch = "表示順 =" + (i + 1).ToString()

                ' 画像情報
                Using dv As New DataView(dt)
                    dv.RowFilter = strSearch
                    m_ImageBox(i) = New ucImageBox

                    ' A row for this order exists.
                    If dv.Count <> 0 Then
                        ' 公開 of 0 means not public and any other value public; with the member
                        ' flag this selects the file path through gImageObj.ImagePath.
                        If CInt(Val(dv(0)("公開").ToString() & "")) = 0 Then
                            imageKind = False
                        Else
                            imageKind = True
                        End If

                        ' Val gives 0 for a blank 画像公開.
                        imageMember = CLng(Val(dv(0)("画像公開").ToString() & ""))

                        '新しいIMAGEパス検索
                        lngImagePath = gImageObj.SrchPictureFolder(DefineCommon._ImageSelectMode, i + 1)
                        ' The folder number for this order is found first and the file path is
                        ' built from it.
                        strImageFullPath = gImageObj.ImagePath(DefineCommon._DreamBukkenNo, lngImagePath, DefineCommon._DreamBukkenClass, imageKind, imageMember)

                        ' ImageMemo "有" marks a box whose file exists; a row whose file is missing
                        ' counts as empty and its path is cleared.
                        If File.Exists(strImageFullPath) Then
                            m_ImageBox(i).ImageMemo = "有"
                        Else
                            m_ImageBox(i).ImageMemo = ""
                            strImageFullPath = ""
                        End If
                        m_ImageBox(i).ImageIndex = lngImagePath
                        m_ImageBox(i).ImageBoxPath = strImageFullPath
                    Else
                        ' An order with no row still records its folder number.
                        lngImagePath = gImageObj.SrchPictureFolder(DefineCommon._ImageSelectMode, i + 1)
                        m_ImageBox(i).ImageIndex = lngImagePath
                    End If
                End Using

            Next

            ' Registration mode counts only boxes with files and skips the rest later; move mode
            ' keeps every cell as a drop target.
            If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID Then
                Count = 0
                blnImagekind = True
                For i = 0 To m_ImageBox.Length - 1
                    Console.WriteLine(i)
                    If m_ImageBox(i).ImageMemo = "有" Then
                        Count += 1
                    End If
                Next
            Else
                blnImagekind = False
            End If

            ' No box to show: True tells LoadImageData to build the placeholder grid.
            If Count = 0 Then
                blnResult = True
            Else

                ' The array is rebuilt; in registration mode the images are packed into slots 0,
                ' 1, 2, so orders 1 and 3 with files fill slots 0 and 1, named 写真1 and 写真3.
                ReDim m_DynamicUC(m_Col * m_Row - 1)

                Me.SuspendLayout()
                Dim iCnt As Integer = 0
                Dim iMax As Integer = 0
                Dim strOrder As Integer = 1
                ' Progress total: image count in registration mode, all cells in move mode.
                If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID Then
                    iMax = rowCount
                Else
                    iMax = m_ImageBox.Length
                End If
                For i = 0 To m_ImageBox.Length - 1
                    ' Boxes without a file are skipped only in registration mode.
                    If m_ImageBox(i).ImageMemo = "" And blnImagekind = True Then
                        Continue For
                    End If

                    ' Percent rounded down to two decimals, then converted by CInt: 1 of 3 gives
                    ' 33.33 and 33.
                    Dim Progress As Integer = CInt(ToRoundDown(CType(strOrder, Double) / CType(iMax, Double) * 100, 2))

                    '進捗処理（一覧更新）
                    ProgressConverting(Me, New EventArgs, Progress, strOrder, iMax, False)

                    m_DynamicUC(iCnt) = New ucImageBox
                    ' Slot number kept as text in Tag, read by the click and mouse-up handlers.
                    m_DynamicUC(iCnt).Tag = iCnt.ToString

                    ' The name carries the display order i + 1, not the slot.
                    If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
                        m_DynamicUC(iCnt).ImageName = "間取" + (i + 1).ToString
                    Else
                        m_DynamicUC(iCnt).ImageName = "写真" + (i + 1).ToString
                    End If

                    m_DynamicUC(iCnt).ImageMemo = m_ImageBox(i).ImageMemo
                    m_DynamicUC(iCnt).ImageBoxPath = m_ImageBox(i).ImageBoxPath
                    m_DynamicUC(iCnt).ImageIndex = m_ImageBox(i).ImageIndex
                    m_DynamicUC(iCnt).ImageSelect = False
                    ' Registration boxes get click, double-click and validating handlers; move
                    ' boxes get mouse down, move and up, so each box reacts to one set only.
                    If blnImagekind = True Then
                        AddHandler m_DynamicUC(iCnt).ControlImageBoxClickEvent, AddressOf ControlImageBoxClickEvent
                        AddHandler m_DynamicUC(iCnt).ControlImageBoxDblClickEvent, AddressOf ControlImageBoxDblClickEvent
                        AddHandler m_DynamicUC(iCnt).ControlImageBoxValidating, AddressOf ControlImageBoxValidating
                    Else
                        AddHandler m_DynamicUC(iCnt).ControlMouseDownEvent, AddressOf ControlMouseDownEvent
                        AddHandler m_DynamicUC(iCnt).ControlMouseMoveEvent, AddressOf ControlMouseMoveEvent
                        AddHandler m_DynamicUC(iCnt).ControlMouseUpEvent, AddressOf ControlMouseUpEvent
                    End If

                    iCnt = iCnt + 1
                    strOrder = strOrder + 1
                Next

                ' Staging boxes are no longer needed once copied.
                m_ImageBox = Nothing

                txtComment.Text = ""
                txtKaniComment.Text = ""

                ' Boxes are added to the panel before the layout methods run.
                Me.pnlMoveRegion.Controls.AddRange(m_DynamicUC)

                ' Same layout order as CreateImageControl: cell size first, then cell coordinates.
                Me.InitStaticControl()
                Me.InitContorol()

                For i = 0 To m_DynamicUC.Length - 1
                    If m_DynamicUC(i) IsNot Nothing Then
                        m_DynamicUC(i).Location = New Point(m_UcCoordinates(i).P1.X, m_UcCoordinates(i).P1.Y)
                    End If
                Next


                For i = 0 To m_DynamicUC.Length - 1
                    If m_DynamicUC(i) IsNot Nothing Then
                        m_DynamicUC(i).BringToFront()
                    End If
                Next

                ' Images are loaded into the boxes after they are placed.
                ReadDreamSetting()

                Call Me.ReadModeControl()

                Me.ResumeLayout(False)
            End If

        End If

        ' False whenever boxes were built.
        DreamImageLoad = blnResult
    End Function

    ''' <summary>
    ''' Dream設定を読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadDreamSetting()
        ' Copies each box's ImageBoxPath into ImagePath and OriginFilePath; boxes with an empty
        ' path are left as they are.
        Try
            For iCnt As Integer = 0 To m_DynamicUC.Length - 1
                If m_DynamicUC(iCnt) IsNot Nothing Then
                    ' Empty paths are skipped, so empty move-mode cells keep no image.
                    If Not String.IsNullOrEmpty(m_DynamicUC(iCnt).ImageBoxPath) Then
                        m_DynamicUC(iCnt).ImagePath = m_DynamicUC(iCnt).ImageBoxPath
                        m_DynamicUC(iCnt).OriginFilePath = m_DynamicUC(iCnt).ImageBoxPath
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' INI設定を読み込む（システム依存なので廃止）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadSetting()

    End Sub

    ''' <summary>
    ''' フォルダIndex➝ファイルパス取得メソッド
    ''' </summary>
    ''' <param name="nIndex">フォルダIndex</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectedImagePath(ByVal nIndex As Integer)
        ' Reads the start folder for an image's folder number from the environment ini, falling
        ' back to the temp folder under the application path.
        Dim strSrc As String   'コピー元パス
        Dim nItem As Integer
        Dim strImgDir As String

        Try
            '画像環境マスタ取得
            Using ipcls As New IniProfile(DefineCommon._SystemEnvironFile)
                With ipcls
                    ' Keys are ImgFdr followed by the folder number.
                    .ApplicationName = "ImageFolder"

                    ' 新規DBの場合は仮想洋間は除く
                    If nIndex >= 28 Then       ' 大きい時は Overになる
                        ' Numbers from 28 up all read ImgFdr28: 30 reads the same key as 28.
                        nItem = 28
                    Else
                        nItem = nIndex
                    End If

                    ' 該当IMAGEフォルダ内のパスを得る
                    .KeyName = "ImgFdr" + nItem.ToString
                    ' A missing key gives an empty string, which selects the fallback below.
                    strImgDir = .GetString("")

                End With
            End Using

            ' Empty value: the temp folder under the application path is returned instead.
            Return IIf(strImgDir <> "", strImgDir, m_shlw.VBAddBackslash(SystemProperty.AppPath) + gImageObj.TEMPSourcePath)
        Catch ex As Exception
            ' Any error, such as an unreadable ini, also gives the temp folder.
            Return m_shlw.VBAddBackslash(SystemProperty.AppPath) + gImageObj.TEMPSourcePath
        End Try
    End Function


    ''' <summary>
    ''' 画像ダブルクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlImageBoxDblClickEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim strTempFile As String = String.Empty
        Dim strResult As Boolean


        Dim index As Integer = -1
        Dim strTempPath As String = String.Empty
        Dim strImgPath As String = String.Empty
        Dim strImgTempPath As String = String.Empty
        Dim imageInfo As MstImageInfo
        Dim imageOrderNumber As Long = 0
        Dim intHpOpen As Boolean = False
        Dim intMember As Long = 0
        Dim strMemberPath As String
        Dim strMembersPath As String
        Dim strMemberFilter As String
        Dim strMadoriPath As String
        Dim strJpegPath As String
        Dim strJpegThumbnairPath As String
        Dim intSelectCount As Long = 0

        intHpOpen = False
        intMember = 0
        strMemberPath = String.Empty
        strMembersPath = String.Empty
        strMemberFilter = String.Empty
        strMadoriPath = String.Empty
        strJpegPath = String.Empty
        strJpegThumbnairPath = String.Empty

        strTempPath = String.Empty
        strResult = False
        strTempFile = ""
        intMember = 0
        strMemberPath = ""
        strMembersPath = ""
        strMemberFilter = ""
        strMadoriPath = ""
        strJpegPath = ""
        strJpegThumbnairPath = ""
        strImgTempPath = String.Empty
        intSelectCount = 0

        ' Right-button double-clicks are ignored.
        If e.Button = MouseButtons.Right Then Exit Sub

        ' With exactly one box selected, unsaved panel edits are checked first; choosing No leaves
        ' the double-click without effect.
        intSelectCount = ControlSelectCheck()
        If intSelectCount <> -1 Then
            If ControlChangeCheck(intSelectCount) = True Then Exit Sub
        End If

        ' Disabled while the dialog is open and until the lists are reread.
        Me.Enabled = False


        'コントロールのIndexを取得
        For i As Integer = 0 To m_DynamicUC.Length - 1
            If DirectCast(sender, Control).Handle = m_DynamicUC(i).Handle Then
                index = i
                Exit For
            End If
        Next

        ' Start and output folder for the dialog, from the image's folder number.
        strImgTempPath = GetSelectedImagePath(CType(m_DynamicUC(index).ImageIndex, Integer))

        ' ImageMstを再取得する
        imageInfo = New MstImageInfo
        imageOrderNumber = 0
        ' The image's row is reread from the database by its display order, derived from the
        ' folder number.
        imageOrderNumber = gImageObj.Photo_OrderNumber(m_DynamicUC(index).ImageIndex)
        m_dtImage = DefineCommon._db.GetSelectImageData(DefineCommon._ImageSelectMode, imageOrderNumber)
        InfoBoxWrite(m_dtImage, imageInfo)

        ' Flags start from the database row.
        If imageInfo.ImageMastHpOpen = 1 Then
            intHpOpen = True
        Else
            intHpOpen = False
        End If
        If imageInfo.ImageMastMember = 1 Then
            intMember = 1
        Else
            intMember = 0
        End If

        ' Property class 2 forces the member flag on; class 3 forces the image private and
        ' non-member.
        If DefineCommon._DreamBukkenClass = 2 Then  'メンバー物件の強制処理（全員閲覧可能）
            intMember = 1
        ElseIf DefineCommon._DreamBukkenClass = 3 Then  'ユーザー物件の強制処理（全員閲覧不可）
            intHpOpen = False
            intMember = 0
        End If

        ' 画像入れ替え時の確認用
        strTempFile = gImageObj.ImagePathString(DefineCommon._DreamBukkenNo, DefineCommon._DreamBukkenClass, m_DynamicUC(index).ImageIndex, imageInfo)

        ' The dialog gets the property, the flags, the current image list and the folders.
        Using fmp As New frmImageShow
            With fmp
                .ImageIndex = m_DynamicUC(index).ImageIndex
                .BukkenSymbol = DefineCommon._DreamBukkenSyubetu
                .BukkenNo = CType(DefineCommon._DreamBukkenNo, Long)
                .BukkenClass = DefineCommon._DreamBukkenClass
                .BukkenHpUp = intHpOpen
                .BukkenMember = intMember
                .dtImage = m_dtImage
                .TempDirectory = DefineCommon._ImageTempDirectory
                .InitDirectory = strImgTempPath
                .OutputDirectory = strImgTempPath

                ' A box with a file opens for viewing or editing, view-only when DefineCommon._DreamEditMode
                ' is 2. An empty box opens to add a new image, with the allowed file types taken
                ' from DefineCommon._AllFiles.
                If m_DynamicUC(index).ImageMemo <> "" Then
                    If DefineCommon._DreamEditMode = 2 Then
                        .ShowType = ImageDefine.ImageShowMode.LoadOnly
                    Else
                        .ShowType = ImageDefine.ImageShowMode.LoadEditable
                    End If
                Else
                    .ShowType = ImageDefine.ImageShowMode.NewOpen
                    .AllowAllFiles = DefineCommon._AllFiles
                End If

                ' The floor-plan loop runs once; every branch leaves it with Exit Do.
                If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
                    Dim dtTimeBefore As DateTime
                    Dim dtTimeAfter As DateTime
                    Do
                        ' Write time of the current floor-plan image before the dialog, for change
                        ' detection.
                        dtTimeBefore = System.IO.File.GetLastWriteTime(strTempFile)

                        ' The RoomDraw result means the user asked to redraw the plan.
                        If .ShowDialog = ImageDefine.ImageShowResult.RoomDraw Then
                            PlanExists(CType(DefineCommon._DreamBukkenNo, Long), m_DynamicUC(index).ImageIndex, DefineCommon._DreamBukkenClass, intHpOpen, intMember)

                            ' The form is hidden while RoomDraw runs and shown again on every
                            ' branch below.
                            Me.Hide()
                            With oPlanDraw
                                '間取図起動
                                If Not .Run Then
                                    ' A drawn plan is converted to the standard image name before
                                    ' the change check.
                                    PlanConvertPicture(.ImagePath)
                                    Me.Show()

                                    '更新
                                    dtTimeAfter = System.IO.File.GetLastWriteTime(strTempFile)
                                    ' Unchanged write time means nothing was drawn, so the list is
                                    ' not reloaded.
                                    If dtTimeBefore = dtTimeAfter Then
                                        Exit Do
                                    End If

                                    ' A changed image marks the master updated and reloads the
                                    ' grid.
                                    DefineCommon._EstMastUpdate = True
                                    LoadImageData()
                                    Exit Do
                                End If
                                ' Run could not start RoomDraw and said why: the main window comes back.
                                Me.Show()
                                Exit Do
                            End With
                        Else
                            '更新(削除OK)
                            LoadImageData()
                            Exit Do
                        End If
                    Loop
                Else
                    ' For photos the grid is reloaded only after a delete or a save.
                    Dim Status = .ShowDialog()
                    If (Status = ImageDefine.ImageShowResult.Delete) Or Status = ImageDefine.ImageShowResult.Save Then
                        DefineCommon._EstMastUpdate = True
                        LoadImageData()
                    ElseIf Status = ImageDefine.ImageShowResult.Error Then
                        MsgBox("画面表示終了時に何かしらの問題が発生しました。" + vbCrLf + _
                               "画像編集マスタを終了してください。", MsgBoxStyle.Critical, "画像表示")
                    End If
                End If

            End With
        End Using

        imageInfo = Nothing

        ' Both comment lists are rebuilt from the rank tables after the dialog closes.
        Call ComboItemRead(cmbComment)
        Call ComboItemRead(cmbEazyComment)


        ' Enabled again on the normal path.
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' コントロールバリデーション
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlImageBoxValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    ''' <summary>
    ''' 画像選択数チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ControlSelectCheck() As Integer
        ' Returns the slot of the only selected box, or -1 when none or two or more are selected.
        Dim intSelect As Integer = 0
        Dim intIndex As Integer = -1

        ' Empty slots are skipped.
        For i As Integer = 0 To m_DynamicUC.Length - 1
            If Not m_DynamicUC(i) Is Nothing Then
                If m_DynamicUC(i).ImageSelect = True Then
                    intSelect = intSelect + 1
                    intIndex = i
                    ' A second selection ends the scan at once with -1.
                    If intSelect >= 2 Then
                        intIndex = -1
                        Exit For
                    End If
                End If
            End If
        Next
        ' -1 also when nothing is selected.
        ControlSelectCheck = intIndex
    End Function

    ''' <summary>
    '''  変更チェック
    ''' </summary>
    ''' <param name="i">チェック対象のインデックス</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private Function ControlChangeCheck(ByVal i As Integer) As Boolean
        ' 7 is the value MsgBox returns for No.
        Const NOBTN = 7
        Dim imageInfo As New MstImageInfo
        Dim imageOrderNumber As Long = 0
        Dim blnChange As Boolean
        Dim intState As Integer
        Dim tempHpOpen As Integer
        Dim Ret As Integer

        blnChange = False

        ' CurrentRecordの変更ステータスを調べる
        imageOrderNumber = gImageObj.Photo_OrderNumber(m_DynamicUC(i).ImageIndex)
        ' Panel values are compared with the box's row as stored in the database.
        m_dtImage = DefineCommon._db.GetSelectImageData(DefineCommon._ImageSelectMode, imageOrderNumber)

        InfoBoxWrite(m_dtImage, imageInfo)

        ' Default状態セット
        tempHpOpen = 0

        With imageInfo
            ' The HP checkbox is compared as 1 or 0 with ImageMastHpOpen.
            If chkHpOpen.Checked = True Then
                tempHpOpen = 1
            Else
                tempHpOpen = 0
            End If

            ' Any single difference marks the panel as changed.
            If .ImageMastHpOpen <> tempHpOpen Then
                blnChange = True
            End If

            If chkOption.Checked = True Then
                tempHpOpen = 1
            Else
                tempHpOpen = 0
            End If

            ' The member checkbox is compared as 1 or 0 with ImageMastMember.
            If .ImageMastMember <> tempHpOpen Then
                blnChange = True
            End If

            ' Both comments are compared with the text boxes, not the combo boxes.
            If .ImageMastComment <> txtComment.Text Then
                blnChange = True
            End If

            If .ImageMastEasyComment <> txtKaniComment.Text Then
                blnChange = True
            End If

        End With
        imageInfo = Nothing

        ' Only a change asks the user; the second button, No, is the default.
        If blnChange = True Then
            ' 前のを登録するか確認
            Ret = MsgBox("画像情報が変更されています。" + vbCrLf + _
                 "このまま操作を続行すると変更情報が反映されませんが、" + vbCrLf + _
                 "よろしいですか？" + vbCrLf + vbCrLf + _
                 "操作を中止する場合は「いいえ」をクリックしてください。", CType(MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, MsgBoxStyle), "変更内容未登録")

            ' No returns True and the caller cancels its action; Yes returns False and the caller
            ' goes on, leaving the panel edits unsaved.
            If Ret = NOBTN Then
                ControlChangeCheck = True
                Exit Function
            Else
                '中止しない場合、次に進む
                ControlChangeCheck = False
                Exit Function
            End If
        Else
            ControlChangeCheck = False
        End If
    End Function

    ''' <summary>
    ''' 画像クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlImageBoxClickEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim index As Integer = -1, i As Integer = -1
        Dim strTempPath As String = ""
        Dim blnChange As Boolean = False
        Dim blnCtrlKey As Boolean = False
        Dim intSelectCount As Long = 0
        Dim blnShiftKey As Boolean = False
        Dim imageinfo As MstImageInfo
        Dim imageOrderNumber As Long

        intSelectCount = 0
        blnShiftKey = False
        blnCtrlKey = False
        imageOrderNumber = 0

        If e.Button = MouseButtons.Right Then Exit Sub

        ' The form stays disabled until the panel is filled; the cancel path enables it again.
        Me.Enabled = False

        ' With exactly one box selected, unsaved edits are checked first.
        intSelectCount = ControlSelectCheck()
        If intSelectCount <> -1 Then
            If ControlChangeCheck(intSelectCount) = True Then
                Me.Enabled = True
                Exit Sub
            End If
        End If

        ' キーコントロール状態
        If DefineCommon._DreamEditMode <> 2 Then
            ' View-only mode skips this, so every click there is a plain single select; when both
            ' keys are held Shift wins.
            If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                blnShiftKey = True
            ElseIf (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                blnCtrlKey = True
            End If
        End If

        ' Tag gives the clicked box's slot.
        Dim ctl As ucImageBox = DirectCast(sender, ucImageBox)
        index = CType(ctl.Tag, Integer)
        ' Clears the selection for plain and Shift clicks and keeps it for Ctrl, returning how
        ' many boxes stay selected: 0 unless Ctrl is held.
        intSelectCount = ShiftCtrl_ImageSelect(blnShiftKey, blnCtrlKey)       ' Shift,Ctrlモード

        ' A box still selected at this point can only be one kept by Ctrl, and clicking it
        ' deselects it. When one box is left selected, the panel below shows that one.
        If m_DynamicUC(index).ImageSelect = True Then
            m_DynamicUC(index).ImageSelect = False
            intSelectCount -= 1
            If intSelectCount = 1 Then index = ControlSelectCheck()
        ElseIf blnShiftKey = True And m_LastClickImage <> -1 Then
            Dim intFirst As Integer = 0
            Dim intLast As Integer = 0

            If m_LastClickImage > index Then
                intFirst = index
                intLast = m_LastClickImage
            Else
                intFirst = m_LastClickImage
                intLast = index
            End If

            ' Empty slots inside the range are skipped and not counted.
            For j As Integer = intFirst To intLast
                If Not m_DynamicUC(j) Is Nothing Then
                    m_DynamicUC(j).ImageSelect = True
                    intSelectCount += 1
                End If
            Next
        Else
            ' A plain or Ctrl click on an unselected box selects it and makes it the new anchor.
            m_DynamicUC(index).ImageSelect = True
            intSelectCount += 1
            m_LastClickImage = index
        End If

        '2012/03/06
        Me.chkHpOpen.Enabled = True
        ' All panel inputs are enabled first; the group branch below disables the comment inputs
        ' again.
        Me.chkOption.Enabled = True
        Me.txtKaniComment.Enabled = True
        Me.txtComment.Enabled = True
        Me.btnCommentRank.Enabled = True
        Me.btnCommentRank2.Enabled = True
        Me.cmbComment.Enabled = True
        Me.cmbEazyComment.Enabled = True
        Me.btnRefresh.Enabled = True
        Me.btnRefresh2.Enabled = True

        ' View-only mode never enables the panel.
        If DefineCommon._DreamEditMode = 2 Then
            Panel1.Enabled = False
        Else
            ' With nothing left selected the panel keeps its previous state.
            If intSelectCount >= 1 Then
                Panel1.Enabled = True
            End If
        End If


        ' Exactly one box selected: the panel is loaded from that image's row.
        If intSelectCount = 1 Then  ' 単一

            Dim imageinfo2 As New MstImageInfo
            Dim imageOrderNumber2 As Long

            imageOrderNumber2 = 0

            ' In the Ctrl-deselect case index already points at the one box still selected.
            imageOrderNumber2 = gImageObj.Photo_OrderNumber(m_DynamicUC(index).ImageIndex)
            m_dtImage = DefineCommon._db.GetSelectImageData(DefineCommon._ImageSelectMode, imageOrderNumber2)
            InfoBoxWrite(m_dtImage, imageinfo2)

            With imageinfo2
                ' ImageEOF is 1 only when a row was found; otherwise the panel keeps its old
                ' values.
                If .ImageEOF = 1 Then
                    ' Each checkbox is first set to the opposite value so CheckedChanged runs and
                    ' refreshes its text and colour even when the final value is unchanged.
                    If .ImageMastHpOpen = 0 Then
                        Me.chkHpOpen.Checked = True
                        Me.chkHpOpen.Checked = False
                    Else
                        Me.chkHpOpen.Checked = False
                        Me.chkHpOpen.Checked = True
                    End If
                    If .ImageMastMember = 0 Then
                        Me.chkOption.Checked = True
                        Me.chkOption.Checked = False
                    Else
                        Me.chkOption.Checked = False
                        Me.chkOption.Checked = True
                    End If
                    ' Comments go into the text boxes; the combo boxes keep their own text.
                    Me.txtKaniComment.Text = .ImageMastEasyComment
                    Me.txtComment.Text = .ImageMastComment
                    Call FileStatusBarUpdate(m_DynamicUC(index).ImageBoxPath)
                End If
            End With
            imageinfo2 = Nothing

        Else  ' 複数
            ' Several or no boxes selected: the comments are cleared and locked; pbImageSave reads
            ' this lock as a group selection.
            Me.txtKaniComment.Enabled = False
            Me.txtComment.Enabled = False
            Me.btnCommentRank.Enabled = False
            Me.btnCommentRank2.Enabled = False
            Me.txtKaniComment.Text = ""
            Me.txtComment.Text = ""

            Me.cmbComment.Enabled = False
            Me.cmbEazyComment.Enabled = False
            Me.cmbComment.Text = ""
            Me.cmbEazyComment.Text = ""
            Me.btnRefresh.Enabled = False
            Me.btnRefresh2.Enabled = False
            ' No file name or size is shown for a group.
            Call FileStatusBarUpdate()
        End If

        ' Property option 2 locks the member checkbox without changing its value.
        If DefineCommon._DreamBukkenOption = 2 Then
            Me.chkOption.Enabled = False
        End If

        ' Property option 3 locks both checkboxes.
        If DefineCommon._DreamBukkenOption = 3 Then
            Me.chkHpOpen.Enabled = False
            Me.chkOption.Enabled = False
        End If
        Me.Enabled = True
        ' The clicked box takes the focus once the form is enabled again (a disabled form cannot
        ' give it), so Ctrl+A and Delete reach the form after a click.
        m_DynamicUC(index).Focus()
    End Sub

    ''' <summary>
    ''' 選択された数をカウントする
    ''' </summary>
    ''' <param name="shiftkey"></param>
    ''' <param name="ctrlkey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ShiftCtrl_ImageSelect(ByVal shiftkey As Boolean, ByVal ctrlkey As Boolean) As Long
        ' Walks the selected boxes: for Ctrl each stays selected and is counted; for Shift and
        ' plain clicks each is deselected, so the result is 0.
        Dim intSelect As Long = 0

        For i As Integer = 0 To m_DynamicUC.Length - 1
            If Not m_DynamicUC(i) Is Nothing Then
                If m_DynamicUC(i).ImageSelect = True Then
                    ' Shift clears the old selection because the new range replaces it.
                    If shiftkey = True Then
                        m_DynamicUC(i).ImageSelect = False
                    ElseIf ctrlkey = True Then
                        intSelect = intSelect + 1
                    Else
                        m_DynamicUC(i).ImageSelect = False
                    End If
                End If
            End If
        Next

        ' Count of boxes still selected.
        ShiftCtrl_ImageSelect = intSelect
    End Function

    Private Sub FileStatusBarUpdate(Optional ByVal sPath As String = "")
        ' An empty path clears all three labels.
        If sPath = String.Empty Then
            ToolStripStatusLabel1.Text = ""
            ToolStripStatusLabel2.Text = ""
            ToolStripStatusLabel3.Text = ""
        Else
            ' A path to a missing file makes Length throw FileNotFoundException.
            Dim fi As New FileInfo(sPath)
            fi.Refresh()
            ToolStripStatusLabel1.Text = "名称:" + fi.Name
            ' Size is bytes divided by 1000 without rounding: 123456 bytes show as 123.456KB;
            ' Label3 is left as it is.
            ToolStripStatusLabel2.Text = "サイズ:" + CStr(fi.Length / 1000) + "KB"
            fi = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 公開非公開処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkHpOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHpOpen.Click
        ' Records that the user changed the checkbox.
        m_ControlChange = True
    End Sub


    Private Sub chkHpOpen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHpOpen.CheckedChanged
        ' Runs on every change of Checked, whether by the user or by code, so text and colour
        ' always follow the value.
        Dim chk As CheckBox = DirectCast(sender, CheckBox)

        ' Checked shows the public text on the On colour; unchecked shows the private text on the
        ' Off colour.
        If chk.Checked = True Then
            chk.Text = "　公　開　"
            chk.BackColor = ColorTranslator.FromWin32(Cor_PictHPButonnOn)
        Else
            chk.Text = "　非公開　"
            chk.BackColor = ColorTranslator.FromWin32(Cor_PictHPButonnOff)
        End If
    End Sub

    ''' <summary>
    ''' 会員一般処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOption.Click
        ' Records that the user changed the checkbox.
        m_ControlChange = True
    End Sub

    ''' <summary>
    ''' CheckBox用 チェック変更処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOption.CheckedChanged
        Dim chk As CheckBox = DirectCast(sender, CheckBox)

        ' Checked shows the member text on the cyan-side colour; unchecked shows the general text
        ' on the green colour.
        If chk.Checked = True Then
            chk.Text = "　会　員　"
            chk.BackColor = ColorTranslator.FromWin32(Cor_PictKaiinButonnOn)
        Else
            chk.Text = "　一　般　"
            chk.BackColor = ColorTranslator.FromWin32(Cor_PictKaiinButonnOff)
        End If
    End Sub

    ''' <summary>
    ''' モード表示区分変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdbMode1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbMode1.CheckedChanged, rdbMode2.CheckedChanged
        ' Handles both buttons; a switch raises CheckedChanged on each, and the button being
        ' unchecked leaves at the Checked test, so the work runs once.
        Dim rdo As RadioButton = DirectCast(sender, RadioButton)
        Dim strModeText As String
        Dim i As Long = 0

        ' コントロールロック中は処理しない
        If m_ControlLockEvent = True Then Exit Sub

        ' チェックを確認する
        If rdo.Checked = False Then Exit Sub

        ' Disabled until the grid is rebuilt.
        Me.Enabled = False

        Dim intSelectCount As Long = 0

        Try
            ' ロック状態は処理しない
            If m_ControlLockEvent = False Then
                ' Unsaved panel edits are checked before the switch.
                intSelectCount = ControlSelectCheck()
                If intSelectCount <> -1 Then
                    If ControlChangeCheck(intSelectCount) = True Then
                        ' On No the switch is undone with the lock held, so the reverse Checked
                        ' changes do not run this handler again.
                        m_ControlLockEvent = True
                        rdo.Checked = False
                        If Replace(rdo.Text, "　", "") = "写真" Then
                            rdbMode1.Checked = True
                        Else
                            rdbMode2.Checked = True
                        End If
                        m_ControlLockEvent = False
                        Me.Enabled = True
                        Exit Sub
                    End If
                End If
            End If

            ' 元のボタンの色を戻す
            rdbMode1.BackColor = Control.DefaultBackColor
            rdbMode2.BackColor = Control.DefaultBackColor

            ' セットされているボタンの色
            rdo.BackColor = Color.SkyBlue

            ' Radio Button Change value
            strModeText = Replace(rdo.Text, "　", "")

            '切り替え時の種別
            If strModeText = "写真" Then
                ' The text with full-width spaces removed picks the mode: 写真 gives photos and any
                ' other text floor plans.
                DefineCommon._ImageSelectMode = SELECT_MODE.PHOTO_ID
            Else
                DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID
            End If

            ' 前のを消す
            If Not m_DynamicUC Is Nothing Then
                ' Boxes are removed from the panel and the array is set to Nothing, so
                ' LoadImageData's teardown loop does not run for them.
                For i = 0 To m_DynamicUC.Length - 1
                    pnlMoveRegion.Controls.Remove(m_DynamicUC(i))
                Next
                m_DynamicUC = Nothing
            End If

            ' RoomDraw is offered only in registration mode, for floor plans, and when
            ' oPlanDraw.Tag is not "False".
            If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID _
               And DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID _
               And oPlanDraw.Tag <> "False" Then   '2014/12/22 追加：間取アプリ無いときは登録間取操作メニューも隠蔽
                RoomDrawToolStripMenuItem.Visible = True
            Else
                RoomDrawToolStripMenuItem.Visible = False
            End If

            ' 古いバージョンはここでイメージが表示された
            Call LoadImageData()

        Catch ex As Exception
            Throw ex
        End Try

        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' モード表示区分変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdTorokuMode1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdTorokuMode1.CheckedChanged, rdTorokuMode2.CheckedChanged
        ' Handles both registration/move buttons; the button being unchecked leaves at the Checked
        ' test.
        Dim rdo As RadioButton = DirectCast(sender, RadioButton)
        Dim strModeText As String

        Dim imgDB As DBImage

        Dim lngImgCnt As Long
        Dim bnoImg As Boolean

        ' コントロールロック中は処理しない
        If m_ControlLockEvent = True Then Exit Sub

        ' チェックを確認する
        If rdo.Checked = False Then Exit Sub
        ' A separate connection only for the count, closed in the Finally block.
        imgDB = New DBImage(Nothing, Nothing)
        lngImgCnt = 0

        bnoImg = False

        Me.Enabled = False

        Try
            '移動先の状態に関わらず、登録対象がなかったら処理は行わない
            lngImgCnt = imgDB.GetImageCount(DefineCommon._ImageSelectMode)
            ' No image of the current kind: the switch is refused below.
            If lngImgCnt = 0 Then
                bnoImg = True
            End If
        Catch ex As Exception
            Throw ex
        Finally
            imgDB.DBClose()

        End Try

        ' Refused switch: rdTorokuMode1 is checked again and the mode flag is not changed.
        If bnoImg = True Then
            rdTorokuMode1.Checked = True
            Me.Enabled = True
            Exit Sub
        End If

        Dim intSelectCount As Long = 0
        Try

            ' ロック状態は処理しない
            If m_ControlLockEvent = False And DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID Then
                ' Unsaved panel edits are checked only when leaving registration mode.
                intSelectCount = ControlSelectCheck()
                If intSelectCount <> -1 Then
                    If ControlChangeCheck(intSelectCount) = True Then
                        m_ControlLockEvent = True
                        rdo.Checked = False
                        If Replace(rdo.Text, "　", "") = "移動" Then
                            rdTorokuMode1.Checked = True
                        Else
                            rdTorokuMode2.Checked = True
                        End If
                        m_ControlLockEvent = False
                        Me.Enabled = True
                        Exit Sub
                    End If
                End If
            End If

            'タイマーを停止させる
            Timer2.Stop()

            ' 元のボタンの色を戻す
            rdTorokuMode1.BackColor = Control.DefaultBackColor
            ' Both buttons reset to the default colour before the checked one is highlighted.
            rdTorokuMode2.BackColor = Control.DefaultBackColor

            ' セットされているボタンの色
            rdo.BackColor = Color.SkyBlue

            ' Radio Button Change value
            strModeText = Replace(rdo.Text, "　", "")

            ' 切り替え時の種別
            If strModeText = "移動" Then
                ' Text 移動 selects move mode; any other text selects registration.
                DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.MOVE_ID
            Else
                DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.TOROKU_ID
            End If

            ' Enables or disables the registration menus for the new mode before the grid is
            ' rebuilt.
            ModeVisible()

            ' 古いバージョンはここでイメージが表示された
            Call LoadImageData()

        Catch ex As Exception
            Throw ex
        End Try

        Me.Enabled = True
    End Sub

    Private Sub ModeVisible()
        ' Move mode disables the registration menus and the drop label; registration mode enables
        ' them all, RoomDraw included, whose visibility is set elsewhere.
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.MOVE_ID Then
            登録ToolStripMenuItem.Enabled = False
            RoomDrawToolStripMenuItem.Enabled = False
            削除ToolStripMenuItem.Enabled = False
            選択ToolStripMenuItem.Enabled = False
            ddlabel.Enabled = False ' #4371 2015/08/18
        Else
            登録ToolStripMenuItem.Enabled = True
            ' Enabled here; whether RoomDraw is visible is decided by Control_Init and the
            ' photo/floor-plan handler.
            RoomDrawToolStripMenuItem.Enabled = True
            削除ToolStripMenuItem.Enabled = True
            選択ToolStripMenuItem.Enabled = True
            ddlabel.Enabled = True ' #4371 2015/08/18
        End If
    End Sub

    Private Sub btnCommentRank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommentRank.Click, btnCommentRank2.Click
        ' Serves both buttons; the button text picks which rank list the dialog edits.
        Dim b As Button = DirectCast(sender, Button)


        Using fm As New frmGroup
            ' Text 画像コメント edits the comment list; any other text edits the short-comment list.
            If b.Text = "画像コメント" Then
                fm.ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageComment
            Else
                fm.ImageMode = DGVMolding.DATAGRIDVIEW_TYPE.ImageEazyComment
            End If
            fm.ShowDialog()
            ' The matching combo is reloaded only when the dialog reports an edit.
            If fm.IsEdit = True Then
                If b.Text = "画像コメント" Then
                    ComboItemRead(cmbComment)
                Else
                    ComboItemRead(cmbEazyComment)
                End If
            End If
        End Using
    End Sub

    Private Sub 登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 登録ToolStripMenuItem.Click
        ' Registration is ignored in move mode.
        If DefineCommon._ImageMasterTrokuMode = IMAGE_TORKUMODE.MOVE_ID Then Exit Sub

        Dim srcFile As String = String.Empty
        Dim strInitDirectory As String = String.Empty
        Dim strFolderNo As Long = 0
        Dim strFolder As String = String.Empty
        Dim strMemberPath As String = String.Empty
        Dim strMembersPath As String = String.Empty
        Dim intDelay As Integer
        Dim intCnt As Integer
        Dim imgCount As Long = 0
        Dim intCurrentIndex As Long = 0
        Dim strMemberFilter As String = String.Empty
        Dim strMadoriPath As String = String.Empty
        Dim strJpegPath As String = String.Empty
        Dim strJpegThumbnairPath As String = String.Empty
        Dim strHpOpen As Boolean = False
        Dim strOption As String
        Dim lngMember As Long = 0
        Dim strTempDirectory As String = String.Empty

        Dim strResult As String = String.Empty
        Dim strResultMember As String = String.Empty
        Dim imgDB As DBImage = New DBImage(Nothing, Nothing)
        Dim intSelectCount As Long = 0

        ' Unsaved edits of a single selection are checked first.
        intSelectCount = ControlSelectCheck()
        If intSelectCount <> -1 Then
            If ControlChangeCheck(intSelectCount) = True Then Exit Sub
        End If

        '画像データの名称を取得

        Try
            ' Highest image number for the mode, read through a short-lived connection disposed in
            ' Finally.
            imgCount = imgDB.GetMaxImageNumber(CType(DefineCommon._ImageSelectMode, Integer))
        Catch ex As Exception
            Throw ex
        Finally
            ' 処理が終わったらコマンド破棄
            imgDB.DBClose()
            imgDB.Dispose()
            imgDB = Nothing

        End Try


        ' For floor plans a value of 5 stops silently; otherwise the value is used as the position
        ' as returned.
        If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
            If imgCount = 5 Then
                Exit Sub
            End If
            intCurrentIndex = imgCount
        Else
            intCurrentIndex = imgCount
        End If

        ' Folder number for the new image's position.
        strFolderNo = gImageObj.SrchPictureFolder(DefineCommon._ImageSelectMode, intCurrentIndex)

        'メンバー・HP公開デフォルト設定を行う
        'オプション読み込み
        'メンバーのデフォルト値設定を行なう

        gImageObj.ReadDefaultOpen(DefineCommon._SystemDataFile, DefineCommon._ImageSelectMode, strResult, strResultMember)

        ' The defaults from the data ini are code strings; ReturnCodeNum picks this folder's
        ' entry, and "1" means public.
        strOption = gImageObj.ReturnCodeNum(strResult, strFolderNo)
        If strOption = "1" Then
            strHpOpen = True
        Else
            strHpOpen = False
        End If

        ' Same lookup for the member default, "1" meaning member.
        strOption = gImageObj.ReturnCodeNum(strResultMember, strFolderNo)
        If strOption = "1" Then
            lngMember = 1
        Else
            lngMember = 0
        End If

        ' Property option 2 forces member; option 3 forces private and non-member.
        If DefineCommon._DreamBukkenOption = 2 Then 'メンバー物件の強制処理（全員閲覧可能）
            lngMember = 1
        ElseIf DefineCommon._DreamBukkenOption = 3 Then 'ユーザー物件の強制処理（全員閲覧不可）
            strHpOpen = False
            lngMember = 0
        End If

        ' 初期表示パス
        strFolder = GetSelectedImagePath(CType(strFolderNo, Integer))

        ' The dialog gets the current full image list.
        m_dtImage = DefineCommon._db.GetImageMst(DefineCommon._ImageSelectMode, "ASC")
        Using fmp As New frmImageShow
            With fmp
                ' The dialog opens as NewOpen for the new folder number.
                .ImageIndex = strFolderNo
                .BukkenSymbol = DefineCommon._DreamBukkenSyubetu
                .BukkenNo = CType(DefineCommon._DreamBukkenNo, Long)
                .BukkenClass = DefineCommon._DreamBukkenClass
                .BukkenHpUp = strHpOpen
                .BukkenMember = lngMember
                .dtImage = m_dtImage
                .TempDirectory = DefineCommon._ImageTempDirectory
                .InitDirectory = strFolder
                .OutputDirectory = strFolder
                .ShowType = ImageDefine.ImageShowMode.NewOpen
                .AllowAllFiles = DefineCommon._AllFiles
                Dim Status = .ShowDialog
                ' The grid is reloaded and the status labels cleared after a save or delete.
                If (Status = ImageDefine.ImageShowResult.Delete) Or Status = ImageDefine.ImageShowResult.Save Then
                    DefineCommon._EstMastUpdate = True
                    LoadImageData()
                    FileStatusBarUpdate()
                ElseIf Status = ImageDefine.ImageShowResult.Error Then
                    MsgBox("画面終了時にエラーが発生しました。画像編集マスタを一度終了させてください。", MsgBoxStyle.Critical, "画像更新")
                End If
            End With
        End Using

    End Sub

    ''' <summary>
    ''' RoomDrawでの登録
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 登録RoomDrawToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoomDrawToolStripMenuItem.Click
        ' Draws a new floor plan in RoomDraw, writes its image record and reloads the grid.
        Dim srcFile As String = String.Empty
        Dim strInitDirectory As String = String.Empty
        Dim strFolderNo As Long = 0
        Dim strFolder As String = String.Empty
        Dim strMemberPath As String = String.Empty
        Dim strMembersPath As String = String.Empty
        Dim intDelay As Integer
        Dim intCnt As Integer
        Dim imgCount As Long = 0
        Dim intCurrentIndex As Long = 0
        Dim strMemberFilter As String = String.Empty
        Dim strMadoriPath As String = String.Empty
        Dim strJpegPath As String = String.Empty
        Dim strJpegThumbnairPath As String = String.Empty
        Dim intHpOpen As Boolean = False
        Dim lngMember As Long = 0
        Dim strTempDirectory As String = String.Empty
        Dim strResult As String = String.Empty
        Dim strResultMember As String = String.Empty
        Dim imgDB As DBImage = New DBImage(Nothing, Nothing)
        Dim strOption As String
        Dim intSelectCount As Long = 0
        Dim blnExists As Boolean
        Dim strImageTemp As String

        ' Set from PlanExists below.
        blnExists = False

        intSelectCount = ControlSelectCheck()
        If intSelectCount <> -1 Then
            If ControlChangeCheck(intSelectCount) = True Then Exit Sub
        End If

        Try
            imgCount = imgDB.GetMaxImageNumber(CType(DefineCommon._ImageSelectMode, Integer))
        Catch ex As Exception
            Throw ex
        Finally
            ' 処理が終わったらコマンド破棄
            imgDB.DBClose()
            imgDB.Dispose()
            imgDB = Nothing

        End Try

        ' Five or more floor plans refuse with a message; photos have no such limit here.
        If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
            If imgCount >= 5 Then
                MsgBox("間取4が登録されている場合、これ以上登録する事はできません。" + vbCrLf + _
                       "歯抜け部分に登録する場合は間取を移動するか、物件マスタで登録してください。", MsgBoxStyle.Critical, "間取登録")
                Exit Sub
            End If
            intCurrentIndex = imgCount
        Else
            intCurrentIndex = imgCount
        End If

        ' Folder number for the new floor plan's position.
        strFolderNo = gImageObj.SrchPictureFolder(DefineCommon._ImageSelectMode, intCurrentIndex)

        'メンバー・HP公開デフォルト設定を行う
        'オプション読み込み
        'メンバーのデフォルト値設定を行なう

        gImageObj.ReadDefaultOpen(DefineCommon._SystemDataFile, DefineCommon._ImageSelectMode, strResult, strResultMember)

        strOption = gImageObj.ReturnCodeNum(strResult, strFolderNo)
        If strOption = "1" Then
            intHpOpen = True
        Else
            intHpOpen = False
        End If

        strOption = gImageObj.ReturnCodeNum(strResultMember, strFolderNo)
        If strOption = "1" Then
            lngMember = 1
        Else
            lngMember = 0
        End If

        If DefineCommon._DreamBukkenOption = 2 Then 'メンバー物件の強制処理（全員閲覧可能）
            lngMember = 1
        ElseIf DefineCommon._DreamBukkenOption = 3 Then 'ユーザー物件の強制処理（全員閲覧不可）
            intHpOpen = False
            lngMember = 0
        End If

        ' 初期表示パス
        strFolder = GetSelectedImagePath(CType(strFolderNo, Integer))

        blnExists = False

        ' PlanExists also sets oPlanDraw's plan and image paths, which Run uses.
        blnExists = PlanExists(CType(DefineCommon._DreamBukkenNo, Long), strFolderNo, DefineCommon._DreamBukkenClass, intHpOpen, lngMember)

        With oPlanDraw
            '間取図起動
            If Not .Run Then
                ' Reached when Run returns False; the double-click handler treats True as RoomDraw
                ' not having started.
                Dim ipma As New ImageMaker

                ' 登録には新規IDにするImageMaker存在しない場合に新規生成(ImageIDを指定)し書き込む
                With ipma
                    ' New record with the default flags and empty comments.
                    .ImageIndex = strFolderNo '間取図インデックス
                    .ImageHpOpen = intHpOpen 'HP公開
                    .ImageMember = lngMember 'メンバー公開
                    .Comment = "" 'コメント
                    .EasyComment = ""  'Easyコメント
                End With

                ' Writes the record before the image is converted.
                ipma.ImageRecordWrite(True)

                ' Same image path that PlanExists gave oPlanDraw.
                strImageTemp = gImageObj.ImagePath(CType(DefineCommon._DreamBukkenNo, Long), strFolderNo, DefineCommon._DreamBukkenClass, intHpOpen, lngMember)

                ' Jpeg変換（あれば）
                PlanConvertPicture(strImageTemp)

                ' Marks the master updated and rebuilds the grid.
                DefineCommon._EstMastUpdate = True
                LoadImageData()

            End If

        End With


    End Sub

    ''' <summary>
    ''' コメントデータを取得する
    ''' </summary>
    ''' <param name="index">写真インデックス</param>
    ''' <param name="par">コントロール内部パラメータ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCommentData(ByVal index As Long, ByVal par As CommentParam) As String
        ' Maps a folder number to its comment field.
        Select Case index
            ' Folder numbers 1, 2, 11 and 12 are floor plans 1 to 4.
            Case 1
                Return par.Madori1Comment
            Case 2
                Return par.Madori2Comment
            Case 11
                Return par.Madori3Comment
            Case 12
                Return par.Madori4Comment
            ' Folder numbers 4 to 8 are photos 1 to 5.
            Case 4
                Return par.Photo1Comment
            Case 5
                Return par.Photo2Comment
            Case 6
                Return par.Photo3Comment
            Case 7
                Return par.Photo4Comment
            Case 8
                Return par.Photo5Comment
            ' Folder numbers 13 to 27 are photos 6 to 20: 13 gives Photo6Comment.
            Case 13
                Return par.Photo6Comment
            Case 14
                Return par.Photo7Comment
            Case 15
                Return par.Photo8Comment
            Case 16
                Return par.Photo9Comment
            Case 17
                Return par.Photo10Comment
            Case 18
                Return par.Photo11Comment
            Case 19
                Return par.Photo12Comment
            Case 20
                Return par.Photo13Comment
            Case 21
                Return par.Photo14Comment
            Case 22
                Return par.Photo15Comment
            Case 23
                Return par.Photo16Comment
            Case 24
                Return par.Photo17Comment
            Case 25
                Return par.Photo18Comment
            Case 26
                Return par.Photo19Comment
            Case 27
                Return par.Photo20Comment
        End Select

        ' Any other number, 3, 9, 10 or above 27 included, gives Photo21Comment.
        Return par.Photo21Comment
    End Function

    ''' <summary>
    ''' 「元となる間取図が存在するか」を問い合わせる
    ''' </summary>
    ''' <param name="nNumber">物件番号</param>
    ''' <param name="nIndex">写真インデックス</param>
    ''' <param name="nClass">物件区分</param>
    ''' <param name="bUpload">HP公開</param>
    ''' <param name="nMember">会員公開</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PlanExists(ByVal nNumber As Long, ByVal nIndex As Long, _
                               ByVal nClass As Long, ByVal bUpload As Boolean, _
                               ByVal nMember As Long) As Boolean

        ' Sets oPlanDraw's plan path and image path for the image, then returns True only when Tag
        ' converts to True and IsUsing is True.
        With oPlanDraw
            ' 間取図のパス取得
            .PlanPath = gImageObj.PlanPath(nNumber, nIndex)

            ' #5510 2015/01/15 間取図連動追加
            ' 画像パス設定
            .ImagePath = gImageObj.ImagePath(nNumber, nIndex, nClass, bUpload, nMember)

            ' オブジェクトのTagプロパティ設定
            PlanExists = CBool(.Tag) And .IsUsing

        End With
    End Function

    ''' <summary>
    ''' 間取図→標準画像
    ''' </summary>
    ''' <param name="srcfname">間取図</param>
    ''' <remarks></remarks>
    Private Sub PlanConvertPicture(ByVal srcfname As String)
        ' Turns a drawn floor plan into the standard image file: folds in a BMP beside it, then
        ' renames the image to a lowercase .jpg.
        Dim strTemp = ""
        Dim CnvFromPath As String = ""
        Dim cnvjpg As String = ""
        Dim ipcnv As New ImageJpegConv

        Try

            ' The BMP beside the image, same name with a BMP extension.
            strTemp = m_shlw.VBRenameExtension(srcfname, "BMP")
            ' When that BMP exists it is passed to ImageJpegConv with the image path and then
            ' deleted.
            If File.Exists(strTemp) Then
                '2014/06/09
                '簡易ビットマップに変換
                ipcnv.ConvertFromFile(srcfname, strTemp, False)
                File.Delete(strTemp)
            End If

            If File.Exists(srcfname) Then
                'jpgの後ろ２文字が何パターンも存在するため、一度TMPに変換する
                CnvFromPath = m_shlw.VBFindPathName(srcfname, True)
                ' Only the file name is renamed; the folder from VBFindPathName stays the same.
                strTemp = m_shlw.VBRenameExtension(m_shlw.VBStripPath(srcfname), "TMP")
                ' First rename, to the TMP name.
                File.Move(srcfname, CnvFromPath + strTemp)
                ' The whole file name is lowercased, so Img03.JPG becomes Img03.TMP and then
                ' img03.jpg.
                cnvjpg = StrConv(m_shlw.VBRenameExtension(strTemp, "JPG"), VbStrConv.Lowercase)
                File.Move(CnvFromPath + strTemp, CnvFromPath + cnvjpg)
            End If

        Catch ex As Exception
            ' The message is shown and the exception is still rethrown.
            MsgBox("PlanConvertPicture:" & ex.Message)
            Throw ex
        Finally
            If Not ipcnv Is Nothing Then
                ipcnv = Nothing
            End If
        End Try


    End Sub

    ''' <summary>
    ''' コントロール全選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 全選択ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全選択ToolStripMenuItem.Click
        ' Ctrl+A reaches this handler too, through PerformClick.
        Dim intSlctCont As Long = 0

        ' コントロールロック中は処理しない
        If m_ControlLockEvent = False Then
            intSlctCont = ControlSelectCheck()
            If intSlctCont <> -1 Then
                If ControlChangeCheck(intSlctCont) = True Then Exit Sub
            End If
        End If
        ' Selects every box and locks the comment inputs.
        ImageSelect(IMAGESELECT_GROUP.All)
    End Sub

    ''' <summary>
    ''' コントロール選択解除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 解除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 解除ToolStripMenuItem.Click
        Dim intSlctCont As Long = 0

        ' コントロールロック中は処理しない
        If m_ControlLockEvent = False Then
            intSlctCont = ControlSelectCheck()
            If intSlctCont <> -1 Then
                If ControlChangeCheck(intSlctCont) = True Then Exit Sub
            End If
        End If
        ImageSelect(IMAGESELECT_GROUP.NoSelect)
    End Sub

    ''' <summary>
    ''' 反転
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 反転ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 反転ToolStripMenuItem.Click
        Dim intSlctCont As Long = 0

        ' コントロールロック中は処理しない
        If m_ControlLockEvent = False Then
            intSlctCont = ControlSelectCheck()
            If intSlctCont <> -1 Then
                If ControlChangeCheck(intSlctCont) = True Then Exit Sub
            End If
        End If
        ImageSelect(IMAGESELECT_GROUP.Reverse)
    End Sub

    ''' <summary>
    ''' 選択状態を判定し設定
    ''' </summary>
    ''' <param name="intMode">選択モード</param>
    ''' <remarks></remarks>
    Private Sub ImageSelect(ByVal intMode As DefineCommon.IMAGESELECT_GROUP)
        ' Applies the selection mode to every box, then sets the panel for a group or a cleared
        ' selection.
        Dim i As Integer = 0

        ' 状態のチェック及び選択
        For i = 0 To m_DynamicUC.Length - 1
            If Not m_DynamicUC(i) Is Nothing Then

                ' 選択モード
                If intMode = IMAGESELECT_GROUP.NoSelect Then            ' 全てをパス
                    ' Clears every box.
                    m_DynamicUC(i).ImageSelect = False

                ElseIf intMode = IMAGESELECT_GROUP.All Then             ' 全てを選択
                    ' Selects every box.
                    m_DynamicUC(i).ImageSelect = True

                Else                                                    ' 反転
                    ' Flips each box.
                    If m_DynamicUC(i).ImageSelect = True Then
                        ' 選択中ならば外す
                        m_DynamicUC(i).ImageSelect = False
                    Else
                        ' 未選択ならば選択
                        m_DynamicUC(i).ImageSelect = True
                    End If
                End If
            End If
        Next

        '2012/03/06
        'コントロール解放
        If intMode = IMAGESELECT_GROUP.All Or intMode = IMAGESELECT_GROUP.Reverse Then
            ' All and Reverse count as a group even when one image ends selected: the comments are
            ' cleared and locked, which pbImageSave reads as a group save.
            If DefineCommon._DreamEditMode <> 2 Then
                Panel1.Enabled = True
            End If
            Me.txtKaniComment.Enabled = False
            Me.txtComment.Enabled = False
            Me.btnCommentRank.Enabled = False
            Me.btnCommentRank2.Enabled = False
            Me.txtKaniComment.Text = ""
            Me.txtComment.Text = ""
            Me.cmbComment.Text = ""
            Me.cmbEazyComment.Text = ""
            Me.cmbComment.Enabled = False
            Me.cmbEazyComment.Enabled = False
            Me.btnRefresh.Enabled = False
            Me.btnRefresh2.Enabled = False
        Else
            ' Clearing the selection enables the comment inputs again.
            Me.txtKaniComment.Enabled = True
            Me.txtComment.Enabled = True
            Me.btnCommentRank.Enabled = True
            Me.btnCommentRank2.Enabled = True
            Me.cmbComment.Enabled = True
            Me.cmbEazyComment.Enabled = True
            Me.btnRefresh.Enabled = True
            Me.btnRefresh2.Enabled = True
        End If

        ' Checkbox reset: HP ends checked and the member checkbox is set True then False so its
        ' CheckedChanged runs, ending unchecked.
        Me.chkHpOpen.Checked = True
        Me.chkOption.Checked = True

        ' Member default is general.
        Me.chkOption.Checked = False

        ' Property option 2 forces the member checkbox on and locks it.
        If DefineCommon._DreamBukkenOption = 2 Then
            Me.chkOption.Checked = True
            Me.chkOption.Enabled = False
        End If
        ' Property option 3 forces both checkboxes off and locks them.
        If DefineCommon._DreamBukkenOption = 3 Then
            Me.chkHpOpen.Checked = False
            Me.chkOption.Checked = False
            Me.chkHpOpen.Enabled = False
            Me.chkOption.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' 変更保存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pbImageSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbImageSave.Click
        Dim imk As ImageMaker
        Dim imgCtl() As String
        ' A group selection (several images, 全選択, 反転) clears and locks the comment boxes; read
        ' before the form is disabled, which disables them all.
        Dim blnGroupSelect As Boolean = Not txtComment.Enabled

        ' The group flag above is read first, because disabling the form disables the comment box.
        Me.Enabled = False
        imk = New ImageMaker

        ' Disabled until the boxes are refreshed.
        Me.Enabled = False
        Try
            ' チェックした画像を取得する
            imgCtl = ImageSelectCount()

            ' Nothing selected: nothing is saved.
            If imgCtl(0) <> "" Then
                With imk
                    .ChangeNumber = imgCtl
                    ' 複数選択時の処理, also for a group selection that left one image
                    If imgCtl.Length > 1 Or blnGroupSelect Then
                        ' A group save sends empty comments with AllSelect set; only a single,
                        ' non-group selection sends the text boxes.
                        .AllSelect = True
                        .Comment = String.Empty
                        .EasyComment = String.Empty
                    Else
                        .AllSelect = False
                        .Comment = txtComment.Text
                        .EasyComment = txtKaniComment.Text
                    End If

                    ' Both checkbox values apply to every selected image.
                    .ImageHpOpen = chkHpOpen.Checked  'HP公開
                    If chkOption.Checked = True Then
                        .ImageMember = 1
                    Else
                        .ImageMember = 0
                    End If

                    ' 更新する
                    If .ChangeImageDatas() = True Then
                        ' Marked updated only when ChangeImageDatas reports success.
                        DefineCommon._EstMastUpdate = True
                        '更新完了
                        Me.ToolStripStatusLabel3.Text = "変更が完了しました。再表示を行います。"
                    End If

                    ' The selected boxes are refreshed from the database whether or not the save
                    ' succeeded.
                    ImageSelectRefresh(imgCtl)
                    Me.ToolStripStatusLabel3.Text = ""
                End With
            End If
        Catch ex As Exception
            ' ｴﾗｰ
            Throw ex
        Finally
            imk = Nothing
        End Try
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' チェックされた物の数を数える
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ImageSelectCount() As String()

        ' Returns the folder numbers of the selected boxes as strings in slot order, or a single
        ' empty string when none is selected.
        Dim intCnt As Integer
        Dim ImgCtl As String = String.Empty
        Dim imgBoxctl(0) As String

        ' 選択されている物の画像パスを集める
        For intCnt = 0 To m_DynamicUC.Length - 1
            If Not m_DynamicUC(intCnt) Is Nothing Then
                If m_DynamicUC(intCnt).ImageSelect = True Then
                    ' The first number starts the list, later ones follow after commas.
                    If ImgCtl = String.Empty Then
                        ImgCtl = m_DynamicUC(intCnt).ImageIndex
                    Else
                        ImgCtl = ImgCtl & "," & m_DynamicUC(intCnt).ImageIndex
                    End If
                End If
            End If
        Next
        ' Split of an empty list gives one empty element, which callers test with imgCtl(0).
        imgBoxctl = Split(ImgCtl, ",")
        ImageSelectCount = imgBoxctl
    End Function

    Private Function ImageSelectRefresh(ByVal imgCnt() As String) As Boolean
        ' Reloads the path of each box whose folder number is in imgCnt from a fresh image list;
        ' returns False on any error.
        Dim dt As DataTable
        Dim imageFilter As String
        Dim imageMember As Long
        Dim intImageOrderNumber As Long
        Dim intImageHpOpen As Long
        Dim imageHpOpen As Boolean
        Dim imageKind As Boolean

        Dim strImagePath As String
        Dim strImageFilter As String

        Dim i As Integer
        Dim j As Integer

        Try
            '写ったデータベースの更新対象だけ変更する
            OpenBukkenDB()
            ' The connection is reopened through OpenBukkenDB before the list is read.
            dt = DefineCommon._db.GetImageMst(CType(DefineCommon._ImageSelectMode, Integer), "ASC")

            If dt.Rows.Count <> 0 Then
                strImageFilter = String.Empty
                strImagePath = String.Empty
                intImageOrderNumber = 0
                imageMember = 0
                imageHpOpen = False
                imageKind = False

                strImageFilter = String.Empty

                ' Each number is matched to the first box with the same ImageIndex; a number with
                ' no box is skipped.
                For i = 0 To imgCnt.Length - 1

                    For j = 0 To m_DynamicUC.Length - 1

                        ' ImageIndex is compared with the string from the list.
                        If m_DynamicUC(j).ImageIndex = imgCnt(i) Then
                            ' DBから改めてイメージパスを取得し差し替える
                            strImagePath = ""
                            ' 一覧を差し替える
                            Using dv As New DataView(dt)

                                ' The filter selects this property, the kind for the mode (1 floor
                                ' plans, 2 photos) and the display order.
                                strImageFilter = "物件番号=" + DefineCommon._DreamBukkenNo

                                If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then
                                    strImageFilter += " AND 種類=1"
                                Else
                                    strImageFilter += " AND 種類=2"
                                End If
                                ' Display order derived from the folder number.
                                intImageOrderNumber = gImageObj.Photo_OrderNumber(CType(imgCnt(i), Long))
                                strImageFilter += " AND 表示順=" & intImageOrderNumber
                                dv.RowFilter = strImageFilter

                                ' With a row, the path is rebuilt from its public and member
                                ' flags, as in DreamImageLoad.
                                If dv.Count <> 0 Then
                                    If CInt(Val(dv(0)("公開").ToString() & "")) = 0 Then
                                        imageKind = False
                                    Else
                                        imageKind = True
                                    End If
                                    ' Val gives 0 for a blank 画像公開.
                                    imageMember = CLng(Val(dv(0)("画像公開").ToString() & ""))
                                    strImagePath = gImageObj.ImagePath(CType(DefineCommon._DreamBukkenNo, Long), m_DynamicUC(j).ImageIndex, DefineCommon._DreamBukkenClass, imageKind, imageMember)
                                    If Not File.Exists(strImagePath) Then
                                        strImagePath = ""
                                    End If
                                Else
                                    strImagePath = ""
                                End If
                            End Using
                            ' No row or a missing file sets all three paths to an empty string,
                            ' clearing the box's image.
                            With m_DynamicUC(j)
                                .ImageBoxPath = strImagePath
                                .ImagePath = strImagePath
                                .OriginFilePath = strImagePath
                            End With
                            ' Only the first matching box is updated.
                            Exit For

                        End If
                    Next

                Next

            End If
            dt = Nothing
            ImageSelectRefresh = True
        Catch ex As Exception
            ' Any exception turns into False.
            ImageSelectRefresh = False
        End Try
    End Function

    ''' <summary>
    ''' 該当写真削除メニュー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 削除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 削除ToolStripMenuItem.Click
        Dim imk As ImageMaker
        Dim imgCtl() As String
        Dim intRtn As MsgBoxResult

        ' Disabled until the grid is reloaded.
        Me.Enabled = False
        imk = New ImageMaker

        Try
            ' チェックした画像を取得する
            imgCtl = ImageSelectCount()

            ' Nothing selected: nothing is deleted.
            If imgCtl(0) <> "" Then

                '画像削除
                intRtn = MsgBox("画像ファイルを削除します。よろしいですか？", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "ファイル削除")

                ' Cancel enables the form and leaves; the Finally block still runs.
                If intRtn = MsgBoxResult.Cancel Then
                    Me.Enabled = True
                    Exit Sub
                End If

                With imk
                    '削除対象画像を指定
                    .ChangeNumber = imgCtl
                    '削除処理
                    If .SelectImageDelete Then
                        ' Marked updated only when SelectImageDelete reports success.
                        DefineCommon._EstMastUpdate = True
                        Me.ToolStripStatusLabel3.Text = "削除が完了しました。再表示を行います。"
                    End If
                    '再表示
                    Call LoadImageData()
                    ' The grid is reloaded and the file labels cleared whatever the delete result
                    ' was.
                    Call FileStatusBarUpdate()
                End With
            End If
        Catch ex As Exception
            ' ｴﾗｰ
            Throw ex
        Finally
            imk = Nothing
        End Try
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' インフォボックス情報にデータをセットする
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="info"></param>
    ''' <remarks></remarks>
    Private Sub InfoBoxWrite(ByVal dt As DataTable, ByVal info As MstImageInfo)
        ' No table: ID -1 and ImageEOF 0 tell callers no row was found.
        If dt Is Nothing Then
            With info
                .ImageMastID = -1
                .ImageMastBukkenNo = CType(DefineCommon._DreamBukkenNo, Long)
                .ImageEOF = 0
            End With
            Exit Sub
        End If
        With info
            '該当行が一行の場合設定を行なう
            If dt.Rows.Count <> 0 Then
                ' Every row is written in turn, so with several rows the last one wins; an empty
                ' table leaves info unchanged.
                For Each dr As DataRow In dt.Rows
                    .ImageMastID = CType(dr("ID").ToString, Long)
                    .ImageMastBukkenNo = CType(DefineCommon._DreamBukkenNo, Long)
                    .ImageMastSyurui = CType(dr("種類").ToString, Long)
                    .ImageMastOrder = CType(dr("表示順").ToString, Long)
                    ' 公開 is stored as 0 or 1, any nonzero value becoming 1.
                    If CType(dr("公開").ToString, Long) = 0 Then
                        .ImageMastHpOpen = 0
                    Else
                        .ImageMastHpOpen = 1
                    End If
                    .ImageMastMember = CLng(dr("画像公開").ToString)
                    .ImageMastComment = CStr(dr("コメント").ToString)
                    .ImageMastEasyComment = CStr(dr("簡易コメント").ToString)
                    ' ImageEOF 1 marks that a row was found.
                    .ImageEOF = 1
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' ComboBoxにコメントやランク一覧をセットする
    ''' </summary>
    ''' <param name="cmb"></param>
    ''' <remarks></remarks>
    Private Sub ComboItemRead(ByVal cmb As ComboBox)
        ' Fills a combo with rank names from the database; any error is swallowed, leaving the
        ' list cleared.
        Dim dt As DataTable
        Dim strJyoken As String = ""
        Dim i As Integer
        Dim db As DBRank = New DBRank(Nothing, Nothing)

        ' Cleared first, so an empty result or an error leaves the list empty.
        cmb.Items.Clear()

        Try
            '検索
            If cmb.Name = "cmbComment" Then
                ' cmbComment reads rank kind 1; any other combo reads kind 2.
                dt = db.GetRankSrch(1, strJyoken)
            Else
                dt = db.GetRankSrch(2, strJyoken)
            End If


            '該当データが一行以上の場合は一覧をセットする
            If dt.Rows.Count <> 0 Then
                ' A blank first entry lets the user pick no comment.
                cmb.Items.Add("")
                Using dv As New DataView(dt)
                    With cmb
                        For i = 0 To dv.Count - 1
                            .Items.Add(dv(i)("ランク名称").ToString)
                        Next
                    End With
                End Using
            End If
        Catch ex As Exception
        Finally
            dt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' 横スクロールタイマー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Scrolls pnlFrame so the dragged box m_UC stays visible; m_UC must have been set by a
        ' mouse down before Timer2 starts.
        m_AllowMove = False
        Dim i As Integer = 0


        Dim UcTop As Integer = 0
        Dim UcBottom As Integer = 0

        Dim ScrollStopTop As Integer = 0
        Dim ScrollStopBottom As Integer = 0

        Dim ImageHeight As Integer = 0
        Dim PaneHeight As Integer = 0

        Dim ScrollStartLav As Integer = 0
        Dim ScrollEndLav As Integer = 0
        Dim DefScrollValue As Integer = 0
        Dim LoofValue As Integer = 0


        ' AutoScrollPosition.Y is negative when scrolled, so its negation is the offset: scrolled
        ' 300 in a 410-high frame shows 300 to 710.
        ScrollStopTop = 0 - Me.pnlFrame.AutoScrollPosition.Y
        ScrollStopBottom = Me.pnlFrame.Height - Me.pnlFrame.AutoScrollPosition.Y
        UcTop = m_UC.Top
        UcBottom = m_UC.Top + m_UC.Height

        ImageHeight = 0
        PaneHeight = Me.pnlMoveRegion.Height

        ScrollStartLav = -1
        ScrollEndLav = -1

        ' A box fully inside the visible band needs no scroll.
        If UcTop >= ScrollStopTop And UcBottom <= ScrollStopBottom Then

        ElseIf UcTop < ScrollStopTop Then
            ' Box above the band: the position steps down one pixel at a time from the current
            ' offset to the box top, 300 to 250 for a box at 250.
            ScrollStartLav = ScrollStopTop
            ScrollEndLav = UcTop


            ' Each assignment takes a positive offset; the last one puts the box top at the frame
            ' top.
            For LoofValue = ScrollStartLav To ScrollEndLav Step -1
                Me.pnlFrame.AutoScrollPosition = New Point(0, LoofValue)
            Next

        ElseIf UcBottom > ScrollStopBottom Then
            ' Box below the band: from the current offset to the box bottom minus the frame
            ' height, 300 to 350 for a box bottom at 760.
            ScrollStartLav = ScrollStopBottom - Me.pnlFrame.Height
            ScrollEndLav = UcBottom - Me.pnlFrame.Height

            ' The last step puts the box bottom at the frame bottom.
            For LoofValue = ScrollStartLav To ScrollEndLav Step +1
                Me.pnlFrame.AutoScrollPosition = New Point(0, LoofValue)
            Next

        End If

        ' Dragging resumes after the scroll.
        m_AllowMove = True

    End Sub


#Region "プログレスバー"
    ''' <summary>
    ''' プログレスバー表示
    ''' </summary>
    ''' <param name="cancel">キャンセル許可</param>
    ''' <remarks></remarks>
    Private Sub ProgressShow(Optional ByVal cancel As Boolean = False)
        ' Shows the progress dialog over this form; errors are swallowed.
        Try
            ' An existing dialog is reused.
            If _progressDialog Is Nothing Then
                _progressDialog = New ProgressDialogEx
            End If

            ' ダイアログ表示
            _progressDialog.TopMost = True
            ' Cancel is allowed only when the caller asks for it.
            _progressDialog.AllowCancel = cancel

            ' Shown modeless with this form as owner.
            _progressDialog.Show(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' プログレスバー終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProgressClose()
        ' Closes the dialog; errors are swallowed.
        Try
            If _progressDialog IsNot Nothing Then
                _progressDialog.Close()
                ' Set to Nothing so the next ProgressShow creates a new one.
                _progressDialog = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 一括更新イベント進捗処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <param name="Percentage">パーセンテージ</param>
    ''' <remarks></remarks>
    Private Sub ProgressConverting(ByVal sender As Object, ByVal e As System.EventArgs, ByVal percentage As Integer, ByVal totalCount As Long, ByVal count As Long, ByVal blnMode As Boolean)
        ' Updates the dialog's message and bar when it is open.
        Dim message As String = String.Empty

        If _progressDialog IsNot Nothing Then
            ' False gives the list-update text, True the temp-file text.
            If blnMode = False Then
                message = "一覧を更新中です"
            Else
                message = "一時ファイルの生成中です"
            End If
            ' Placeholder {2} is count and {1} is totalCount; DreamImageLoad passes the current
            ' number as totalCount and the total as count, so its message reads total 件中 current
            ' 件.
            _progressDialog.Message = String.Format(message & "... {0} % ( {2} 件中 {1} 件 完了しました )", percentage, totalCount, count)
            _progressDialog.Value = percentage
            _progressDialog.Transfer = String.Empty
        End If
    End Sub

#End Region

    ''' <summary>
    ''' 「反映」ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click, btnRefresh2.Click
        ' Copies the chosen combo comment into the matching text box after confirmation; nothing
        ' is saved until pbImageSave.
        Dim msgBoxReturn As Integer = 0
        Dim btn As Button = DirectCast(sender, Button)
        Dim strTarget As String = String.Empty

        ' btnRefresh uses cmbComment; the other button uses cmbEazyComment.
        If btn.Name = "btnRefresh" Then
            strTarget = Me.cmbComment.Text
        Else
            strTarget = Me.cmbEazyComment.Text
        End If

        ' An empty combo text does nothing.
        If strTarget <> "" Then
            msgBoxReturn = MsgBox("選択されたコメントをテキストに反映しますが、よろしいですか？", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "コメント反映")
            ' Only OK copies the text.
            If msgBoxReturn = MsgBoxResult.Ok Then
                If btn.Name = "btnRefresh" Then
                    Me.txtComment.Text = Me.cmbComment.Text
                Else
                    Me.txtKaniComment.Text = Me.cmbEazyComment.Text
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 初期化更新タイマー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Runs once after Load so the images load after the form is on screen.
        Me.Enabled = False
        Me.SuspendLayout()
        ' Builds the grid for the starting mode.
        Call LoadImageData()
        Me.ResumeLayout(True)
        ' Stopped after the first load.
        Timer1.Stop()
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' 閉じるメニューを処理する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 閉じるToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 閉じるToolStripMenuItem.Click
        ' Closing runs MainMaster_FormClosing, which saves the window and closes the database.
        Me.Close()
    End Sub

    ''' <summary>
    ''' 画像ドラッグ＆ドロップ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Timer3_Tick(sender As System.Object, e As System.EventArgs) Handles Timer3.Tick
        ' Stopped first so one drop is handled once.
        Timer3.Stop()
        Dim blnMode As Boolean
        Dim blnReturn As Boolean
        Dim IMGCount As Integer
        Dim ImgArray As String() = Nothing
        Dim ImgArray2 As String() = Nothing
        Dim imk As ImageMaker
        Dim tempdir As String
        Dim strExt As String
        Dim cnt As Integer

        imk = Nothing
        blnMode = False
        blnReturn = False
        IMGCount = 0
        cnt = 0
        strExt = String.Empty
        tempdir = String.Empty

        '登録前枚数を確認
        Dim lngImgCnt As Long = 0
        Dim intCurrentIndex As Integer = 0
        Dim imgDB As DBImage = New DBImage(Nothing, Nothing)

        lngImgCnt = 0

        Try
            ' Highest image number for the mode, read through a short-lived connection disposed in
            ' Finally.
            lngImgCnt = imgDB.GetMaxImageNumber(CType(DefineCommon._ImageSelectMode, Integer))
        Catch ex As Exception
            Throw ex
        Finally
            ' 処理が終わったらコマンド破棄
            imgDB.DBClose()
            imgDB.Dispose()
            imgDB = Nothing

        End Try


        ' Floor plans already at the limit refuse the drop.
        If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then

            ' Five or more refuses with a message.
            If lngImgCnt >= 5 Then

                MsgBox("間取4まで登録されています。" + vbCrLf + _
                       "間取4まで登録されている場合はドラックアンドドロップで登録する事はできません。", MsgBoxStyle.Critical, "間取登録")
                Exit Sub

            End If

        End If

        ' Paths saved by ddlabel's DragDrop handler.
        ImgArray = m_DDImageFiles
        ' Same extensions as m_OpenExt, compared with the lowercased file name.
        Dim ImgRegEx As String = "\.(jpg|jpeg|bmp|png|pcx|fpx|tif|tiff|gif)"
        Dim ImgFileName As String = String.Empty

        Dim fileCount As Integer = 0
        Dim IMGCount2 As Integer = 0

        Dim strMsg As String = String.Empty

        Dim ImgFolderPath As String = String.Empty
        Dim ImgArraytemp() As String = Nothing
        For Idx As Integer = 0 To ImgArray.Count - 1
            ' Only the file name is tested, lowercased, so upper-case extensions match too.
            ImgFileName = StrConv(m_shlw.VBStripPath(ImgArray(Idx).ToString), VbStrConv.Lowercase)
            ' Matching paths are kept in drop order.
            If System.Text.RegularExpressions.Regex.IsMatch(ImgFileName, ImgRegEx) Then
                ReDim Preserve ImgArraytemp(fileCount)
                ImgArraytemp(fileCount) = ImgArray(Idx).ToString()
                fileCount = fileCount + 1
            End If
        Next

        ' No image file in the drop: nothing happens.
        If fileCount = 0 Then

            Exit Sub
        End If

        ImgFolderPath = String.Empty
        ' A new GUID in the folder name keeps each drop's files apart.
        strExt = System.Guid.NewGuid().ToString
        If fileCount > 0 Then

            ' Working folder: temp folder, PREVIEW_FOLDER, the GUID, an underscore and
            ' IKKATU_FOLDER.
            ImgFolderPath = DefineCommon._ImageTempDirectory & PREVIEW_FOLDER & strExt & "_" & IKKATU_FOLDER
            If Not System.IO.Directory.Exists(ImgFolderPath) Then
                ' フォルダが無ければ作る
                System.IO.Directory.CreateDirectory(ImgFolderPath)
            End If


            ' ImageMaker prepares the dropped files into the working folder and returns the
            ' prepared paths.
            imk = New ImageMaker
            With imk
                .DropFilePath = ImgArraytemp
                .TempDirectory = DefineCommon._ImageTempDirectory

                ' メッセージ用イベント
                ProgressShow()

                ' Progress is reported only while the handler is attached, around the call.
                AddHandler .ProgressConverting, AddressOf ProgressConverting

                ' The returned paths replace the dropped list.
                ImgArraytemp = .SelectMoveImageMake(ImgFolderPath)

                ProgressClose()

                RemoveHandler .ProgressConverting, AddressOf ProgressConverting
                ' Count of prepared files, used for the floor-plan limit and the cleanup test.
                fileCount = ImgArraytemp.Length
            End With
            imk = Nothing
        End If


        ' A single empty entry means nothing was prepared.
        If ImgArraytemp.Length = 1 Then
            If ImgArraytemp(0) = String.Empty Then
                Exit Sub
            End If
        End If


        ' ====================================================================
        If DefineCommon._ImageSelectMode = SELECT_MODE.MADORI_ID Then

            ' Floor-plan capacity: with a highest number of 3, two files give 3 - 1 + 2 = 4 and
            ' pass, three give 5 and are refused.
            If lngImgCnt - 1 + fileCount > 4 Then

                MsgBox("登録枚数及び、移動した場合の間取の最大枚数を超えています。" + vbCrLf + _
                       "登録処理をキャンセルしました。", MsgBoxStyle.Critical, "間取登録")

                Exit Sub

            End If

        End If

        ' Prepared paths go to the selection dialog.
        ImgArray = ImgArraytemp

        ImgArraytemp = Nothing

        Me.Enabled = False

        blnReturn = False


        ' frmImageSelect performs the registration of the prepared images.
        Using Dlg As New frmImageSelect
            ' The dialog gets the array, and the local reference is dropped.
            Dlg.DragAndDropImagePath = ImgArray
            ImgArray = Nothing
            blnReturn = Dlg.ShowDialog()
        End Using

        ' 更新あり？
        If blnReturn = True Then
            ' Marked updated when the dialog's result converts to True.
            DefineCommon._EstMastUpdate = True
        End If

        Dim tempFolder As String = String.Empty
        ' The working folder is deleted with its content after the dialog.
        If fileCount <> 0 Then
            tempFolder = ImgFolderPath
            If tempFolder <> String.Empty Then
                If System.IO.Directory.Exists(tempFolder) Then
                    ' Recursive delete removes the prepared files too.
                    System.IO.Directory.Delete(tempFolder, True)
                End If
            End If
        End If

        ' Viewを更新
        If blnReturn Then
            ' Grid reloaded only when the dialog's result converts to True.
            LoadImageData()
        End If
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Stores the dropped paths and defers the work to Timer3, so the drop call returns before the
    ''' slow processing.
    ''' </summary>
    Private Sub Label3_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ddlabel.DragDrop
        Dim file_path As String()
        ' Only file drops reach here, as DragEnter allows no other data.
        file_path = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
        ' The path helpers (SystemControl) split at "\"; off Windows the paths come with "/".
        file_path = Array.ConvertAll(file_path, Function(p) p.Replace(IO.Path.DirectorySeparatorChar, "\"c))

        ' Read by Timer3_Tick.
        m_DDImageFiles = file_path


        ' Work starts 500 milliseconds after the drop.
        Timer3.Interval = 500
        Timer3.Start()

    End Sub

    ''' <summary>
    ''' Allows the drop only for files.
    ''' </summary>
    Private Sub Label3_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ddlabel.DragEnter
        ' Other data leaves the effect at None, so ddlabel refuses the drop.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then

            e.Effect = DragDropEffects.Copy

        End If

    End Sub

End Class
