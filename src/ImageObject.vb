' Maps a flat image slot index to the 種類 and 表示順 pair stored in 画像マスタ rows and back. It also
' builds the folder and file paths under the application folder for each slot's picture, drawing,
' plan data or movie. Callers set the source-path properties and SymbolIndex first, because every
' path builder joins those fields and puts the symbol letter before the record number.
' Photo_GroupGet and Photo_OrderNumber feed the DataView row filters that read a slot's 公開 and
' 画像公開 flags, and SetPath uses those flags to pick the JPEG, HTML or MEMBER folder. The class also
' reads default flag strings from an INI file and renders its own property values as an UPDATE or
' INSERT statement.
Option Strict Off
Option Explicit On

Imports RL3.Windows.Forms

Public Class ImageObject


    ''' <summary>
    ''' Declared before m_APLSourcePath because field initializers run in declaration order, and
    ''' that initializer calls VBAddBackslash on this instance.
    ''' </summary>
    Dim m_shlw As SystemControl = New SystemControl

    'グローバル変数({1}コントロールへのパスを作成するのに必要なフォルダパス)

    Dim m_JPEGSourcePath As String
    ''' <summary>
    ''' These source folders are joined to m_APLSourcePath, and then to a slot folder and a file
    ''' name, with no separator added by the path builders, which is why each setter passes its
    ''' value through VBAddBackslash.
    ''' </summary>
    Dim m_DRAWSourcePath As String
    Dim m_HTMLSourcePath As String
    Dim m_ICONSourcePath As String
    Dim m_TEMPSourcePath As String
    Dim m_PLANSourcePath As String
    Dim m_MEMBERSourcePath As String

    ''' <summary>
    ''' Starts as the application folder from SystemProperty.AppPath, can be replaced through
    ''' APLSourcePath, and forms the first part of every built path.
    ''' </summary>
    Dim m_APLSourcePath As String = m_shlw.VBAddBackslash(SystemProperty.AppPath)


    'グローバル変数({2}オンラインオフラインのフォルダ分けに必要な変数)

    Dim m_SymbolIndex As Long = -1
    ''' <summary>
    ''' m_SymbolIndex starts at -1 and m_SymbolString starts empty, so file names carry no leading
    ''' letter until SymbolIndex is set.
    ''' </summary>
    Dim m_SymbolString As String = ""

    'ファイル数制御
    Dim C_MAXIMAGECOUNT As Long
    'グローバル定数

    Const m_Pict_Gensi As Integer = 0
    ''' <summary>
    ''' These kind codes are the 種類 values that Photo_GroupGet returns and that SymbolIndex and
    ''' ImageNumberName switch on; the constant above them is kind 0.
    ''' </summary>
    Const m_Pict_Madori As Integer = 1
    Const m_Pict_Photo As Integer = 2
    Const m_Pict_Zumen As Integer = 3
    Const m_Pict_Map As Integer = 4
    Const m_Pict_Movie As Integer = 5



    ''' <summary>
    ''' The eight Image* properties hold one 画像マスタ row's values, which ImageDataSQLString writes
    ''' into its SQL text.
    ''' </summary>
    Public Property ImageID() As Long           ' ID
        Get
            ImageID = _ImageID
        End Get
        Set(ByVal Value As Long)
            _ImageID = Value
        End Set
    End Property

    Public Property ImageNo() As Long           ' 物件番号
        Get
            ImageNo = _ImageNo
        End Get
        Set(ByVal Value As Long)
            _ImageNo = Value
        End Set
    End Property

    Public Property ImageSyurui() As Long       ' 種類
        Get
            ImageSyurui = _ImageSyurui
        End Get
        Set(ByVal Value As Long)
            _ImageSyurui = Value
        End Set
    End Property

    Public Property ImageOrder() As Long        ' 表示順
        Get
            ImageOrder = _ImageOrder
        End Get
        Set(ByVal Value As Long)
            _ImageOrder = Value
        End Set
    End Property

    Public Property ImageHpOpen() As Long       ' 公開
        Get
            ImageHpOpen = _ImageHpOpen
        End Get
        Set(ByVal Value As Long)
            _ImageHpOpen = Value
        End Set
    End Property

    Public Property ImageKaiin() As Long        ' 画像公開
        Get
            ImageKaiin = _ImageKaiin
        End Get
        Set(ByVal Value As Long)
            _ImageKaiin = Value
        End Set
    End Property

    Public Property ImageComment() As String    ' コメント
        Get
            ImageComment = _ImageComment
        End Get
        Set(ByVal Value As String)
            _ImageComment = Value
        End Set
    End Property

    Public Property ImageEasyComment() As String    ' 簡易コメント
        Get
            ImageEasyComment = _ImageEasyComment
        End Get
        Set(ByVal Value As String)
            _ImageEasyComment = Value
        End Set
    End Property


    Private _ImageID As Long
    Private _ImageNo As Long
    Private _ImageSyurui As Long
    Private _ImageOrder As Long
    Private _ImageHpOpen As Long
    Private _ImageKaiin As Long
    Private _ImageComment As String
    Private _ImageEasyComment As String
    Private m_DefaultEasyComment() As String


    ''' <summary>
    ''' The number of image slots; ReturnCodeNum treats any index at or above it as this value.
    ''' </summary>
    Private Const C_CONTROLIMAGECOUNT As Long = 28


    ''' <summary>
    ''' Finds the row whose 種類 and 表示順 match the slot index (index 5 filters 種類=2 AND 表示順=2) and
    ''' returns its ID, comments and flags through the ByRef parameters. Any nonzero 公開 becomes
    ''' True, and 画像公開 becomes 0 or 1. dv.Item(0) throws when no row matches, so ImageDataEOF should
    ''' report False for the same index beforehand. CInt throws if either flag column is empty.
    ''' </summary>
    Protected Friend Sub ReturnImageData(ByVal dtImage As DataTable, _
                                  ByVal index As Long, _
                                  ByRef nHpOpen As Boolean, _
                                  ByRef nMember As Long, ByRef comment As String, ByRef eazycomment As String, _
                                  ByRef id As Long)

        Dim Syurui As Long = 0
        Dim strSelect As String
        Dim Order As Long = 0


        Syurui = Photo_GroupGet(index)
        Order = Photo_OrderNumber(index)

        strSelect = String.Empty
        strSelect = "種類=" & Syurui & " AND 表示順=" & Order

        Using dv As DataView = New DataView(dtImage)
            dv.RowFilter = strSelect

            ' ID is read as text and converted to Long implicitly, which Option Strict Off allows.
            id = dv.Item(0)("ID").ToString
            If CInt(dv.Item(0)("公開").ToString & "") = 0 Then
                nHpOpen = False
            Else
                nHpOpen = True
            End If
            If CInt(dv.Item(0)("画像公開").ToString & "") = 0 Then
                nMember = 0
            Else
                nMember = 1
            End If
            comment = dv.Item(0)("コメント").ToString & ""
            eazycomment = dv.Item(0)("簡易コメント").ToString & ""
        End Using

    End Sub

    ''' <summary>
    ''' Returns True when no row in dtImage has the slot's 種類 and 表示順, using the same index mapping
    ''' as ReturnImageData.
    ''' </summary>
    Protected Friend Function ImageDataEOF(ByVal dtImage As DataTable, ByVal Number As Long) As Boolean
        '2008/08/22追加
        Dim Syurui As Long = 0
        Dim strSelect As String
        Dim Order As Long = 0

        Syurui = Photo_GroupGet(Number)
        Order = Photo_OrderNumber(Number)

        strSelect = String.Empty
        strSelect = "種類=" & Syurui & " AND 表示順=" & Order

        Using dv As DataView = New DataView(dtImage)
            dv.RowFilter = strSelect
            If dv.Count <> 0 Then
                Return False
            End If
            Return True
        End Using

    End Function

    ''' <summary>
    ''' Takes its flags from an MstImageInfo instead of a DataTable: only ImageMastHpOpen = 1 counts
    ''' as open, and ImageMastMember passes through unchanged. Its nClass and index parameters come
    ''' in the opposite order to ImagePath's and are swapped back in the call below. With no
    ''' declared return type, it returns Object.
    ''' </summary>
    Protected Friend Function ImagePathString(ByVal Number As Long, ByVal nClass As Long, ByVal index As Long, ByVal info As MstImageInfo)
        'パス名文字列作成2008/02/15


        Dim nHpOpen As Boolean = False
        Dim nMember As Long = 0

        With info
            If .ImageMastHpOpen = 1 Then
                nHpOpen = True
            Else
                nHpOpen = False
            End If
            nMember = .ImageMastMember

        End With

        Return ImagePath(Number, index, nClass, nHpOpen, nMember)

    End Function

    ''' <summary>
    ''' Looks up the slot's row the same way as ReturnImageData, turns 公開 into a Boolean and 画像公開
    ''' into 0 or 1, and hands them to ImagePath so SetPath can choose the folder. It needs a
    ''' matching row, as ReturnImageData does.
    ''' </summary>
    Protected Friend Function ImagePathEx(ByVal dtImage As DataTable, ByVal Number As Long, ByVal index As Long, ByVal nClass As Long) As Object
        Dim Syurui As Long = 0
        Dim strSelect As String
        Dim Order As Long = 0
        Dim nHpOpen As Boolean = False
        Dim nMember As Long = 0

        Syurui = Photo_GroupGet(index)
        Order = Photo_OrderNumber(index)

        strSelect = String.Empty
        strSelect = "種類=" & Syurui.ToString & " AND 表示順=" & Order.ToString & ""

        Using dv As DataView = New DataView(dtImage)
            dv.RowFilter = strSelect

            If CInt(dv.Item(0)("公開").ToString & "") = 0 Then
                nHpOpen = False
            Else
                nHpOpen = True
            End If
            If CInt(dv.Item(0)("画像公開").ToString & "") = 0 Then
                nMember = 0
            Else
                nMember = 1
            End If
        End Using

        Return ImagePath(Number, index, nClass, nHpOpen, nMember)

    End Function


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Declared without a type, so the constant 28 comes back boxed as Object.
    ''' </summary>
    Public ReadOnly Property ControlImageCount()
        Get
            Return C_CONTROLIMAGECOUNT
        End Get
    End Property

    Public WriteOnly Property APLSourcePath() As String
        Set(ByVal value As String)
            m_APLSourcePath = m_shlw.VBAddBackslash(value)
        End Set
    End Property

    ''' <summary>
    ''' C_MAXIMAGECOUNT is a writable field, not a constant; it holds 0 until this setter runs.
    ''' </summary>
    Property MaxImageCount() As Long
        Get
            Return C_MAXIMAGECOUNT
        End Get
        Set(ByVal Value As Long)
            C_MAXIMAGECOUNT = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting a kind code also sets the letter that PlanName, DrawName, ImageName, MakeMoviePath
    ''' and MovieName put before the record number. Kind 5 and any unknown value give no letter,
    ''' while m_SymbolIndex still keeps the raw value.
    ''' </summary>
    Property SymbolIndex() As Integer
        Get
            Return m_SymbolIndex
        End Get
        Set(ByVal value As Integer)
            'シンボル文字設定

            m_SymbolIndex = value

            Select Case value
                Case m_Pict_Gensi
                    '原紙
                    m_SymbolString = "k"
                Case m_Pict_Madori
                    '間取
                    m_SymbolString = "m"
                Case m_Pict_Photo
                    '写真
                    m_SymbolString = "t"
                Case m_Pict_Zumen
                    '図面
                    m_SymbolString = "z"
                Case m_Pict_Map
                    '地図
                    m_SymbolString = "i"
                Case Else
                    m_SymbolString = ""
            End Select
        End Set
    End Property


    Public Property PLANSourcePath() As String
        Get
            Return m_PLANSourcePath
        End Get
        Set(ByVal Value As String)
            m_PLANSourcePath = m_shlw.VBAddBackslash(Value)
        End Set
    End Property


    Public Property DRAWSourcePath() As String
        Get
            Return m_DRAWSourcePath
        End Get
        Set(ByVal Value As String)
            m_DRAWSourcePath = m_shlw.VBAddBackslash(Value)
        End Set
    End Property


    Public Property JPEGSourcePath() As String
        Get
            Return m_JPEGSourcePath
        End Get
        Set(ByVal Value As String)
            m_JPEGSourcePath = m_shlw.VBAddBackslash(Value)
        End Set
    End Property


    Public Property HTMLSourcePath() As String
        Get
            Return m_HTMLSourcePath
        End Get
        Set(ByVal Value As String)
            m_HTMLSourcePath = m_shlw.VBAddBackslash(Value)
        End Set
    End Property

    '画像会員フォルダ
    Public Property MEMBERSourcePath() As String
        Get
            Return m_MEMBERSourcePath
        End Get
        Set(ByVal Value As String)
            m_MEMBERSourcePath = m_shlw.VBAddBackslash(Value)
        End Set
    End Property

    Public Property ICONSourcePath() As String
        Get
            Return m_ICONSourcePath
        End Get
        Set(ByVal Value As String)
            m_ICONSourcePath = m_shlw.VBAddBackslash(Value)
        End Set
    End Property


    Public Property TEMPSourcePath() As String
        Get
            Return m_TEMPSourcePath
        End Get
        Set(ByVal Value As String)
            m_TEMPSourcePath = m_shlw.VBAddBackslash(Value)
        End Set
    End Property


    ''' <summary>
    ''' Reads the HpOpen and Member flag strings from the Default section of systemfile. MADORI_ID
    ''' reads the Drawing keys and PHOTO_ID the Image keys, passing GetString a string of 4 or 21
    ''' zeros. Any other mode leaves both strings untouched but still returns True; only an
    ''' exception gives False.
    ''' </summary>
    Public Function ReadDefaultOpen(ByVal systemfile As String, ByVal intMode As DefineCommon.SELECT_MODE, _
                                    ByRef HpOpen As String, ByRef Member As String) As Boolean


        Try
            Using objIniProfile As IniProfile = New IniProfile(systemfile)
                With objIniProfile
                    .ApplicationName = "Default"
                    If intMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                        .KeyName = "Default_DrawingHP"
                        HpOpen = .GetString("0000")
                        .KeyName = "Default_DrawingKaiin"
                        Member = .GetString("0000")
                    ElseIf intMode = DefineCommon.SELECT_MODE.PHOTO_ID Then
                        .KeyName = "Default_ImageHP"
                        HpOpen = .GetString("000000000000000000000")
                        .KeyName = "Default_ImageKaiin"
                        Member = .GetString("000000000000000000000")
                    End If

                End With
            End Using

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Picks one character of a flag string. The slot index is clamped to 28 at or above
    ''' C_CONTROLIMAGECOUNT, turned into its 表示順, and used as a 1-based Mid position: index 5 gives
    ''' order 2, the second character, and index 28 gives 28 - 7 = 21. A position past the end
    ''' yields an empty string, but a position below 1, as any negative index produces, makes Mid
    ''' throw and the result is -1.
    ''' </summary>
    Function ReturnCodeNum(ByVal code As String, ByVal index As Long) As String
        Dim icode As Integer = index
        Dim strCode As String
        Dim rtn As String = String.Empty

        If index >= C_CONTROLIMAGECOUNT Then
            icode = 28
        End If

        icode = Photo_OrderNumber(icode)

        Try
            rtn = Microsoft.VisualBasic.Mid(code, icode, 1)
            strCode = rtn
        Catch ex As Exception
            strCode = "-1"
        End Try

        Return strCode

    End Function

    '2008/02/10
    Protected Friend Function ImageDataSQLString(ByVal blnInSert As Boolean) As String
        ' False builds an UPDATE of every column keyed on ImageID; True builds an INSERT that
        ' leaves ID out. Numbers are joined as they are, and single quotes in both comments are
        ' doubled so they stay inside their SQL string literals: It's becomes 'It''s'.
        Dim sb As New System.Text.StringBuilder

        If blnInSert = False Then
            sb.AppendLine("UPDATE 画像マスタ ")
            sb.AppendLine("SET")
            sb.AppendLine("  ID = " & _ImageID & ", ")
            sb.AppendLine("  物件番号 = " & _ImageNo & ", ")
            sb.AppendLine("  種類 = " & _ImageSyurui & ", ")
            sb.AppendLine("  表示順 = " & _ImageOrder & ", ")
            sb.AppendLine("  公開 = " & _ImageHpOpen & ", ")
            sb.AppendLine("  画像公開 = " & _ImageKaiin & ", ")
            sb.AppendLine("  コメント = '" & Replace(_ImageComment, "'", "''") & "', ")
            sb.AppendLine("  簡易コメント = '" & Replace(_ImageEasyComment, "'", "''") & "'")
            sb.AppendLine("WHERE")
            sb.AppendLine("  ID = " & _ImageID & "")
        Else
            sb.AppendLine("INSERT INTO 画像マスタ ")
            sb.AppendLine("  (物件番号, 種類, 表示順, 公開, 画像公開, コメント, 簡易コメント)")
            sb.AppendLine("VALUES")
            sb.AppendLine("  (" & _ImageNo & ", ")
            sb.AppendLine("  " & _ImageSyurui & ", ")
            sb.AppendLine("  " & _ImageOrder & ", ")
            sb.AppendLine("  " & _ImageHpOpen & ", ")
            sb.AppendLine("  " & _ImageKaiin & ", ")
            sb.AppendLine("  '" & Replace(_ImageComment, "'", "''") & "', ")
            sb.AppendLine("  '" & Replace(_ImageEasyComment, "'", "''") & "')")
        End If

        Return sb.ToString

    End Function

    'キャリッジリターン、ラインフィードを削除する
    Private Sub ControlText_Replace(ByRef str As String)
        ' CR and LF are removed in separate passes, so CRLF pairs, lone CRs and lone LFs all
        ' disappear.
        str = Replace(str, vbCr, "")
        str = Replace(str, vbLf, "")
    End Sub

    '現在表示しているものがどのタイプに属しているか
    Protected Friend Function Photo_GroupGet(ByVal nIndex As Long) As Integer

        ' Slot 0 gives kind 0, slots 1-2 and 11-12 give 1, slot 3 gives 3, slot 9 gives 4 and slot
        ' 10 gives 5. Slots 4-8, slots 13 and above, and negative indexes all fall to kind 2.
        Select Case nIndex
            Case 0 '原紙
                Return 0
            Case 3 '図面
                Return 3
            Case 9 '地図
                Return 4
            Case 10 'Movie
                Return 5
            Case 1, 2, 11, 12 '間取
                Return 1
            Case Else '写真
                Return 2
        End Select

    End Function
    '表示順番号について
    Protected Friend Function Photo_OrderNumber(ByVal nIndex As Long) As Integer

        ' Gives the slot's 1-based position within its kind. Single-slot kinds (slots 0, 3, 9, 10)
        ' are order 1, slots 11 and 12 follow 1 and 2 as orders 3 and 4, slots 4-8 are orders 1-5,
        ' and slots from 13 continue at 6 (13 - 7 = 6, 27 - 7 = 20).
        Select Case nIndex
            Case 0 '原紙
                Return 1
            Case 1, 2 '間取
                Return nIndex
            Case 11, 12 '間取
                Return nIndex - 8
            Case 3 '図面
                Return 1
            Case 4 To 8
                Return nIndex - 3
            Case 9 '地図
                Return 1
            Case 10 'Movie
                Return 1
            Case Else '写真
                Return nIndex - 7
        End Select

    End Function

    '写真管理フォルダのフォルダ名を返す 2007/01/21
    Protected Friend Function SrchPictureFolder(ByVal intKokai As Integer, ByVal lngOrder As Long) As Long

        ' Reverses Photo_GroupGet and Photo_OrderNumber, turning a 種類 and 表示順 back into a slot
        ' index. For example, kind 1 order 3 gives 3 + 8 = 11, kind 2 order 2 gives 5, and kind 2
        ' order 6 gives 13. An unknown kind returns 0, the same as kind 0.
        Dim lngFolder As Long = 0

        Select Case intKokai
            Case 0 '原紙
                lngFolder = 0

            Case 1 '間取 
                If lngOrder = 1 Or lngOrder = 2 Then
                    lngFolder = lngOrder
                Else
                    lngFolder = lngOrder + 8
                End If

            Case 2 '写真 
                If lngOrder >= 1 And lngOrder <= 5 Then
                    lngFolder = lngOrder + 3
                Else
                    lngFolder = lngOrder + 7
                End If

            Case 4 '地図
                lngFolder = 9

            Case 5 '動画
                lngFolder = 10

            Case 3 '図面
                lngFolder = 3

        End Select

        Return lngFolder

    End Function


    'フォルダパスを返す(写真)
    Protected Friend Function PhotoFolderPath(ByVal Number As Long, ByVal Index As Long, ByVal nClass As Long, ByVal Up As Boolean, ByVal Member As Long) As String
        Dim strFolder As String = ""
        Dim strSourcePath As String

        strSourcePath = m_JPEGSourcePath

        ' Slots 0, 3 and 9 stay in the JPEG folder, and slot 10 uses folder a under SetPath's
        ' choice. Any other slot uses SetPath's folder plus its index, so slot 5 with nClass 0, Up
        ' True and Member 0 gives the application folder, the HTML folder, then 5.
        Select Case Index
            Case 0, 3, 9
            Case 10
                strFolder = "a"
                strSourcePath = SetPath(nClass, Up, Member)
            Case Else
                strSourcePath = SetPath(nClass, Up, Member)
        End Select

        PhotoFolderPath = m_APLSourcePath & strSourcePath & IIf(strFolder = "", CStr(Index), strFolder)

    End Function


    'ファイル名を返す(pdata)
    Protected Friend Function PlanName(ByVal Number As Long, ByVal Index As Long) As String

        ' For example, symbol m, Number 120 and Index 2 give m120p2.zch.
        PlanName = m_SymbolString & Number & "p" & Index & ".zch"

    End Function


    'フォルダ名を返す(pdata)
    Protected Friend Function PlanPath(ByVal Number As Long, ByVal Index As Long) As String

        ' Plan data sits in a subfolder named by the index under the PLAN folder, such as PLAN
        ' folder, then 2\m120p2.zch.
        PlanPath = m_APLSourcePath & m_PLANSourcePath & Index & "\" & PlanName(Number, Index)

    End Function


    'ファイル名を返す(図面)
    Protected Friend Function DrawName(ByVal Number As Long) As String

        ' The drawing is always slot 3, so p3 is fixed; DrawPath puts it straight in the DRAW
        ' folder with no index subfolder.
        DrawName = m_SymbolString & Number & "p3.txt"

    End Function

    'フォルダ名を返す(pdata)
    Protected Friend Function PlanFolderPath(ByVal Number As Long, ByVal Index As Long) As String

        PlanFolderPath = m_APLSourcePath & m_PLANSourcePath & Index

    End Function

    'フォルダパスを返す(図面)
    Protected Friend Function DrawPath(ByVal Number As Long) As String

        DrawPath = m_APLSourcePath & m_DRAWSourcePath & DrawName(Number)

    End Function


    'ファイル名を返す(写真)
    Protected Friend Function ImageName(ByVal Number As Long, ByVal Index As Long) As String

        ' For example, symbol t, Number 120 and Index 5 give t120p5.jpg, whichever source folder
        ' ImagePath picks.
        ImageName = m_SymbolString & Number & "p" & Index & ".jpg"

    End Function

    'フォルダパスを返す(写真)
    Protected Friend Function ImagePath(ByVal Number As Long, ByVal Index As Long, ByVal nClass As Long, ByVal Up As Boolean, ByVal Member As Long) As String

        Dim strSourcePath As String
        strSourcePath = m_JPEGSourcePath

        ' Slots 0, 3 and 9 always use the JPEG folder. Every other slot, slot 10 included, goes
        ' through SetPath, so a slot with nClass 0 and Up True lands in the HTML or MEMBER folder.
        ' The result is the application folder, then the source folder, the index subfolder and
        ' ImageName.
        Select Case Index
            Case 0, 3, 9
            Case Else
                strSourcePath = SetPath(nClass, Up, Member)
        End Select

        ImagePath = m_APLSourcePath & strSourcePath & Index & "\" & ImageName(Number, Index)

    End Function

    Friend Shared Function ImageNumberName(ByVal nSyu As Long, ByVal nOrder As Long) As String
        'コントロール名を返す(写真)

        Dim strReturn As String = String.Empty

        ' Only kinds 1 and 2 get the order appended (kind 2, order 3 gives 写真3), and an unknown
        ' kind gives an empty string. Being Shared is possible because it reads only constants.
        Select Case nSyu
            Case m_Pict_Gensi '原紙
                strReturn = "原紙"
            Case m_Pict_Madori '間取
                strReturn = "間取" & nOrder
            Case m_Pict_Photo '写真
                strReturn = "写真" & nOrder
            Case m_Pict_Zumen '図面
                strReturn = "図面"
            Case m_Pict_Map '地図
                strReturn = "地図"
            Case m_Pict_Movie '動画
                strReturn = "動画"
        End Select

        Return strReturn

    End Function

    Protected Friend Function MakeMoviePath(ByVal SourceFile As String, ByVal Number As Long, ByVal nClass As Long, ByVal Up As Boolean, ByVal Member As Long) As String
        Dim strSourcePath As String
        Dim strExtension As String

        ' Always goes through SetPath into folder a, naming the file with the symbol, Number and
        ' pa plus SourceFile's extension in lower case, so MovieName's wildcard search can find it
        ' whatever the extension.
        strSourcePath = SetPath(nClass, Up, Member)

        strExtension = m_shlw.VBFindExtension(SourceFile, True)

        MakeMoviePath = m_APLSourcePath & strSourcePath & "a\" & m_SymbolString & Number & "pa" & LCase(strExtension)

    End Function


    Protected Friend Function MovieName(ByVal Number As Long, ByVal nClass As Long, ByVal Up As Boolean, ByVal Member As Long) As String
        'パス取得

        Dim strSourcePath As String
        'FindFirst使用のため 2008/07/25
        Dim clsFile As FileOperation

        ' Folder a is searched for the symbol, Number and pa with any extension, because
        ' MakeMoviePath keeps the source file's extension; the result is whatever
        ' FileOperation.Find returns.
        strSourcePath = SetPath(nClass, Up, Member)
        clsFile = New FileOperation

        With clsFile
            'パスとファイル名を格納
            .filepath = m_APLSourcePath & strSourcePath & "a\" & m_SymbolString & Number & "pa.*"

            'ファイルを検索する
            MovieName = .Find
        End With

    End Function

    ''' <summary>
    ''' Returns the file's last write time as yyyy/MM/dd HH:mm:ss. Slot 10 builds no path, so it
    ''' returns an empty string, as a missing file does; any error jumps through On Error to the
    ''' return with whatever strDate held.
    ''' </summary>
    Protected Friend Function GetUpdateTime(ByVal Number As Long, ByVal Index As Long, ByVal nClass As Long, ByVal Up As Boolean, ByVal Member As Long) As String
        'パスから更新日時を取得する関数追加2010/02/09
        Dim strPath As String = String.Empty
        Dim datLastUpdate As Date
        Dim strDate As String = ""

        If Index = 3 Then
            strPath = DrawPath(Number)
        ElseIf Index <> 10 Then
            strPath = ImagePath(Number, Index, nClass, Up, Member)
        End If

        On Error GoTo L0
        If strPath <> "" Then
            If System.IO.File.Exists(strPath) Then
                datLastUpdate = System.IO.File.GetLastWriteTime(strPath)
                strDate = Format(datLastUpdate, "yyyy/MM/dd HH:mm:ss")
            End If
        End If
