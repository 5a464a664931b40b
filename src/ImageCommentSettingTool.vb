' Lets the user edit default short comments for 25 image slots (four floor-plan slots and 21 photo
' slots) separately for each of five property groups, and stores them in the DefaultEasyComment
' section of an IniProfile. Read builds one CommentParam per group into a keyed Collection, then
' selects the radio button for the group given through BukkenSyubetu and fills the grid with
' Preset. The grid shows one group at a time, tracked by _SelectSyubetu. Stock copies the grid
' back into that group's CommentParam, and it must run before the selection changes or the file is
' written, which the radio handler and Write both do. Grid rows are matched to CommentParam
' members by the label text in the 画像 column on the way in and by fixed row index on the way out,
' so RestDataGrid's row order ties the two directions together.
Option Strict On

Public Class ImageCommentSettingTool
    Inherits System.Windows.Forms.UserControl
    Implements IImageTool

    ''' <summary>
    ''' One CommentParam per property group, keyed "SYUBETU" followed by the group's numeric value
    ''' (for example "SYUBETU1" for a group whose value is 1). Read, Write, Preset and
    ''' GetSaveCommentParams all use this same key form.
    ''' </summary>
    Private m_CommentParams As New Collection
    Private m_CommentCellStyle As DataGridViewCellStyle

    Private _fileIndex As Long = 0

    Protected Friend Property FileIndex As Long
        Get
            Return _fileIndex
        End Get
        Set(value As Long)
            _fileIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the group to show first. Read converts it to MEMBER_GROUP, so it must be set before
    ''' Read, otherwise the field keeps its default of zero.
    ''' </summary>
    Protected Friend WriteOnly Property BukkenSyubetu As Long
        Set(value As Long)
            m_Syubetu = CType(value, Integer)
        End Set
    End Property

    Public Sub Apply() Implements IImageTool.Apply

    End Sub

    Private _ownerForm As frmImageShow = Nothing
    ''' <summary>
    ''' The setter converts with CType, so assigning a Form that is not a frmImageShow throws
    ''' InvalidCastException, while Nothing passes through.
    ''' </summary>
    Public Property OwnerForm As Form
        Get
            Return _ownerForm
        End Get
        Set(value As Form)
            _ownerForm = CType(value, frmImageShow)
        End Set
    End Property

    Public ReadOnly Property ToolName As String Implements IImageTool.ToolName
        Get
            Return "簡易コメント初期値設定"
        End Get
    End Property

    ''' <summary>
    ''' Returns the element of the public array at idx. The array has to be assigned first and idx
    ''' must lie within its bounds, or the access throws.
    ''' </summary>
    Public Function DefaultEasyComment(idx As Integer) As String
        Dim Comment As String = DirectCast(Me.m_DefaultEasyComment(idx), String)
        Return Comment
    End Function

    ''' <summary>
    ''' Same rules as DefaultEasyComment, applied to the m_AfterDefaultEasyComment array.
    ''' </summary>
    Public Function AfterDefaultEasyComment(idx As Integer) As String
        Dim Comment As String = DirectCast(Me.m_AfterDefaultEasyComment(idx), String)
        Return Comment
    End Function

    ''' <summary>
    ''' Finds the stored CommentParam for a group by its numeric key and uses the "SYUBETU0" entry
    ''' when the lookup yields Nothing. Stock writes into the returned object, so edits land
    ''' directly in the collection.
    ''' </summary>
    Private Function GetSaveCommentParams(Optional ByVal idSyubetu As MEMBER_GROUP = MEMBER_GROUP.Member_Kodate) As CommentParam
        Dim retPar As CommentParam
        retPar = Nothing

        retPar = CType(Me.m_CommentParams("SYUBETU" & idSyubetu), CommentParam)
        If (retPar Is Nothing) Then
            retPar = CType(Me.m_CommentParams("SYUBETU0"), CommentParam)
        End If

        Return retPar
    End Function

    ''' <summary>
    ''' Group number handed in through BukkenSyubetu; only Read consults it.
    ''' </summary>
    Private m_Syubetu As Integer

    Public m_DefaultEasyComment() As String
    Public m_AfterDefaultEasyComment() As String

    ''' <summary>
    ''' Loads one CommentParam per group, from Member_Kodate through Member_Tateichi, adds each to
    ''' m_CommentParams, and then shows the chosen group. Collection.Add rejects a key that is
    ''' already present, so a second Read on the same instance throws on the first group.
    ''' </summary>
    Public Sub Read(profile As IniProfile) Implements IImageTool.Read
        Dim imgObj As New ImageObject
        Dim i As Integer
        Dim wPar As CommentParam
        Dim isNo As String = String.Empty
        Dim ttlNo As String = String.Empty
        Dim keyName As String = String.Empty
        Dim suffix As String = String.Empty

        With profile
            .ApplicationName = "DefaultEasyComment"

            For i = MEMBER_GROUP.Member_Kodate To MEMBER_GROUP.Member_Tateichi
                ' The suffix is the only part of the INI key that differs between groups; the
                ' trailing number picks the slot.
                Select Case i
                    Case MEMBER_GROUP.Member_Kodate
                        suffix = "_" & _ID_SYUBETU_KODATE
                    Case MEMBER_GROUP.Member_Mansyon
                        suffix = "_" & _ID_SYUBETU_MANSYON
                    Case MEMBER_GROUP.Member_Tochi
                        suffix = "_" & _ID_SYUBETU_TOCHI
                    Case MEMBER_GROUP.Member_Tatezen
                        suffix = "_" & _ID_SYUBETU_TATEZEN
                    Case MEMBER_GROUP.Member_Tateichi
                        suffix = "_" & _ID_SYUBETU_TATEICHI
                End Select

                wPar = New CommentParam
                ' The key uses the integer loop value, which matches the "SYUBETU" & enum
                ' concatenation used elsewhere, since an enum joined to a string yields its
                ' numeric value.
                wPar.Key = "SYUBETU" & i.ToString()
                wPar.Name = i.ToString()

                ' Slot numbers in the key are not consecutive: Madori1 to 4 use 1, 2, 11 and 12,
                ' Photo1 to 5 use 4 to 8, and Photo6 to 21 use 13 to 28. For example, Photo6 reads
                ' "ImageDef" & suffix & "_13".
                .KeyName = "ImageDef" & suffix & "_1"
                wPar.Madori1Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_2"
                wPar.Madori2Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_11"
                wPar.Madori3Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_12"
                wPar.Madori4Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_4"
                wPar.Photo1Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_5"
                wPar.Photo2Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_6"
                wPar.Photo3Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_7"
                wPar.Photo4Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_8"
                wPar.Photo5Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_13"
                wPar.Photo6Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_14"
                wPar.Photo7Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_15"
                wPar.Photo8Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_16"
                wPar.Photo9Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_17"
                wPar.Photo10Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_18"
                wPar.Photo11Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_19"
                wPar.Photo12Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_20"
                wPar.Photo13Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_21"
                wPar.Photo14Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_22"
                wPar.Photo15Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_23"
                wPar.Photo16Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_24"
                wPar.Photo17Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_25"
                wPar.Photo18Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_26"
                wPar.Photo19Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_27"
                wPar.Photo20Comment = .GetString("")

                .KeyName = "ImageDef" & suffix & "_28"
                wPar.Photo21Comment = .GetString("")

                Me.m_CommentParams.Add(wPar, wPar.Key)
                wPar = Nothing
            Next

        End With

        '画面更新

        '選択中の種別を再設定.

        Me._SelectSyubetu = CType(Me.m_Syubetu, MEMBER_GROUP)
        ' Raising the flag makes the CheckedChanged handler only recolour the buttons. Without it,
        ' the handler would call Stock on a grid that Preset has not filled yet and would then run
        ' Preset itself.
        Me._chkEventSyubetuFlg = True
        ' Only the five named groups check a button. Any other m_Syubetu value leaves the buttons
        ' as they are, although Preset below still runs for that value.
        Select Case Me._SelectSyubetu
            Case MEMBER_GROUP.Member_Kodate
                Me.rbMode1.Checked = True
            Case MEMBER_GROUP.Member_Mansyon
                Me.rbMode2.Checked = True
            Case MEMBER_GROUP.Member_Tochi
                Me.rbMode3.Checked = True
            Case MEMBER_GROUP.Member_Tatezen
                Me.rbMode4.Checked = True
            Case MEMBER_GROUP.Member_Tateichi
                Me.rbMode5.Checked = True
        End Select
        Me._chkEventSyubetuFlg = False

        ' Fills the grid for the selected group, after the flag has been cleared again.
        Me.Preset(Me._SelectSyubetu)
    End Sub

    ''' <summary>
    ''' Saves every group's 25 comments back to the same keys Read used. Read must have run first,
    ''' because Stock needs the 25 grid rows and the lookups need every group's entry in
    ''' m_CommentParams.
    ''' </summary>
    Public Sub Write(profile As IniProfile) Implements IImageTool.Write

        Dim idSyubetu As MEMBER_GROUP
        Dim suffix As String = String.Empty

        Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Debug)
        ' Copies the visible grid into the current group first, so edits that no group switch has
        ' stocked yet are written too.
        Me.Stock(_SelectSyubetu)

        If (Me.m_CommentParams IsNot Nothing) Then
            Dim cmtPar As CommentParam
            Dim keyName As String = String.Empty

            With profile
                'Profile情報を読み込む
                .ApplicationName = "DefaultEasyComment"

                For idSyubetu = MEMBER_GROUP.Member_Kodate To MEMBER_GROUP.Member_Tateichi

                    cmtPar = New CommentParam()
                    cmtPar = CType(Me.m_CommentParams("SYUBETU" & idSyubetu), CommentParam)

                    Select Case idSyubetu
                        Case MEMBER_GROUP.Member_Kodate
                            suffix = "_" & _ID_SYUBETU_KODATE
                        Case MEMBER_GROUP.Member_Mansyon
                            suffix = "_" & _ID_SYUBETU_MANSYON
                        Case MEMBER_GROUP.Member_Tochi
                            suffix = "_" & _ID_SYUBETU_TOCHI
                        Case MEMBER_GROUP.Member_Tatezen
                            suffix = "_" & _ID_SYUBETU_TATEZEN
                        Case MEMBER_GROUP.Member_Tateichi
                            suffix = "_" & _ID_SYUBETU_TATEICHI
                    End Select

                    ' The key-to-member mapping must mirror Read exactly, or a value would be
                    ' written under one slot and read back into another.
                    .KeyName = "ImageDef" & suffix & "_1"
                    .SetString(cmtPar.Madori1Comment)

                    .KeyName = "ImageDef" & suffix & "_2"
                    .SetString(cmtPar.Madori2Comment)

                    .KeyName = "ImageDef" & suffix & "_11"
                    .SetString(cmtPar.Madori3Comment)

                    .KeyName = "ImageDef" & suffix & "_12"
                    .SetString(cmtPar.Madori4Comment)

                    .KeyName = "ImageDef" & suffix & "_4"
                    .SetString(cmtPar.Photo1Comment)

                    .KeyName = "ImageDef" & suffix & "_5"
                    .SetString(cmtPar.Photo2Comment)

                    .KeyName = "ImageDef" & suffix & "_6"
                    .SetString(cmtPar.Photo3Comment)

                    .KeyName = "ImageDef" & suffix & "_7"
                    .SetString(cmtPar.Photo4Comment)

                    .KeyName = "ImageDef" & suffix & "_8"
                    .SetString(cmtPar.Photo5Comment)

                    .KeyName = "ImageDef" & suffix & "_13"
                    .SetString(cmtPar.Photo6Comment)

                    .KeyName = "ImageDef" & suffix & "_14"
                    .SetString(cmtPar.Photo7Comment)

                    .KeyName = "ImageDef" & suffix & "_15"
                    .SetString(cmtPar.Photo8Comment)

                    .KeyName = "ImageDef" & suffix & "_16"
                    .SetString(cmtPar.Photo9Comment)

                    .KeyName = "ImageDef" & suffix & "_17"
                    .SetString(cmtPar.Photo10Comment)

                    .KeyName = "ImageDef" & suffix & "_18"
                    .SetString(cmtPar.Photo11Comment)

                    .KeyName = "ImageDef" & suffix & "_19"
                    .SetString(cmtPar.Photo12Comment)

                    .KeyName = "ImageDef" & suffix & "_20"
                    .SetString(cmtPar.Photo13Comment)

                    .KeyName = "ImageDef" & suffix & "_21"
                    .SetString(cmtPar.Photo14Comment)

                    .KeyName = "ImageDef" & suffix & "_22"
                    .SetString(cmtPar.Photo15Comment)

                    .KeyName = "ImageDef" & suffix & "_23"
                    .SetString(cmtPar.Photo16Comment)

                    .KeyName = "ImageDef" & suffix & "_24"
                    .SetString(cmtPar.Photo17Comment)

                    .KeyName = "ImageDef" & suffix & "_25"
                    .SetString(cmtPar.Photo18Comment)

                    .KeyName = "ImageDef" & suffix & "_26"
                    .SetString(cmtPar.Photo19Comment)

                    .KeyName = "ImageDef" & suffix & "_27"
                    .SetString(cmtPar.Photo20Comment)

                    .KeyName = "ImageDef" & suffix & "_28"
                    .SetString(cmtPar.Photo21Comment)

                    cmtPar = Nothing
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Copies the comment column of rows 0 to 24 into the group's CommentParam by fixed row index,
    ''' relying on RestDataGrid's order. Rows 0 to 3 hold Madori1 to 4, and row 4+n holds
    ''' Photo(n+1), so row 9 is Photo6. A cell with no value gives Nothing for that member.
    ''' </summary>
    Private Sub Stock(idSyubetu As MEMBER_GROUP)
        Dim rowData As CommentParam = Me.GetSaveCommentParams(idSyubetu)

        Logger.LogWrite(Me.Name & ".Stock", Logger.MessageType.Debug)
        'Stack Editor Values to Collection 
        With Me.DataGridView1
            rowData.Madori1Comment = CType(.Rows(0).Cells("コメント").Value, String)
            rowData.Madori2Comment = CType(.Rows(1).Cells("コメント").Value, String)
            rowData.Madori3Comment = CType(.Rows(2).Cells("コメント").Value, String)
            rowData.Madori4Comment = CType(.Rows(3).Cells("コメント").Value, String)
            rowData.Photo1Comment = CType(.Rows(4).Cells("コメント").Value, String)
            rowData.Photo2Comment = CType(.Rows(5).Cells("コメント").Value, String)
            rowData.Photo3Comment = CType(.Rows(6).Cells("コメント").Value, String)
            rowData.Photo4Comment = CType(.Rows(7).Cells("コメント").Value, String)
            rowData.Photo5Comment = CType(.Rows(8).Cells("コメント").Value, String)
            rowData.Photo6Comment = CType(.Rows(9).Cells("コメント").Value, String)
            rowData.Photo7Comment = CType(.Rows(10).Cells("コメント").Value, String)
            rowData.Photo8Comment = CType(.Rows(11).Cells("コメント").Value, String)
            rowData.Photo9Comment = CType(.Rows(12).Cells("コメント").Value, String)
            rowData.Photo10Comment = CType(.Rows(13).Cells("コメント").Value, String)
            rowData.Photo11Comment = CType(.Rows(14).Cells("コメント").Value, String)
            rowData.Photo12Comment = CType(.Rows(15).Cells("コメント").Value, String)
            rowData.Photo13Comment = CType(.Rows(16).Cells("コメント").Value, String)
            rowData.Photo14Comment = CType(.Rows(17).Cells("コメント").Value, String)
            rowData.Photo15Comment = CType(.Rows(18).Cells("コメント").Value, String)
            rowData.Photo16Comment = CType(.Rows(19).Cells("コメント").Value, String)
            rowData.Photo17Comment = CType(.Rows(20).Cells("コメント").Value, String)
            rowData.Photo18Comment = CType(.Rows(21).Cells("コメント").Value, String)
            rowData.Photo19Comment = CType(.Rows(22).Cells("コメント").Value, String)
            rowData.Photo20Comment = CType(.Rows(23).Cells("コメント").Value, String)
            rowData.Photo21Comment = CType(.Rows(24).Cells("コメント").Value, String)
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the 25 labelled rows, then fills each comment cell from the group's CommentParam by
    ''' looking up the row's label text. Because the rows are reset first, the grid never keeps
    ''' comments from the previously shown group.
    ''' </summary>
    Private Sub Preset(Optional ByVal idSyubetu As MEMBER_GROUP = MEMBER_GROUP.Member_Kodate)
        Call Me.RestDataGrid()

        Dim rowData As CommentParam
        Dim row As Integer

        'Set data to Editor Components. 
        With Me.DataGridView1
            ' Looked up directly, without the SYUBETU0 fallback that GetSaveCommentParams applies.
            rowData = CType(Me.m_CommentParams("SYUBETU" & idSyubetu), CommentParam)
            '#637 id of labels values are same as Members.

            '#637Member name is 
            'Item1  間取1 
            'Item2  間取2 
            'Item3  間取3 
            'Item4  間取4 
            'Item5  写真1 
            'Item6  写真2 
            'Item7  写真3 
            'Item8  写真4 
            'Item9  写真5 
            'Item10 写真6 
            'Item11 写真7 
            'Item12 写真8 
            'Item13 写真9 
            'Item14 写真10
            'Item15 写真11
            'Item16 写真12
            'Item17 写真13
            'Item18 写真14
            'Item19 写真15
            'Item20 写真16
            'Item21 写真17
            'Item22 写真18
            'Item23 写真19
            'Item24 写真20
            'Item25 写真21以上

            For row = 0 To 24
                '#637 id of labels values are same as Members.

                .Rows(row).Cells("コメント").Value = Me.GetCommentData(CType(.Rows(row).Cells("画像").Value, String), rowData)
            Next row

        End With

    End Sub

    ''' <summary>
    ''' Maps a 画像 label produced by RestDataGrid to the matching member, and a label outside the 25
    ''' known ones yields String.Empty. Example: "写真21以上" returns Photo21Comment.
    ''' </summary>
    Private Function GetCommentData(strValue As String, par As CommentParam) As String
        Dim retValue As String = strValue

        Select Case retValue
            Case "間取1"
                Return par.Madori1Comment
            Case "間取2"
                Return par.Madori2Comment
            Case "間取3"
                Return par.Madori3Comment
            Case "間取4"
                Return par.Madori4Comment
            Case "写真1"
                Return par.Photo1Comment
            Case "写真2"
                Return par.Photo2Comment
            Case "写真3"
                Return par.Photo3Comment
            Case "写真4"
                Return par.Photo4Comment
            Case "写真5"
                Return par.Photo5Comment
            Case "写真6"
                Return par.Photo6Comment
            Case "写真7"
                Return par.Photo7Comment
            Case "写真8"
                Return par.Photo8Comment
            Case "写真9"
                Return par.Photo9Comment
            Case "写真10"
                Return par.Photo10Comment
            Case "写真11"
                Return par.Photo11Comment
            Case "写真12"
                Return par.Photo12Comment
            Case "写真13"
                Return par.Photo13Comment
            Case "写真14"
                Return par.Photo14Comment
            Case "写真15"
                Return par.Photo15Comment
            Case "写真16"
                Return par.Photo16Comment
            Case "写真17"
                Return par.Photo17Comment
            Case "写真18"
                Return par.Photo18Comment
            Case "写真19"
                Return par.Photo19Comment
            Case "写真20"
                Return par.Photo20Comment
            Case "写真21以上"
                Return par.Photo21Comment
        End Select

        Return String.Empty
    End Function

    ''' <summary>
    ''' Forces the grid to exactly 25 rows and writes each row's label together with an empty
    ''' comment.
    ''' </summary>
    Private Sub RestDataGrid()
        Dim str As String = String.Empty
        Dim ix As Integer

        'Set data to Editor Components. 
        With Me.DataGridView1
            .RowCount = 25

            For ix = 0 To 24
                ' Worked through: ix 2 gives 間取3, ix 4 gives 写真1 (4 minus 3), and ix 23 gives
                ' 写真20. Ix 24 is the catch-all 写真21以上 rather than 写真21.
                If ix >= 0 And ix <= 3 Then
                    str = "間取" & (ix + 1).ToString

                ElseIf ix = 24 Then
                    str = "写真21以上"
                Else
                    str = "写真" & (ix - 3).ToString
                End If

                .Rows(ix).Cells("画像").Value = str
                .Rows(ix).Cells("コメント").Value = ""
            Next ix
        End With

    End Sub


    ''' <summary>
    ''' Group whose comments the grid is showing. Stock writes to this group, so it may change only
    ''' after the grid has been stocked.
    ''' </summary>
    Private __SelectSyubetu As MEMBER_GROUP
    Private Property _SelectSyubetu() As MEMBER_GROUP
        Get
            Return Me.__SelectSyubetu
        End Get
        Set(value As MEMBER_GROUP)
            Me.__SelectSyubetu = value
        End Set
    End Property

    ''' <summary>
    ''' While True, radio-button changes recolour the buttons but skip the stock and reload. Read
    ''' sets it around its own selection of a button.
    ''' </summary>
    Private __chkEventSyubetuFlg As Boolean
    Private Property _chkEventSyubetuFlg() As Boolean
        Get
            Return Me.__chkEventSyubetuFlg
        End Get
        Set(value As Boolean)
            Me.__chkEventSyubetuFlg = value
        End Set
    End Property

    ''' <summary>
    ''' Shared handler for all five group buttons. It fires for the button being cleared as well as
    ''' for the one being checked, so the first test ignores the cleared one and the work runs once
    ''' per switch.
    ''' </summary>
    Private Sub rbMode1_CheckedChanged(sender As Object, e As EventArgs) Handles rbMode5.CheckedChanged, rbMode4.CheckedChanged, rbMode3.CheckedChanged, rbMode2.CheckedChanged, rbMode1.CheckedChanged
        Dim rbMode As RadioButton = CType(sender, RadioButton)
        Dim idSyubetu As MEMBER_GROUP
        Dim str As String

        If rbMode.Checked = False Then
            Return
        End If

        For i As Integer = 0 To 4
            ' Looks the buttons up by name in Panel1, so they must stay inside Panel1 and keep the
            ' names rbMode1 to rbMode5.
            Me.Panel1.Controls("rbMode" & (i + 1).ToString).BackColor = System.Drawing.SystemColors.Control
        Next

        ' Highlights the newly checked button with a fixed Win32 colour value; this runs even when
        ' the flag below is set.
        DirectCast(sender, RadioButton).BackColor = System.Drawing.ColorTranslator.FromWin32(12648447)

        If Me._chkEventSyubetuFlg Then
            Return
        End If
        ' Disabling the control blocks input while the grid is swapped. Stock must run before
        ' _SelectSyubetu changes, or the old group's edits would be stored under the new group.
        Me.Enabled = False

        'Stock current Syubetu data. 
        Me.Stock(Me._SelectSyubetu)

        ' The text is narrowed to half-width, so a full-width caption such as マンション still matches
        ' ﾏﾝｼｮﾝ. A caption that matches none of the cases leaves idSyubetu at its default zero
        ' value.
        str = StrConv(rbMode.Text, VbStrConv.Narrow)
        Select Case str
            Case "戸建"
                idSyubetu = MEMBER_GROUP.Member_Kodate
            Case "ﾏﾝｼｮﾝ"
                idSyubetu = MEMBER_GROUP.Member_Mansyon
            Case "土地"
                idSyubetu = MEMBER_GROUP.Member_Tochi
            Case "建全"
                idSyubetu = MEMBER_GROUP.Member_Tatezen
            Case "建一"
                idSyubetu = MEMBER_GROUP.Member_Tateichi
        End Select

        '選択中の種別を設定.
        Me._SelectSyubetu = idSyubetu
        ' Reloads the grid with the newly chosen group, which is also the group the next Stock
        ' will write to.
        Me.Preset(Me._SelectSyubetu)

        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Column 1 is the comment column. Starting an edit there paints every comment cell white and
    ''' the edited one red, so only one cell is marked at a time.
    ''' </summary>
    Private Sub DataGridView1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit
        Dim row As Integer = e.ColumnIndex
        Dim col As Integer = e.RowIndex

        If (e.ColumnIndex <> 1) Then                    ' コメント列以外の場合はなにもしない.
            Return
        End If

        'Disabled Color Red to White.
        For idx As Integer = 0 To Me.DataGridView1.Rows.Count - 1
            Me.DataGridView1.Item(1, idx).Style.BackColor = System.Drawing.Color.White
        Next
        '編集中である旨コメント列に色を付ける
        Me.DataGridView1.Item(1, e.RowIndex).Style.BackColor = System.Drawing.Color.Red
    End Sub

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Dim row As Integer = e.ColumnIndex
        Dim col As Integer = e.RowIndex

        ' RowIndex is -1 for the header row, which has no comment cell to colour, so double-clicks
        ' on the header are ignored.
        If (e.ColumnIndex <> 1) OrElse (e.RowIndex < 0) Then
            Return
        End If

        'Disabled Color Red to White.
        For idx As Integer = 0 To Me.DataGridView1.Rows.Count - 1
            Me.DataGridView1.Item(1, idx).Style.BackColor = System.Drawing.Color.White
        Next
        Me.DataGridView1.Item(1, e.RowIndex).Style.BackColor = System.Drawing.Color.Red '赤.
    End Sub

    ''' <summary>
    ''' Clears the red mark from every comment cell whenever any cell loses focus.
    ''' </summary>
    Private Sub DataGridView1_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellLeave
        For idx As Integer = 0 To Me.DataGridView1.Rows.Count - 1
            Me.DataGridView1.Item(1, idx).Style.BackColor = System.Drawing.Color.White
        Next
    End Sub

    ''' <summary>
    ''' The cell style is built after InitializeComponent because it copies DataGridView1's font,
    ''' and that control exists only once the designer code has run.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.m_CommentCellStyle = New DataGridViewCellStyle
        Me.m_CommentCellStyle.Font = New System.Drawing.Font(Me.DataGridView1.Font, FontStyle.Regular)

    End Sub

End Class
