' Shows one thumbnail per supplied image path on a grid and lets the user drag them to reorder,
' then passes the paths, in their new order, to ImageMaker to be imported. Each thumbnail's Tag
' holds its current grid slot, while its place in _DynamicUC stays fixed. The mouse-move handler
' asks MoveColumnIndex which other slot the dragged thumbnail overlaps most and highlights it. The
' mouse-up handler renumbers the Tags and snaps every thumbnail back onto its slot's coordinates.
' Timer2 runs from mouse-down and scrolls the frame so the dragged thumbnail stays in view, and
' pbSave reads the paths back in Tag order.
Option Explicit On


Public Class frmImageSelect

#Region "Private Structure"


    'Ucのコーディネート設定
    Private Structure ControlCoordinates
        ''' <summary>
        ''' P1 is a cell's top-left corner and P2 its bottom-right, in pnlMoveRegion coordinates, so
        ''' P2 minus P1 equals Width by Height.
        ''' </summary>
        Dim P1 As System.Drawing.Point
        Dim P2 As System.Drawing.Point
        Dim Width As Integer
        Dim Height As Integer
    End Structure

    ''' <summary>
    ''' One candidate drop cell from MoveColumnIndex: how much of that cell the dragged thumbnail
    ''' covers, and that cell's index in _UcCoordinates.
    ''' </summary>
    Private Structure MoveIndex
        Dim dblMenseki As Double
        Dim intIndex As Integer
    End Structure
#End Region

#Region "Private Member"

    ''' <summary>
    ''' Source paths, one per thumbnail, in the order the caller supplied them; the position in this
    ''' array is each thumbnail's starting slot.
    ''' </summary>
    Private m_ImagePath() As String = Nothing
    ''' <summary>
    ''' Where the mouse was pressed, relative to the thumbnail; later moves shift the thumbnail by
    ''' the distance from this point.
    ''' </summary>
    Private _MousePoint As Point
    ''' <summary>
    ''' Cleared while Timer2_Tick scrolls the frame, so a mouse move cannot shift a thumbnail or
    ''' re-pick a target at the same time.
    ''' </summary>
    Private _AllowMove As Boolean = True
    Private _UcCoordinates() As ControlCoordinates
    ''' <summary>
    ''' Replaced by RowColSet with the number of rows the images need; only _Col stays at its
    ''' starting value.
    ''' </summary>
    Private _Row As Integer = 12
    Private _Col As Integer = 4
    ''' <summary>
    ''' The starting values are replaced by the first thumbnail's real size in InitStaticControl.
    ''' </summary>
    Private _Control_X As Integer = 250
    Private _Control_Y As Integer = 200
    ''' <summary>
    ''' Half the gap between neighbouring cells: each cell sits this far inside the grid lines, and
    ''' the lines are drawn twice this wide.
    ''' </summary>
    Private _CorrectionValue As Integer = 10
    ''' <summary>
    ''' MouseMove stores the highlighted thumbnail's array index here; MouseUp overwrites it with
    ''' that thumbnail's slot number and resets it to -1 when done.
    ''' </summary>
    Private _BlockNum As Integer = -1 '移動中のブロック値[ControlCoordinates構造体のインデックス値と同じになる]
    Private _TorokuOK As Boolean = False
    ''' <summary>
    ''' Indexed in creation order and sized to fill the whole grid, so entries past the last image
    ''' stay Nothing and every loop skips them.
    ''' </summary>
    Private _DynamicUC() As ucImageBox
    ''' <summary>
    ''' The thumbnail last pressed; Timer2_Tick reads its position to decide whether to scroll.
    ''' </summary>
    Private _UC As ucImageBox

    Private _progressDialog As ProgressDialogEx = Nothing
#End Region

#Region "Public Property"


    Public Property DragAndDropImagePath() As String()

        Get
            Return Me.m_ImagePath
        End Get

        Set(ByVal value As String())
            Me.m_ImagePath = value
        End Set

    End Property


    ''' <summary>
    ''' 登録実施した場合はTRUEを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowDialog() As Boolean
        ' The base dialog runs modally; the result is True only once pbSave has finished
        ' DropImageWrite without an exception.
        MyBase.ShowDialog()
        Return _TorokuOK
    End Function

#End Region

