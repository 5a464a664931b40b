' Stand-in for the IMAGEKIT7Lib imaging component (a Windows ActiveX/COM library that can't be had here),
' written from the project's calls. Enumerations: only the names the project uses. Names the code spells
' several ways for the same thing are aliases with the same value.
Namespace IMAGEKIT7Lib

    Public Enum DispModeConstants
        DisplayOffConst = 0
        dispModeNone = 0
        RESET = 0
        DisplayAllConst = 1
        imgShowWhole = 1
        AllPageScale = 1
        DisplayWidthConst = 2
        imgShowWidth = 2
        ' Zoom at DispScaleX/Y; 3 is what ImageSaveOptionTool passes where ImageStampTool passes LOADIMG.
        DisplayZoomConst = 3
        imgShowZoom = 3
        dispModePhysical = 3
        OriginalSize = 3
        LOADIMG = 3
        DisplayHeightConst = 4
        imgShowHeight = 4
    End Enum

    Public Enum JpegSubsampConstants
        subsamp411 = 0
        JPSAMP_411 = 0
        imkJpeg411 = 0
        JPEG_SUBSAMP_411 = 0
        subsamp422 = 1
        subsamp444 = 2
    End Enum

    Public Enum ImageKindConstants
        kindEmpty = 0
        kindTrueColor = 1
        ikTruecolor = 1
    End Enum

    Public Enum SaveFileConstants
        saveJpegStd = 0
        ikSaveDefault = 0
        saveJpegProgressive = 1
        ikSaveJpegProgressive = 1
        saveImageKit = 2
    End Enum

    Public Enum SaveFileExtConstants
        ikSaveExtDefault = 0
    End Enum

    Public Enum LoadFileConstants
        ikReadDefault = 0
        BMP_FILE = 1
    End Enum

    Public Enum UnitConstants
        UnitNoneConst = 0
        UnitPixelConst = 1
    End Enum

    Public Enum EditToolBarModeConstants
        EditToolBarHideConst = 0
        EditToolBarShowConst = 1
    End Enum

    Public Enum SelEditFuncConstants
        SELEDIT_NONE = 0
        SELEDIT_MOVE
        SELEDIT_ENLARGE
        SELEDIT_REDUCE
        SELEDIT_SETMOVE
        SELEDIT_ARRANGE
        SELEDIT_PENCILDRAW
        SELEDIT_LINE
        SELEDIT_FRMFILLRECTANGLECOLOR
        SELEDIT_ROTATION
        SELEDIT_FREEDRAW
        SELEDIT_TEXT
        SELEDIT_MARKER
        SELEDIT_COLOR
        SELEDIT_PARTDEL
        SELEDIT_PARTCOPY
        SELEDIT_PARTPASTE
        SELEDIT_OPENSELFILE
        SelEditStampConst
    End Enum

    Public Enum DeviceUnitModeConstants
        ikPrintDrawPixel = 0
    End Enum

    Public Enum PenModeConstants
        ikPenCopy = 13   ' R2_COPYPEN
    End Enum

    Public Enum PenStyleConstants
        ikPenSolid = 0   ' PS_SOLID
    End Enum

    Public Enum OutPutDeviceModeConstants
        ikDevicePixel = 0
    End Enum

End Namespace
