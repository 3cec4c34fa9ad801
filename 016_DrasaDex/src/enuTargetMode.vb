' Target mode choices, with enuNone 0 followed by Long 1, Short 2 and Auto 3.
Imports System.Runtime.InteropServices

<Guid("C6829015-658B-402C-AA13-4826A4545168")>
Public Enum enuTargetMode
    enuNone = 0
    enuLong
    enuShort
    enuAuto
End Enum
