' Declares lookups of a line's width, colour and style by section and item name; each lookup takes
' a default of the same type as its result.
Option Explicit On
<System.Runtime.InteropServices.Guid("4E2286ED-344B-417C-A4AA-31ABD9C2C986")>
Public Interface INSDisplaySettings

    'UICOMPLETED
    Function LineWidth(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineWidth As Short) As Short

    'UICOMPLETED
    Function LineColor(ByVal sSection As String, ByVal sItem As String, ByVal lDefaultColor As Integer) As Integer

    'UICOMPLETED
    Function LineStyle(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineStyle As enuLineStyle) As enuLineStyle

End Interface
