' Saves and restores per-image automatic resize choices as checkboxes, keyed by each image's group
' and order number from the shared image object. Read loads the "ResizeSet" section into the
' checkboxes, Write saves them back as 0 or 1, and ResizeSet reports the setting for one image
' index. All three map an index to a checkbox the same way: chkGenshi, chkMap, chkMadori plus the
' order number in GroupBox2, or chkGazo plus the order number in GroupBox3. Apply does nothing.
Imports RL3.Windows.Forms
Imports ImageMaster.DefineCommon
Public Class ImageResizeSettingTool
    Implements IImageTool
    Protected Friend Property FileIndex As Long = 0

    Public Sub Apply() Implements IImageTool.Apply

    End Sub

    Private _ownerForm As frmImageShow = Nothing
    Public Property OwnerForm As System.Windows.Forms.Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            ' DirectCast throws InvalidCastException unless the value is a frmImageShow or
            ' Nothing.
            _ownerForm = DirectCast(value, frmImageShow)
        End Set
    End Property

    Public ReadOnly Property ToolName As System.String Implements IImageTool.ToolName
        Get
            Return "自動リサイズの設定"
        End Get
    End Property

    ''' <summary>
    ''' Groups not handled below, such as Zumen or Movie, return False. If no checkbox carries the
    ''' built name, the Controls lookup yields Nothing and reading Checked throws.
    ''' </summary>
    Public Function ResizeSet(ByVal index As Long) As Boolean
        Dim grp As PICTMAST_GROUP = PICTMAST_GROUP.pictMadori
        Dim orderNumber As Integer = 0
        grp = CType(DefineCommon.gImageObj.Photo_GroupGet(index), PICTMAST_GROUP)
        If grp = PICTMAST_GROUP.pictGenshi Then
            Return Me.chkGenshi.Checked
        ElseIf grp = PICTMAST_GROUP.pictMadori Then
            orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(index)
            Return DirectCast(Me.GroupBox2.Controls("chkMadori" & CStr(orderNumber)), CheckBox).Checked
        ElseIf grp = PICTMAST_GROUP.pictPhoto Then
            orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(index)
            ' Order numbers from 21 up share one checkbox, so order 25 reads chkGazo21.
            If orderNumber >= 21 Then orderNumber = 21
            Return DirectCast(Me.GroupBox3.Controls("chkGazo" & CStr(orderNumber)), CheckBox).Checked
        ElseIf grp = PICTMAST_GROUP.pictMap Then
            Return Me.chkMap.Checked
        End If
        Return False
    End Function
    Public Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Dim st As Integer = 0
        Dim grp As PICTMAST_GROUP = PICTMAST_GROUP.pictMadori
        Dim orderNumber As Integer = 0
        With profile
            .ApplicationName = "ResizeSet"
            ' The bound is inclusive, so indexes 0 through ControlImageCount are visited. Each key
            ' is built from the image index, not its order number.
            For st = 0 To CInt(DefineCommon.gImageObj.ControlImageCount)
                grp = CType(DefineCommon.gImageObj.Photo_GroupGet(st), PICTMAST_GROUP)
                If grp <> PICTMAST_GROUP.pictZumen And grp <> PICTMAST_GROUP.pictMovie Then
                    .KeyName = "ResSet" & CStr(st)
                    If grp = PICTMAST_GROUP.pictGenshi Then
                        Me.chkGenshi.Checked = CBool(IIf(.GetInteger(0) = 0, False, True))
                    ElseIf grp = PICTMAST_GROUP.pictMadori Then
                        orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(st)
                        ' Images with the same order number set the same checkbox, so the image
                        ' with the highest index wins.
                        DirectCast(Me.GroupBox2.Controls("chkMadori" & CStr(orderNumber)), CheckBox).Checked = CBool(IIf(.GetInteger(0) = 0, False, True))
                    ElseIf grp = PICTMAST_GROUP.pictPhoto Then
                        orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(st)
                        If orderNumber >= 21 Then orderNumber = 21
                        ' Every photo with order 21 or higher writes to chkGazo21, so the last
                        ' such image decides its state.
                        DirectCast(Me.GroupBox3.Controls("chkGazo" & CStr(orderNumber)), CheckBox).Checked = CBool(IIf(.GetInteger(0) = 0, False, True))
                    ElseIf grp = PICTMAST_GROUP.pictMap Then
                        Me.chkMap.Checked = CBool(IIf(.GetInteger(0) = 0, False, True))
                    End If
                End If
            Next
        End With
    End Sub

    Public Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
        Dim tmp As Integer = 0
        Dim st As Object
        Dim grp As PICTMAST_GROUP = PICTMAST_GROUP.pictMadori
        Dim orderNumber As Integer = 0
        With profile
            .ApplicationName = "ResizeSet"
            ' Because st is an Object, the loop runs late-bound and st is converted with CLng and
            ' CStr where it is used.
            For st = 0 To DefineCommon.gImageObj.ControlImageCount
                ' The key is chosen before the group test, so for groups with no matching branch
                ' nothing is written under it.
                .KeyName = "ResSet" & CStr(st)
                grp = CType(DefineCommon.gImageObj.Photo_GroupGet(CLng(st)), PICTMAST_GROUP)
                If grp = PICTMAST_GROUP.pictGenshi Then
                    ' The flag is stored as "1" or "0". Read treats any nonzero integer as
                    ' checked.
                    tmp = CInt(IIf(Me.chkGenshi.Checked = True, 1, 0))
                    .SetString(CStr(tmp))
                ElseIf grp = PICTMAST_GROUP.pictMadori Then
                    orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(CLng(st))
                    tmp = CInt(IIf(DirectCast(Me.GroupBox2.Controls("chkMadori" & CStr(orderNumber)), CheckBox).Checked = True, 1, 0))
                    .SetString(CStr(tmp))
                ElseIf grp = PICTMAST_GROUP.pictPhoto Then
                    orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(CLng(st))
                    If orderNumber >= 21 Then orderNumber = 21
                    ' The single chkGazo21 state is written under every image with order 21 or
                    ' higher.
                    tmp = CInt(IIf(DirectCast(Me.GroupBox3.Controls("chkGazo" & CStr(orderNumber)), CheckBox).Checked = True, 1, 0))
                    .SetString(CStr(tmp))
                ElseIf grp = PICTMAST_GROUP.pictMap Then
                    tmp = CInt(IIf(Me.chkMap.Checked = True, 1, 0))
                    .SetString(CStr(tmp))
                End If
            Next
        End With
    End Sub
End Class
