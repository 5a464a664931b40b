' Stand-in for the IMAGEKIT7Lib imaging component (a Windows ActiveX/COM library that can't be had here),
' written from the project's calls. Arguments of AxImageKit's events (only the fields the project reads).
Imports System
Imports IMAGEKIT7Lib

Namespace AxIMAGEKIT7Lib

    Public Class _IImageKitEvents_SelEditFuncEvent
        Inherits EventArgs
        Public selFunction As SelEditFuncConstants
        Public Sub New(ByVal selFunction As SelEditFuncConstants)
            Me.selFunction = selFunction
        End Sub
    End Class

    Public Class _IImageKitEvents_KeyUpEvent
        Inherits EventArgs
        Public keyCode As Short
        Public Sub New(ByVal keyCode As Short)
            Me.keyCode = keyCode
        End Sub
    End Class

    Public Class _IImageKitEvents_GetDragDropFileNameEvent
        Inherits EventArgs
        Public fileName As String
        Public Sub New(ByVal fileName As String)
            Me.fileName = fileName
        End Sub
    End Class

    Public Class _IImageKitEvents_PanWindowEvent
        Inherits EventArgs
        Public show As Boolean
        Public Sub New(ByVal show As Boolean)
            Me.show = show
        End Sub
    End Class

    Public Class _IImageKitEvents_ProgressEvent
        Inherits EventArgs
        Public percent As Integer
        Public Sub New(ByVal percent As Integer)
            Me.percent = percent
        End Sub
    End Class

    Public Class _IImageKitEvents_SelEditObjEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_EditToolBarEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_ClickOnPanWindowEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_StartDispImageEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_EndDispImageEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_ScrollDispImageEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_StartLoadEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_EndLoadEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_StartPopUpMenuEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_StartSaveEvent
        Inherits EventArgs
    End Class
    Public Class _IImageKitEvents_EndSaveEvent
        Inherits EventArgs
    End Class

End Namespace
