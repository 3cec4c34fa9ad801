' Notification priority levels numbered implicitly 0 to 3, so enuHighest2 is 2 and enuHighest1 is
' 3.
Imports System.Runtime.InteropServices

<Guid("1A3399AC-412F-4846-B6E0-AB0E5F3E3AC9")>
Public Enum enumNotifyPriority
    enuLowest = 0
    enuMedium
    enuHighest2
    enuHighest1
End Enum
