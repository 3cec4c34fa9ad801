' Three startup choices with implicit values 0, 1 and 2 in declared order.
Imports System.Runtime.InteropServices

<Guid("B9D70332-B862-4ECC-897D-01F8DE635045")>
Public Enum enuRTStartup
    enuAlways = 0
    enuRTProfile
    enuManual
End Enum
