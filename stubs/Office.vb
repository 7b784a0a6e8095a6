' Stand-in for the Office shared library (Microsoft.Office.Core): the enumerations that the
' customization sets on shapes. Excel cannot run here; see the README.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoLineDashStyle
        msoLineSolid = 1
        msoLineDash = 4
        msoLineDashDot = 5
    End Enum

    Public Enum MsoAutoShapeType
        msoShapeOval = 9
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

End Namespace
