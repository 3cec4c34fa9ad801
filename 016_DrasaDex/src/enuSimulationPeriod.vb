' Test period choices 0 to 3, where enuBoth is a value of its own and not a combination.
Imports System.Runtime.InteropServices

<Guid("4E3D1616-6753-4E90-BD4B-2BD6A9050912")>
Public Enum enuSimulationPeriod
    enuBackTest = 0
    enuForwardTest = 1
    enuBoth = 2
    enuDateRange = 3
End Enum
