Option Explicit On

' One column of a point-and-figure chart (INSCalculations.PointAndFigureData).
<System.Runtime.InteropServices.Guid(CPNFColumn_GUID)>
Public Class CPNFColumn
End Class
