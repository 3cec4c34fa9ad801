' Selects which set of symbols a scan covers, with values fixed at 0 through 4.
Imports System.Runtime.InteropServices

<Guid("5B2CEB20-D22A-43D5-8371-53FD104B558B")>
Public Enum enuScanList
    enuScanListAll = 0
    enuScanListCurrent = 1
    enuScanListMySymbols = 2
    enuScanListSpecific = 3
    enuScanListFocusList = 4
End Enum
