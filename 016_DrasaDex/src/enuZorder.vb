' Z-order layers from back at 0 to FrontFront at 3.
Imports System.Runtime.InteropServices

<Guid("E16AB4B6-143A-464F-B190-164F5A113A7B")>
Public Enum enuZOrder
    enuZOrderBack = 0
    enuZOrderMiddle
    enuZOrderFront
    enuZOrderFrontFront
End Enum
