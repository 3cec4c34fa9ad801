' Text alignment flags in which several names share 0, so horizontal and vertical choices combine;
' for example, Right Or Bottom is 10.
Imports System.Runtime.InteropServices

<Guid("930AB6E8-EFD1-46A7-8BB4-DABD526C7399")>
Public Enum enuTextAlign
    enuTextAlignLeft = 0
    enuTextAlignRight = 2
    enuTextAlignCenter = 6
    enuTextAlignTop = 0
    enuTextAlignBottom = 8
    enuTextAlignBaseLine = 24
    enuTextAlignNoUpdateCP = 0
    enuTextAlignUpdateCP = 1
End Enum
