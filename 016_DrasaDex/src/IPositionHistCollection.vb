' Declares the store of closed or historical position managers, addressed only by ID string. It
' mirrors the live position collection, with account filtering, symbol listing and sub-position
' views as Lists or arrays. It adds queries by underlyer that can be limited to positions from a
' start date on.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("DF18520C-CA6A-4B83-8113-A18E8C770773")> _
Public Interface IPositionHistCollection

    Sub ClearPositions()
    Sub RemovePosition(ByVal oPosition As IPositionManager)
    ''' <summary>
    ''' Only the ID form exists here, with no account-and-instrument overload as in the live
    ''' collection.
    ''' </summary>
    Function ContainsPosition(ByVal sID As String) As Boolean
    Function PositionsByAccount(ByVal sAccountName As String) As List(Of IPositionManager)
    Sub AddPosition(ByVal oPosition As IPositionManager)
    ''' <summary>
    ''' Fills four parallel ByRef arrays, so index i in each describes the same symbol.
    ''' </summary>
    Function GetSymbols(sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer 'added 4/16/18
    Default Property [Position](ByVal sID As String) As IPositionManager
    ReadOnly Property Positions() As List(Of IPositionManager)
    ReadOnly Property SubPositions() As List(Of IPosition)
    ReadOnly Property SubPositionsVB6() As IPosition()
    ReadOnly Property SubPositionsByAccount(ByVal sAccountName As String) As List(Of IPosition)
    ReadOnly Property SubPositionsByAccountVB6(ByVal sAccountName As String) As IPosition()
    ''' <summary>
    ''' This property has two overloads: this one with five key values, and one that also takes a
    ''' start date to narrow the result by date.
    ''' </summary>
    ReadOnly Property SubPositionsByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of IPosition)
    ReadOnly Property SubPositionsByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dStartDate As Date) As List(Of IPosition)
    ReadOnly Property NumPositions() As Integer
    ReadOnly Property NumPositionsByAccount(ByVal sAccountName As String) As Integer

End Interface
