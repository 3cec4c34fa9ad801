' Names four priority levels as the fixed Integers 0 through 3, with High first.
Imports System.Runtime.InteropServices

<Guid("2C28740C-564E-4CA4-91F4-27B39EE89D89")>
Public Enum enuPriority
    enuPriorityHigh = 0
    enuPriorityNormal = 1
    enuPriorityLow = 2
    enuPrioritySystem = 3
End Enum
