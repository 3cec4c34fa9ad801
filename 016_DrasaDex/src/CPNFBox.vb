Option Explicit On

' One box of a point-and-figure chart (INSCalculations.PointAndFigureData).
<System.Runtime.InteropServices.Guid(CPNFBox_GUID)>
Public Class CPNFBox
End Class
