' Pairs a compare field with a sort direction as one value.
Imports System.Runtime.InteropServices

<Guid("C5797751-7BC6-4ADD-9A0A-6D8820DBEF59")>
Public Structure typePortSimCompareField
    Public nField As enuPortSimCompareField
    Public bAscending As Boolean
End Structure
