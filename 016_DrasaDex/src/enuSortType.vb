' Data kinds for sorting, numbered implicitly as Single 0, Integer 1 and String 2.
Imports System.Runtime.InteropServices

<Guid("27375EA0-1C3B-416B-A5CB-7564B61C3374")>
Public Enum enuSortType
    enuDataSingle
    enuDataInteger
    enuDataString
End Enum