#Region "Private Event"

    ''' <summary>
    ''' フォームのクロージングイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Dispose処理を追加</remarks>
    Private Sub frmImageSelect_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Unhooks the four handlers and releases each thumbnail's image before dropping the array,
        ' so nothing keeps these controls reachable after the form closes.
        If _DynamicUC IsNot Nothing Then

            For i As Integer = 0 To _DynamicUC.Length - 1
                If _DynamicUC(i) IsNot Nothing Then
                    RemoveHandler _DynamicUC(i).ControlMouseDownEvent, AddressOf ControlMouseDownEvent
                    RemoveHandler _DynamicUC(i).ControlMouseMoveEvent, AddressOf ControlMouseMoveEvent
                    RemoveHandler _DynamicUC(i).ControlMouseUpEvent, AddressOf ControlMouseUpEvent
                    RemoveHandler _DynamicUC(i).ImageClearEvent, AddressOf ImageClearEvent
                    _DynamicUC(i).DisposeImage()
                End If
            Next
            _DynamicUC = Nothing
        End If

        If _UC IsNot Nothing Then
            _UC = Nothing
        End If
        GC.Collect()
    End Sub

    ''' <summary>
    ''' ImageLoad must run first: it builds the thumbnails and the grid, and it may close the form
    ''' after showing an error.
    ''' </summary>
    Private Sub frmImageSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ImageLoad()
        If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
            chkToroku.Text = "間取1から順次登録する"
        Else
            chkToroku.Text = "写真1から順次登録する"
        End If

        ' 210 is the 200-pixel thumbnail height plus the 20-pixel gap, so a scroll step moves
        ' about one row.
        Me.pnlFrame.VerticalScroll.LargeChange = 210
        Me.pnlFrame.VerticalScroll.SmallChange = 210
        'タイトル
        Me.Text = Me.Text & "　枚数：" & CStr(m_ImagePath.Length)


        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Works out ceil(cnt / _Col): with 10 images and 4 columns, 10 Mod 4 = 2, Floor(2.5) = 2, and
    ''' the remainder adds one row, giving 3.
    ''' </summary>
    Private Sub RowColSet(ByVal cnt As Integer)
        Dim r As Integer = 0
        Dim c As Integer = 0

        c = cnt Mod CInt(_Col)
        r = Math.Floor(cnt / _Col)
        If c <> 0 Then
            r += 1
        End If

        _Row = r


    End Sub

#End Region

#Region "ImageLoad"
    ''' <summary>ファイルボックス内の画像ファイルを探し出しコントロールに追加する</summary>
    ''' <remarks></remarks>
    Private Sub ImageLoad()

        ' Order matters: RowColSet sizes the grid, the thumbnails must exist before
        ' InitStaticControl reads the first one's size, and InitContorol must fill _UcCoordinates
        ' before the thumbnails can be placed on it.
        Dim fcnt As Integer = Me.m_ImagePath.Length
        Dim i As Integer
        Dim ii As Integer
        Dim iii As Integer

        Try


            ' With no paths this gives zero rows and an empty array, so reading _DynamicUC(0) in
            ' InitStaticControl throws; the general catch then shows its message and closes the
            ' form.
            RowColSet(fcnt)


            ' One entry per grid cell, so a last row that is not full leaves Nothing entries at
            ' the end.
            ReDim _DynamicUC(_Col * _Row - 1)

            Me.SuspendLayout()

            For i = 0 To fcnt - 1

                _DynamicUC(i) = New ucImageBox
                ' A thumbnail's starting slot is its array index; the Tag changes from then on as
                ' the user reorders.
                _DynamicUC(i).Tag = i.ToString
                _DynamicUC(i).ImageBoxPath = Me.m_ImagePath(i)
                AddHandler _DynamicUC(i).ControlMouseDownEvent, AddressOf ControlMouseDownEvent
                AddHandler _DynamicUC(i).ControlMouseMoveEvent, AddressOf ControlMouseMoveEvent
                AddHandler _DynamicUC(i).ControlMouseUpEvent, AddressOf ControlMouseUpEvent
                AddHandler _DynamicUC(i).ImageClearEvent, AddressOf ImageClearEvent
            Next

            Me.pnlMoveRegion.Controls.AddRange(_DynamicUC)

            InitStaticControl()
            InitContorol()

            ' Each thumbnail is placed on the cell that matches its starting slot.
            For ii = 0 To _DynamicUC.Length - 1
                If Not _DynamicUC(ii) Is Nothing Then
                    _DynamicUC(ii).Location = New System.Drawing.Point(_UcCoordinates(ii).P1.X, _UcCoordinates(ii).P1.Y)
                End If
            Next

            For iii = 0 To _DynamicUC.Length - 1

                If Not _DynamicUC(iii) Is Nothing Then

                    _DynamicUC(iii).BringToFront()
                End If


            Next
            ' Copies each thumbnail's path into ImagePath, which pbSave reads, so it must run
            ' before the user can save.
            ReadDreamSetting()
            Me.ResumeLayout(False)

        Catch ex As OutOfMemoryException
            MsgBox("メモリが足りない為、保存画像並び替え画面の表示に失敗しました。" & ControlChars.CrLf & _
                   "画像編集マスタの終了、登録する画像の枚数を減らすなどしてください。", MsgBoxStyle.Critical, "保存画像並び替え画面表示失敗")
            Me.Close()
        Catch ex As Exception
            MsgBox("保存画像並び替え画面の表示に失敗しました。" & ControlChars.CrLf & _
                   "動作をキャンセルします。", MsgBoxStyle.Critical, "保存画像並び替え画面表示失敗")
            Me.Close()
        End Try


    End Sub

