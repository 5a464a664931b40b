' Decides for each image slot in gImageObj whether it is hidden (checked) or allowed, using
' checkboxes on this form, and saves or restores those choices in the INI section "SecretSet".
' SecretSet, Read and Write use the same lookup: the slot's group picks the checkbox, and for
' floor-plan and photo groups the slot's order number completes the control name. Read and Write
' use keys Set0, Set1 and so on, which are tied to slot positions. They therefore depend on
' gImageObj holding the same groups and order numbers when settings are saved and when they are
' loaded.
Partial Public Class ImageSecretSettingTool
    Implements IImageTool

    Protected Friend Property FileIndex As Long = 0
    Private _ownerForm As frmImageShow = Nothing

    Public Sub Apply() Implements IImageTool.Apply
        '適用
    End Sub

    ''' <summary>
    ''' 所属しているフォーム取得/設定
    ''' </summary>
    Public Property OwnerForm() As System.Windows.Forms.Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            ' DirectCast throws InvalidCastException unless the value is a frmImageShow or derived
            ' from it. Nothing is passed through.
            _ownerForm = DirectCast(value, frmImageShow)
        End Set
    End Property
    ''' <summary>
    ''' ツール名
    ''' </summary>
    Public ReadOnly Property ToolName() As String Implements IImageTool.ToolName
        Get
            Return "自動透かし設定"
        End Get
    End Property
    ''' <summary>
    ''' 秘匿設定　True:秘匿 False:許可
    ''' </summary>
    Public Function SecretSet(ByVal index As Long) As Boolean
        Dim groupData As DefineCommon.PICTMAST_GROUP = DefineCommon.PICTMAST_GROUP.pictMadori
        Dim orderNumber As Integer = 0

        ' Only the Genshi, Madori, Photo and Map groups have checkboxes. Every other group reaches
        ' the final Return False, so its images are allowed.
        groupData = DirectCast(gImageObj.Photo_GroupGet(index), DefineCommon.PICTMAST_GROUP)
        If groupData = DefineCommon.PICTMAST_GROUP.pictGenshi Then
            Return Me.chkGenshi.Checked
        ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictMadori Then
            orderNumber = gImageObj.Photo_OrderNumber(index)           '順序
            ' The control name is built from the order number, so order 3 looks up "chkMadori3".
            ' If no control has that name, Controls returns Nothing and reading Checked throws.
            Return DirectCast(Me.GroupBox2.Controls("chkMadori" & orderNumber), CheckBox).Checked
        ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictPhoto Then             '写真
            orderNumber = gImageObj.Photo_OrderNumber(index)           '順序
            ' Photo order numbers are capped at 21, so order 25 uses chkGazo21. All photos from 21
            ' upward share one setting.
            If orderNumber >= 21 Then orderNumber = 21
            Return DirectCast(Me.GroupBox3.Controls("chkGazo" & orderNumber), CheckBox).Checked
        ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictMap Then
            Return Me.chkMap.Checked
        End If

        Return False
    End Function



    Public Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Dim checkData As String = String.Empty
        Dim i As Integer = 0
        Dim orderNumber As Integer = 0
        Dim groupData As DefineCommon.PICTMAST_GROUP = DefineCommon.PICTMAST_GROUP.pictMadori

        With profile
            ' This section name must match the one Write uses.
            .ApplicationName = "SecretSet"            'セクション名

            ' The upper bound is inclusive, so ControlImageCount + 1 slots are visited.
            For i = 0 To gImageObj.ControlImageCount
                groupData = DirectCast(gImageObj.Photo_GroupGet(i), DefineCommon.PICTMAST_GROUP)
                ' Drawing and movie slots are skipped without reading their keys.
                If (groupData <> DefineCommon.PICTMAST_GROUP.pictZumen) And (groupData <> DefineCommon.PICTMAST_GROUP.pictMovie) Then
                    .KeyName = "Set" & i    'キー名[Set0,Set1～]

                    If groupData = DefineCommon.PICTMAST_GROUP.pictGenshi Then
                        ' A stored 0 clears the box and any other integer checks it.
                        Me.chkGenshi.Checked = DirectCast(IIf(.GetInteger(0) = 0, False, True), Boolean)
                    ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictMadori Then
                        orderNumber = gImageObj.Photo_OrderNumber(i)           '順序
                        ' If two slots share a group and order number, they map to one checkbox,
                        ' and the later slot's value wins.
                        DirectCast(Me.GroupBox2.Controls("chkMadori" & orderNumber), CheckBox).Checked = DirectCast(IIf(.GetInteger(0) = 0, False, True), Boolean)
                    ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictPhoto Then             '写真
                        orderNumber = gImageObj.Photo_OrderNumber(i)           '順序
                        If orderNumber >= 21 Then orderNumber = 21
                        ' Every photo slot with order 21 or more loads into chkGazo21, so the
                        ' highest-indexed such slot decides its final state.
                        DirectCast(Me.GroupBox3.Controls("chkGazo" & orderNumber), CheckBox).Checked = DirectCast(IIf(.GetInteger(0) = 0, False, True), Boolean)
                    ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictMap Then
                        Me.chkMap.Checked = DirectCast(IIf(.GetInteger(0) = 0, False, True), Boolean)
                    End If
                End If
            Next
        End With
    End Sub

    Public Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
        Dim checkData As Integer = 0

        Dim groupData As DefineCommon.PICTMAST_GROUP = DefineCommon.PICTMAST_GROUP.pictMadori
        Dim orderNumber As Integer = 0

        With profile
            .ApplicationName = "SecretSet"            'セクション名

            ' The loop variable is an Object, which is why CStr and CLng convert it below.
            For i As Object = 0 To gImageObj.ControlImageCount
                ' The key is set for every slot, but a value is written only for the four handled
                ' groups. Drawing and movie slots get nothing written.
                .KeyName = "Set" & CStr(i)    'キー名[Set0,Set1～]

                groupData = DirectCast(gImageObj.Photo_GroupGet(CLng(i)), DefineCommon.PICTMAST_GROUP)

                If groupData = DefineCommon.PICTMAST_GROUP.pictGenshi Then
                    ' The value is stored as "1" or "0", which Read's GetInteger turns back into
                    ' checked or cleared.
                    checkData = CInt(IIf(Me.chkGenshi.Checked, 1, 0))         '原紙
                    .SetString(checkData.ToString)
                ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictMadori Then
                    orderNumber = gImageObj.Photo_OrderNumber(CLng(i))           '順序
                    checkData = CInt(IIf(DirectCast(Me.GroupBox2.Controls("chkMadori" & orderNumber), CheckBox).Checked, 1, 0))     '間取り図
                    .SetString(checkData.ToString)
                ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictPhoto Then       '写真
                    orderNumber = gImageObj.Photo_OrderNumber(CLng(i))           '順序
                    ' Every photo with order 21 or more writes the same chkGazo21 state under its
                    ' own key.
                    If orderNumber >= 21 Then orderNumber = 21      '21以上の時は21固定
                    checkData = CInt(IIf(DirectCast(Me.GroupBox3.Controls("chkGazo" & orderNumber), CheckBox).Checked, 1, 0))     '写真
                    .SetString(checkData.ToString)
                ElseIf groupData = DefineCommon.PICTMAST_GROUP.pictMap Then     '地図
                    checkData = CInt(IIf(Me.chkMap.Checked, 1, 0))           '地図
                    .SetString(checkData.ToString)
                End If
            Next
        End With
    End Sub
End Class
