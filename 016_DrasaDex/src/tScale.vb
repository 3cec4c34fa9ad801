' An origin point and a size, each held as a Single, in a value type that is copied on assignment.
Imports System.Runtime.InteropServices

<Guid("578F47E9-1777-4378-A897-79B4E2A6867D")>
Public Structure tScale
    Public fOriginX As Single
    Public fOriginY As Single
    Public fWidth As Single
    Public fHeight As Single
End Structure
