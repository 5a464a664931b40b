''' <summary>
''' Named tool contract: read and write an IniProfile, then Apply.
''' </summary>
Public Interface IImageTool
    Sub Read(ByVal profile As IniProfile)
    Sub Write(ByVal profile As IniProfile)
    Sub Apply()
    ReadOnly Property ToolName As String
End Interface
