' Exit type filter in which enuAny is 0, the value a fresh variable holds.
Imports System.Runtime.InteropServices

<Guid("83EBDCA3-1722-498B-94D7-4EBC1D8FDD6D")>
Public Enum enuStrategyExitType
    enuAny = 0
    enuMechanical = 1
    enuNextPivotPoint = 2
End Enum