L0:
        Return strDate
    End Function

    ''' <summary>
    ''' Returns True when the slot's file is missing and False when it exists; slot 3 checks the
    ''' drawing. Slot 10 leaves the path empty, which File.Exists reports as missing, so slot 10
    ''' always gives True.
    ''' </summary>
    Protected Friend Function Check(ByVal Number As Long, ByVal Index As Long, ByVal nClass As Long, ByVal Up As Boolean, ByVal Member As Long) As Boolean
        'ファイル存在チェック 2008/01/20
        Dim strPath As String = String.Empty

        If Index = 3 Then
            strPath = DrawPath(Number)
        ElseIf Index <> 10 Then
            strPath = ImagePath(Number, Index, nClass, Up, Member)
        End If
        'ファイル存在チェック処理 ここから
        If System.IO.File.Exists(strPath) = False Then
            Return (True)
        End If
        'ファイル存在チェック処理 ここまで

        Check = False
        Exit Function

    End Function


    ''' <summary>
    ''' Only nClass 0 with Up True moves away from the JPEG folder: Member 0 picks the HTML folder
    ''' and any other value the MEMBER folder. With no declared return type, callers receive Object,
    ''' which becomes a String when joined.
    ''' </summary>
    Private Function SetPath(ByVal nClass As Long, ByVal Up As Boolean, ByVal Member As Long)

        If nClass = 0 And Up = True Then
            If Member = 0 Then
                Return m_HTMLSourcePath
            Else
                Return m_MEMBERSourcePath
            End If
        Else
            Return m_JPEGSourcePath
        End If

    End Function

End Class