#End Region

#Region "マウスの移動処理"


    ''' <summary>
    ''' ページコントロールの内、移動すべきIndexを返す
    ''' </summary>
    ''' <param name="ctl"></param>
    ''' <param name="index">_UcCoordinates要素番号</param>
    ''' <returns>移動すべきIndex</returns>
    ''' <remarks></remarks>
    Private Function MoveColumnIndex(ByVal ctl As ucImageBox, ByVal index As Integer) As Integer

        ' Returns the slot of the cell, other than index, that the dragged control overlaps most,
        ' or -1 for no overlap or a tie. Each cell is tested for which of the control's edges fall
        ' inside it, and the overlap area is worked out from that. Example with 250x200 cells,
        ' cell 0 at (10,10)-(260,210) and cell 1 at (280,10)-(530,210), and the control at
        ' Left=150, Top=10: cell 0 gets width 250-(150-10)=110 and area 22000; cell 1 gets width
        ' 250-(280-150)=120 and area 24000, so 1 is returned.
        Dim i As Integer = 0

        _BlockNum = -1 '初期化

        Dim retIndex As Integer

        Dim intReturnIndex As Integer = 0
        Dim intLoopIndex As Integer
        Dim boolBlockLeftChk As Boolean = False   '左上が含まれるか
        Dim boolBlockRightChk As Boolean = False  '右上が含まれるか
        Dim boolBlockBottomChk As Boolean = False '下が含まれるか
        Dim boolBlockUpChk As Boolean = False  '上が含まれるか
        Dim intMovingPage As Integer = 0           '移動迄のタイミング
        Dim dblMenseki As Double = 0               '領域の面積
        Dim MaxMenseki As Double = 0               '最大面積
        Dim boolNormalChk As Boolean = False       'すべてのマスキングチェック済み
        Dim boolExitChk As Boolean = False
        Dim dblHeight As Double = 0
        Dim dblWidth As Double = 0
        Dim limit_n As Integer = 0
        Dim Movemass() As MoveIndex
        ' Starts with one placeholder at index -1, so that Movemass holds one element even when no
        ' cell overlaps.
        ReDim Movemass(0)
        Movemass(0).dblMenseki = 0
        Movemass(0).intIndex = -1


        For intLoopIndex = 0 To _UcCoordinates.Length - 1

            If intLoopIndex <> index Then
                With _UcCoordinates(intLoopIndex)


                    boolBlockLeftChk = False   '左上が含まれるか
                    boolBlockRightChk = False  '右上が含まれるか
                    boolBlockBottomChk = False '下が含まれるか
                    boolBlockUpChk = False
                    intMovingPage = 0           '移動迄のタイミング
                    dblMenseki = 0               '領域の面積
                    boolExitChk = False
                    dblHeight = 0
                    dblWidth = 0

                    '左上が含まれるか
                    If .P1.X <= ctl.Left And .P2.X >= ctl.Left Then
                        boolBlockLeftChk = True
                    End If

                    '右上が含まれるか
                    If .P2.X >= ctl.Left + _Control_X And .P1.X <= ctl.Left + _Control_X Then
                        boolBlockRightChk = True
                    End If

                    '上部にあるか
                    If .P1.Y <= ctl.Top And .P2.Y >= ctl.Top Then
                        boolBlockUpChk = True
                    End If


                    '下部にあるか
                    If .P1.Y <= ctl.Top + _Control_Y And .P2.Y >= ctl.Top + _Control_Y Then
                        boolBlockBottomChk = True
                    End If


                    ' The branches go from the most edges inside the cell down to two; a cell that
                    ' contains only one edge, or none, keeps an area of 0 and is not recorded.
                    If boolBlockLeftChk And boolBlockRightChk And boolBlockUpChk And boolBlockBottomChk Then
                        dblHeight = (.P2.Y - .P1.Y)
                        dblWidth = (.P2.X - .P1.X)
                        dblMenseki = dblHeight * dblWidth
                    ElseIf boolBlockLeftChk And boolBlockRightChk And boolBlockUpChk Then
                        dblHeight = (.P2.Y - ctl.Top)
                        dblWidth = (.P2.X - .P1.X)
                        dblMenseki = dblHeight * dblWidth
                    ElseIf boolBlockLeftChk And boolBlockRightChk And boolBlockBottomChk Then
                        dblHeight = (.P2.Y - .P1.Y) - (.P1.Y - ctl.Top)
                        dblWidth = (.P2.X - .P1.X)
                        dblMenseki = dblHeight * dblWidth
                    ElseIf boolBlockLeftChk And boolBlockUpChk And boolBlockBottomChk Then
                        dblHeight = (.P2.Y - .P1.Y)
                        dblWidth = (.P2.X - .P1.X) - (ctl.Left - .P1.X)
                        dblMenseki = dblHeight * dblWidth
                    ElseIf boolBlockRightChk And boolBlockUpChk And boolBlockBottomChk Then
                        dblHeight = (.P2.Y - .P1.Y)
                        dblWidth = (.P2.X - .P1.X) - (.P1.X - ctl.Left)
                        dblMenseki = dblHeight * dblWidth

                    ElseIf boolBlockLeftChk And boolBlockUpChk Then
                        dblHeight = (.P2.Y - ctl.Top)
                        dblWidth = (.P2.X - ctl.Left)
                        dblMenseki = dblHeight * dblWidth
                    ElseIf boolBlockRightChk And boolBlockUpChk Then
                        dblHeight = (.P2.Y - .P1.Y) - (ctl.Top - .P1.Y)
                        dblWidth = (.P2.X - .P1.X) - (.P1.X - ctl.Left)
                        dblMenseki = dblHeight * dblWidth
                    ElseIf boolBlockLeftChk And boolBlockBottomChk Then
                        dblHeight = (.P2.Y - .P1.Y) - (.P2.Y - (ctl.Top + ctl.Height))
                        dblWidth = (.P2.X - ctl.Left)
                        dblMenseki = dblHeight * dblWidth
                    ElseIf boolBlockRightChk And boolBlockBottomChk Then
                        dblHeight = (.P2.Y - .P1.Y) - (.P1.Y - ctl.Top)
                        dblWidth = (.P2.X - .P1.X) - (.P1.X - ctl.Left)
                        dblMenseki = dblHeight * dblWidth
                    End If


                    ' Only cells with a positive overlap are added, and i numbers them from 0, so
                    ' the placeholder is overwritten by the first match.
                    If dblMenseki > 0 Or boolExitChk Then
                        'Index値登録
                        ReDim Preserve Movemass(i)
                        Movemass(i).dblMenseki = dblMenseki
                        Movemass(i).intIndex = intLoopIndex
                        i += 1
                        boolNormalChk = True

                        If boolExitChk Then
                            Exit For
                        End If
                    End If

                End With
            End If

        Next

        dblMenseki = 0
        intReturnIndex = -1

        If boolNormalChk = True Then
            ' Keeps the largest area. As soon as a later entry equals the largest seen so far, the
            ' result becomes -1 and the scan stops, so a thumbnail resting exactly halfway between
            ' two cells picks no target.
            For limit_n = 0 To Movemass.Length - 1


                If Movemass(limit_n).intIndex >= 0 Then

                    If limit_n = 0 Then
                        dblMenseki = Movemass(limit_n).dblMenseki
                        intReturnIndex = Movemass(limit_n).intIndex

                    Else
                        If dblMenseki < Movemass(limit_n).dblMenseki Then
                            dblMenseki = Movemass(limit_n).dblMenseki
                            intReturnIndex = Movemass(limit_n).intIndex
                        ElseIf dblMenseki = Movemass(limit_n).dblMenseki Then
                            'マスキング面積が均等
                            intReturnIndex = -1
                            Exit For
                        End If

                    End If

                End If
            Next

        End If

        Return intReturnIndex

    End Function

    ''' <summary>
    ''' コントロールマウスダウンイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlMouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Records where the press happened and raises the pressed thumbnail above the others;
        ' Timer2 then starts checking whether the frame needs to scroll.
        _MousePoint = e.Location
        _UC = CType(sender, ucImageBox)
        _UC.BringToFront()
        'タイマー開始
        Me.Timer2.Start()
    End Sub

    ''' <summary>
    ''' コントロールマウスムーブイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlMouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' The sender's array index is found by matching window handles; its Tag gives its slot,
        ' which MoveColumnIndex must exclude from the search.
        Dim ctl As ucImageBox
        Dim tmpIndex As Integer = -1
        Dim index As Integer = 0
        Dim XCorrectFlag As Boolean = False  'X軸に移動させた場合にtrue
        Dim YCorrectFlag As Boolean = False  'Y軸に移動させた場合にTrue

        For index = 0 To _DynamicUC.Length - 1
            If CType(sender, Control).Handle = _DynamicUC(index).Handle Then
                tmpIndex = index
                Exit For
            End If
        Next

        '画像が表示されていれば
        If _DynamicUC(tmpIndex).Tag.ToString <> String.Empty Then

            ' Each axis moves only if the whole thumbnail stays inside pnlMoveRegion after the
            ' move, so at an edge it can still slide along the other axis.
            If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

                XCorrectFlag = False
                YCorrectFlag = False

                ctl = _DynamicUC(tmpIndex)

                'X軸に移動
                If ctl.Left + (e.X - _MousePoint.X) >= 0 AndAlso ctl.Left + (e.X - _MousePoint.X) + ctl.Width <= Me.pnlMoveRegion.Width AndAlso Me._AllowMove = True Then

                    ctl.Left += (e.X - _MousePoint.X)

                End If

                'Y軸に移動
                If ctl.Top + (e.Y - _MousePoint.Y) >= 0 AndAlso ctl.Top + (e.Y - _MousePoint.Y) + ctl.Height <= Me.pnlMoveRegion.Height AndAlso Me._AllowMove = True Then

                    ctl.Top += (e.Y - _MousePoint.Y)

                End If

                '入れ替えるべきブロックを検索し移動する
                If _AllowMove = True Then

                    Dim moveIndex As Integer = 0
                    Dim currentIndex As Integer = 0
                    ' The thumbnail's Tag, not its array index, is what identifies its slot in
                    ' _UcCoordinates.
                    currentIndex = CInt((CType(sender, ucImageBox)).Tag.ToString)

                    moveIndex = MoveColumnIndex(CType(sender, ucImageBox), currentIndex)

                    ' Clears the highlight on every thumbnail and sets it only on the one whose
                    ' slot is moveIndex; with -1 no slot matches, so nothing stays highlighted.
                    For index = 0 To _DynamicUC.Length - 1
                        If Not _DynamicUC(index) Is Nothing Then
                            _DynamicUC(index).ImageSelect = False
                            If CInt(_DynamicUC(index).Tag.ToString) = moveIndex Then

                                _DynamicUC(index).ImageSelect = True
                                _BlockNum = index 'ミラー保存
                            End If
                        End If
                    Next


                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' コントロールマウスアップイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlMouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Turns the highlighted target into a reorder: the dragged thumbnail takes the target's
        ' slot and the slots between shift by one, as when an item is moved within a list. Every
        ' thumbnail is then snapped onto its slot's cell.
        Dim tmpIndex As Integer = -1

        Dim index As Integer = 0
        Dim DataMoveFlag As Boolean = False

        Dim dragIndex As Integer
        Dim dropIndex As Integer
        Dim posIndex As Integer

        '移動された画像臁のインデックスを選択
        For index = 0 To _DynamicUC.Length - 1
            If CType(sender, Control).Handle = _DynamicUC(index).Handle Then
                tmpIndex = index
                Exit For
            End If

        Next

        ' The highlight set during the last move decides the drop: its Tag becomes the target
        ' slot, and every highlight is cleared whether or not a drop follows.
        For index = 0 To _DynamicUC.Length - 1

            If Not _DynamicUC(index) Is Nothing Then

                If _DynamicUC(index).ImageSelect Then

                    _BlockNum = CInt(_DynamicUC(index).Tag.ToString)
                    DataMoveFlag = True

                End If
                _DynamicUC(index).ImageSelect = False
            End If

        Next

        '画像が表示されていれば
        If DataMoveFlag And Not CType(sender, Control).Tag.ToString = String.Empty Then
            'タイマー停止
            Me.Timer2.Stop()

            Dim Work As Integer = 0
            dragIndex = CInt(_DynamicUC(tmpIndex).Tag.ToString)
            dropIndex = _BlockNum

            ' Dropping onto its own slot returns here, before the snap loop and before _BlockNum
            ' is reset.
            If dragIndex = dropIndex Then
                Exit Sub
            End If

            If dropIndex >= 0 Then

                For index = 0 To _DynamicUC.Length - 1

                    If Not _DynamicUC(index) Is Nothing Then

                        posIndex = CInt(_DynamicUC(index).Tag.ToString)


                        '並び替えUC
                        If posIndex = dragIndex Then

                            ' Example: moving slot 5 onto slot 2 gives the dragged thumbnail 2 and
                            ' moves slots 2, 3 and 4 to 3, 4 and 5. Moving 1 onto 4 gives it 4 and
                            ' moves 2, 3 and 4 to 1, 2 and 3. Each slot stays used exactly once.
                            _DynamicUC(index).Tag = dropIndex.ToString

                        Else

                            If dragIndex > dropIndex Then
                                If posIndex >= dropIndex And posIndex < dragIndex Then
                                    _DynamicUC(index).Tag = (posIndex + 1).ToString
                                End If
                            Else
                                If posIndex > dragIndex And posIndex <= dropIndex Then
                                    _DynamicUC(index).Tag = (posIndex - 1).ToString
                                End If
                            End If

                        End If

                    End If

                Next

            End If
        End If

        ' Also runs when there was no drop target, so a thumbnail let go over no cell goes back to
        ' its own slot.
        For index = 0 To _DynamicUC.Length - 1

            If Not _DynamicUC(index) Is Nothing Then

                posIndex = CInt(_DynamicUC(index).Tag.ToString)


                _DynamicUC(index).Location = New System.Drawing.Point(_UcCoordinates(posIndex).P1.X, _UcCoordinates(posIndex).P1.Y)

            End If

        Next
        _BlockNum = -1
    End Sub

    ''' <summary>
    ''' イメージクリアイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ImageClearEvent(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

#End Region

#Region "グリッドの初期化処理"

    ''' <summary>
    ''' Uc変更以外変更されないコントロール設定
    ''' </summary>
    ''' <remarks>
    ''' _Control_X:X軸の長さを設定
    ''' _Control_Y:Y軸の長さを設定
    ''' _Col:列数を設定
    ''' _Row:行数を設定
    ''' </remarks>
    Private Sub InitStaticControl()

        ' Sizes the scrolling area from the first thumbnail and draws the grid lines once as a
        ' background bitmap. With 4 columns of 250-pixel thumbnails and a correction value of 10,
        ' the region is 4*250+4*20 = 1080 wide.
        Dim index As Integer

        'ページコントロールの縦横サイズ
        _Control_X = _DynamicUC(0).Width
        _Control_Y = _DynamicUC(0).Height

        '移動領域の面積
        Me.pnlMoveRegion.Width = _Col * _Control_X + _Col * _CorrectionValue * 2
        Me.pnlMoveRegion.Height = _Row * _Control_Y + _Row * _CorrectionValue * 2

        'フレームの幅の設定
        Me.pnlFrame.Width = Me.pnlMoveRegion.Width + 20

        'フォームの幅設定
        Me.Width = Me.pnlFrame.Width + (Me.pnlFrame.Left * 2) + 5

        Dim drawBitmap As New Bitmap(picMoveRegion.Width, picMoveRegion.Height)
        Dim Graphic As Graphics = Graphics.FromImage(drawBitmap)

        ' The pen is twice the correction value wide, so each line fills the whole gap between
        ' neighbouring cells.
        Dim scaleLine As New Pen(Color.Silver, _CorrectionValue * 2)

        Dim PointX As Integer

        '縦
        For index = 1 To _Col + 1
            ' Lines fall at multiples of 270 for 250-wide thumbnails: the line at 270 covers 260
            ' to 280, exactly the gap between cell 0 ending at 260 and cell 1 starting at 280.
            PointX = (_Control_X * (index - 1)) + ((_CorrectionValue * 2) * (index - 1))
            Graphic.DrawLine(scaleLine, PointX, 0, PointX, Me.picMoveRegion.Height)
        Next

        Dim PointY As Integer

        '横
        For index = 1 To _Row + 1
            PointY = (_Control_Y * (index - 1)) + ((_CorrectionValue * 2) * (index - 1))
            Graphic.DrawLine(scaleLine, 0, PointY, Me.picMoveRegion.Width, PointY)
        Next

        scaleLine.Dispose()
        Graphic.Dispose()

        ' The bitmap takes the size picMoveRegion has at this point, which this method does not
        ' change.
        Me.picMoveRegion.Image = drawBitmap

    End Sub

    ''' <summary>
    ''' コントロール座標初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitContorol()
        ' One rectangle per cell, row by row as MoveCompulsion's index counts them. Each thumbnail
        ' sits _CorrectionValue inside the grid lines drawn by InitStaticControl, so the first
        ' cell is (10,10)-(260,210) for a 250×200 thumbnail and the next starts 270 further on.
        ReDim _UcCoordinates(_Col * _Row - 1)
        For i As Integer = 0 To _UcCoordinates.Length - 1
            With _UcCoordinates(i)
                ' Column is i Mod _Col and row is i \ _Col, so with 4 columns index 5 is row 1,
                ' column 1 at (280, 230).
                .P1 = New System.Drawing.Point((i Mod _Col) * (_Control_X + _CorrectionValue * 2) + _CorrectionValue, (i \ _Col) * (_Control_Y + _CorrectionValue * 2) + _CorrectionValue)
                .P2 = New System.Drawing.Point(.P1.X + _Control_X, .P1.Y + _Control_Y)
                .Width = _Control_X
                .Height = _Control_Y
            End With
        Next
    End Sub

    ''' <summary>
    ''' マスクされるコマの位置に強制的に移動する
    ''' </summary>
    ''' <param name="PointX"></param>
    ''' <param name="PointY"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MoveCompulsion(ByVal PointX As Integer, ByVal PointY As Integer) As Boolean

        ' Reports whether the point lies within _CorrectionValue outside one corner of a cell,
        ' such as the point (0,0) against cell 0's top-left corner at (10,10). Unlike the other
        ' methods, it stores in _BlockNum the cell's array index plus one, since index counts from
        ' 1.
        Dim row As Integer
        Dim col As Integer
        Dim index As Integer = 1
        Dim Ret As Boolean = False

        Dim dropOK As Boolean

        _BlockNum = -1 '初期化
        ' The cells are visited row by row, in the same order as _UcCoordinates, and the first
        ' cell that matches is the answer.
        For row = 1 To _Row
            For col = 1 To _Col

                With _UcCoordinates(index - 1)
                    dropOK = False

                    '左上
                    If PointX <= .P1.X And PointX >= .P1.X - _CorrectionValue _
                    AndAlso PointY <= .P1.Y And PointY >= .P1.Y - _CorrectionValue Then

                        dropOK = True
                    End If

                    '右上
                    If PointX + _Control_X <= .P2.X + _CorrectionValue And PointX + _Control_X >= .P2.X _
                    AndAlso PointY <= .P1.Y And PointY >= .P1.Y - _CorrectionValue Then

                        dropOK = True
                    End If

                    '左下
                    If PointX <= .P1.X And PointX >= .P1.X - _CorrectionValue _
                    AndAlso PointY + _Control_Y <= .P2.Y + _CorrectionValue And PointY + _Control_Y >= .P2.Y Then

                        dropOK = True
                    End If

                    '右下
                    If PointX + _Control_X <= .P2.X + _CorrectionValue And PointX + _Control_X >= .P2.X _
                    AndAlso PointY + _Control_Y <= .P2.Y + _CorrectionValue And PointY + _Control_Y >= .P2.Y Then

                        dropOK = True
                    End If

                    'ミラー
                    If dropOK Then

                        _BlockNum = index '=_UcCorrdinatesのIndex
                        Ret = True
                        Return Ret

                    End If

                    index += 1
                End With

            Next
        Next

        ' No match leaves _BlockNum at -1 and returns False.
        _BlockNum = -1
        Return Ret

    End Function

    ''' <summary>
    ''' ImagePath and OriginFilePath both start as the source path, and the name shown comes from
    ''' SystemControl.VBFindFileName; pbSave later reads ImagePath.
    ''' </summary>
    Public Sub ReadDreamSetting()

        Dim StrFileName As String = String.Empty
        Dim Syste As SystemControl = New SystemControl

        Dim tmpIndex As Integer = Nothing

        'Ucの登録情報をコントロールにセット
        For tmpIndex = 0 To _DynamicUC.Length - 1

            If _DynamicUC(tmpIndex) IsNot Nothing Then

                With _DynamicUC(tmpIndex)

                    '画像表示ファイルパスをセット
                    .ImagePath = .ImageBoxPath

                    '画像元ファイルパスをセット
                    .OriginFilePath = .ImageBoxPath

                    'ファイル名セット
                    StrFileName = Syste.VBFindFileName(.ImageBoxPath)
                    .ImageName = StrFileName

                End With

            End If

        Next

        Syste = Nothing
    End Sub
#End Region


    ''' <summary>
    ''' 取込処理
    ''' </summary>
    Private Sub pbSave_Click(sender As Object, e As EventArgs) Handles pbSave.Click

        ' Puts the paths in slot order, drops empty slots, and hands the list to ImageMaker. The
        ' form closes whether the import succeeded or failed.
        Dim intIndex As Integer
        Dim intCount As Integer

        Dim ImgMaker As ImageMaker = Nothing
        Dim imgList As String() = Nothing
        Dim ImgPath() As String = Nothing

        ' This gives upper bound _DynamicUC.Length, one more entry than there are slots, so every
        ' slot number can be used directly as an index.
        ReDim Preserve ImgPath(_DynamicUC.Length)

        '順番に画像ファイルパスを取得
        For intCount = 0 To _DynamicUC.Length - 1

            If Not _DynamicUC(intCount) Is Nothing Then
                intIndex = CInt(_DynamicUC(intCount).Tag.ToString)

                ' Each thumbnail's path goes to its slot's position, which is what makes the
                ' reordering take effect.
                ImgPath(intIndex) = _DynamicUC(intCount).ImagePath

            End If
        Next

        'Nullデータを整理
        intIndex = 0


        ' Keeps only the entries that are set, in order; in VB a Nothing string also compares
        ' equal to String.Empty.
        For intCount = 0 To ImgPath.Length - 1
            If Not ImgPath(intCount) = String.Empty And Not ImgPath(intCount) Is Nothing Then
                ReDim Preserve imgList(intIndex)
                imgList(intIndex) = ImgPath(intCount)
                intIndex += 1
            End If
        Next
        ImgPath = Nothing

        'DataWrite
        ImgMaker = New ImageMaker
        With ImgMaker
            .DropFilePath = imgList
            imgList = Nothing
            ' The checkbox's text is set in Load from DefineCommon._ImageSelectMode.
            .ImageTorokuMode = chkToroku.Checked
            .TempDirectory = DefineCommon._ImageTempDirectory
            ' Shown without a cancel button; ProgressConverting keeps it up to date while
            ' DropImageWrite runs.
            ProgressShow(False)

            AddHandler .ProgressConverting, AddressOf ProgressConverting

            Try
                .DropImageWrite()
                ' Reached only if DropImageWrite returns without an exception, and this is what
                ' ShowDialog reports to the caller.
                Me._TorokuOK = True
            Catch ex As Exception
                MsgBox("画像の取込に失敗しました。" & ControlChars.CrLf & ex.Message, MsgBoxStyle.Critical, "画像取込失敗")
            End Try

            ProgressClose()

            RemoveHandler .ProgressConverting, AddressOf ProgressConverting

        End With

        ImgMaker.Dispose()
        ImgMaker = Nothing
        Me.Close()

    End Sub

