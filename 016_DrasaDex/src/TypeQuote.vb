Option Explicit On

''' <summary>
''' Six Singles; TypeBarInfo writes and reads them in declaration order, four bytes each.
''' </summary>
<System.Runtime.InteropServices.Guid(TypeQuote_GUID)>
Public Structure TypeQuote
    Dim fOpen As Single
    Dim fHigh As Single
    Dim fLow As Single
    Dim fClose As Single
    Dim fVolume As Single
    Dim fOpenInt As Single
End Structure
