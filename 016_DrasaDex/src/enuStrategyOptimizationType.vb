' Optimization filter in which enuAny at 0 stands apart from the two specific kinds.
Imports System.Runtime.InteropServices

<Guid("624E0644-CC3A-4FD7-82CD-C76A6B6B7D93")>
Public Enum enuStrategyOptimizationType
    enuAny = 0
    enuNonOptimized = 1
    enuOptimized = 2
End Enum
