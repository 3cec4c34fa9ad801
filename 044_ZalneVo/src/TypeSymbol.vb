Option Explicit On

Imports DrasaDex

' A symbol as the lists and the symbols database hold it.
Public Structure TypeSymbol
    Public sSymbol As String
    Public sCountry As String
    Public sExchange As String
    Public nType As enuSymbolType
    Public nClass As enuSymbolClass
    Public sSector As String
    Public sGroup As String
    Public sSubGroup As String

    Public Sub FromOTSymbol(ByVal tSymbol As tSymbol)
        sSymbol = tSymbol.sSymbol
        sCountry = tSymbol.sCountry
        sExchange = tSymbol.sExchange
        nType = tSymbol.nSymbolType
        sSector = tSymbol.sSector
        sGroup = tSymbol.sGroup
        sSubGroup = tSymbol.sSubGroup
    End Sub
End Structure
