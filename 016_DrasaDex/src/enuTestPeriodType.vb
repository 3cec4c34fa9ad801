' Test period kinds, where floating is 0 and fixed follows implicitly as 1.
Imports System.Runtime.InteropServices

<Guid("ADD52646-2844-41BE-B5D1-8C5C94226B45")>
Public Enum enuTestPeriodType
    enuTestPeriodTypeFloating = 0
    enuTestPeriodTypeFixed
End Enum
