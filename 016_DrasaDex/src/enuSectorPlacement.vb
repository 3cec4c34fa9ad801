' Three sector layout choices numbered implicitly 0, 1 and 2, so a fresh variable holds enuAuto.
Imports System.Runtime.InteropServices

<Guid("C3E9A02E-746F-4DB2-A9F9-2E4F31CD7CAC")>
Public Enum enuSectorPlacement
    enuAuto
    enuMaxRows
    enuMaxCols
End Enum
