' Describes one symbol as nine strings plus its type, with the strings marshaled as COM BSTRs so
' the structure can cross to COM callers.
Imports System.Runtime.InteropServices

<Guid("C9D7977D-CA2D-4E28-92E3-DDF087A89FEA")>
Public Structure tSymbol
    <MarshalAs(UnmanagedType.BStr)> Public sSymbol As String
    <MarshalAs(UnmanagedType.BStr)> Public sDisplaySymbol As String
    <MarshalAs(UnmanagedType.BStr)> Public sCountry As String
    <MarshalAs(UnmanagedType.BStr)> Public sExchange As String
    ''' <summary>
    ''' Holds an enuSymbolType value; a zeroed structure has 0 here, which is not a member of that
    ''' enum.
    ''' </summary>
    Public nSymbolType As enuSymbolType
    <MarshalAs(UnmanagedType.BStr)> Public sName As String
    <MarshalAs(UnmanagedType.BStr)> Public sSector As String
    <MarshalAs(UnmanagedType.BStr)> Public sGroup As String
    <MarshalAs(UnmanagedType.BStr)> Public sSubGroup As String
    <MarshalAs(UnmanagedType.BStr)> Public sIndex As String
End Structure
