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

    ' The class a symbols database writes ("G" a group of the database, "U" a user's group, "E" an ETF, "O" optionable;
    ' letters may be combined), as flags.
    Public Shared Function SymbolClassEnum(ByVal sClass As String) As enuSymbolClass
        Dim nClass As enuSymbolClass = enuSymbolClass.enuDefault
        For Each c As Char In If(sClass, "").ToUpperInvariant
            Select Case c
                Case "G"c : nClass = nClass Or enuSymbolClass.enuGroup
                Case "U"c : nClass = nClass Or enuSymbolClass.enuUserGroup
                Case "E"c : nClass = nClass Or enuSymbolClass.enuETF
                Case "O"c : nClass = nClass Or enuSymbolClass.enuOptionable
            End Select
        Next
        Return nClass
    End Function
End Structure