#Region "プログレスバー"

    ''' <summary>プログレス表示</summary>
    ''' <param name="cancel">キャンセルを許可する場合はTrue</param>
    ''' <remarks></remarks>
    Private Sub ProgressShow(Optional cancel As Boolean = False)
        ' Reuses an existing dialog and shows it as owned by this form; any exception is swallowed
        ' so the import can still go ahead.
        Try

            If _progressDialog Is Nothing Then
                _progressDialog = New ProgressDialogEx()
            End If

            _progressDialog.TopMost = True

            _progressDialog.AllowCancel = cancel
            _progressDialog.Show(Me)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>プログレス表示クローズ</summary>
    ''' <remarks></remarks>
    Private Sub ProgressClose()
        ' Setting the field to Nothing means the next ProgressShow creates a new dialog.
        Try
            _progressDialog.Close()
            _progressDialog = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>プログレス表示情報を更新する</summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">空のイベントデータ</param>
    ''' <remarks></remarks>
    Private Sub ProgressConverting(sender As Object, e As EventArgs, percentage As Integer, totalCount As Long, count As Long, blnMode As Boolean)

        ' blnMode only chooses the wording, importing or updating. The dialog is touched only
        ' while it is open, so events raised after ProgressClose are ignored.
        Dim strMode As String = String.Empty
        If blnMode = False Then
            strMode = "取込中です"
        Else
            strMode = "更新中です"
        End If

        If Not _progressDialog Is Nothing Then
            _progressDialog.Message = String.Format(strMode & "... {0} % ( {2} 件中 {1} 件 完了しました )", percentage, totalCount, count)
            _progressDialog.Value = percentage
            _progressDialog.Transfer = String.Empty
        End If
    End Sub

#End Region

#Region "スクロール処理"

    ''' <summary>
    ''' カレントスクロールバーの状況を表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Scrolls pnlFrame one pixel at a time until the pressed thumbnail is fully visible, with
        ' _AllowMove off for the whole tick. AutoScrollPosition reads back negative, so its
        ' negation is the visible top in region coordinates. Example: frame height 600 and no
        ' scroll, with the thumbnail's bottom at 700, scrolls from 0 to 100, which brings that
        ' bottom edge to the frame's lower edge.
        Me._AllowMove = False

        Dim i As Integer = 0
        Dim P_y As Integer = 0
        Dim TopPosition As Integer = 0 - Me.pnlFrame.AutoScrollPosition.Y 'PANELの上境界
        Dim BottomPosition As Integer = Me.pnlFrame.Height - Me.pnlFrame.AutoScrollPosition.Y 'PANELの下境界
        Dim top As Integer  'ｺﾝﾄﾛｰﾙの上境界
        Dim bottom As Integer 'ｺﾝﾄﾛｰﾙの下境界

        Dim left As Integer 'ｺﾝﾄﾛｰﾙの左境界
        Dim right As Integer 'ｺﾝﾄﾛｰﾙの右境界

        Dim setRock As Boolean = False 'スクロールする必要があればTrue

        ' Only the vertical extent matters; the horizontal scroll is reset to 0 by every position
        ' set below.
        top = _UC.Top
        bottom = _UC.Top + _UC.Height

        left = 0
        right = Me.pnlMoveRegion.Height
        P_y = Nothing
        Dim start As Integer = -1
        Dim finish As Integer = -1
        ' Already fully visible, so nothing scrolls.
        If top >= TopPosition And bottom <= BottomPosition Then
        ElseIf top < TopPosition Then
            start = TopPosition
            finish = top
            ' Counts down from the current top to the thumbnail's top, so the thumbnail ends at
            ' the top edge of the frame.
            For P_y = start To finish Step -1
                Me.pnlFrame.AutoScrollPosition = New System.Drawing.Point(left, P_y)
            Next
        ElseIf bottom > BottomPosition Then
            start = BottomPosition - Me.pnlFrame.Height
            finish = bottom - Me.pnlFrame.Height
            For P_y = start To finish
                Me.pnlFrame.AutoScrollPosition = New System.Drawing.Point(left, P_y)
            Next
        End If

        Me._AllowMove = True
    End Sub

#End Region

End Class
