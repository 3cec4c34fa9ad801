' Unit kinds that start at 1, so Return follows as 2 and 0 names no member.
Imports System.Runtime.InteropServices

<Guid("9B52C293-DC7E-47BE-A709-AA7990594542")>
Public Enum enuUnitType
    enuUnitPrice = 1
    enuUnitReturn
End Enum
