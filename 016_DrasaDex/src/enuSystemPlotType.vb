' Plot choices that start with None at -1; Both is 2, not Full Or Annotation, which gives 1.
Imports System.Runtime.InteropServices

<Guid("A81F7B37-14BC-4745-B58F-3A99900627B0")>
Public Enum enuSystemPlotType
    enuSystemPlotTypeNone = -1
    enuSystemPlotTypeFull
    enuSystemPlotTypeAnnotation
    enuSystemPlotTypeBoth
End Enum
