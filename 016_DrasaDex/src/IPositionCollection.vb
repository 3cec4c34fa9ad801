' Declares the set of position managers for all accounts, each addressed either by account and
' instrument or by its ID string. Callers can filter by account, count active and pending
' positions, and list symbols through parallel ByRef arrays. Sub-position views flatten the
' managers into IPosition items, as Lists or as plain arrays for older callers.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("83902F65-5AC8-491A-B526-C800FBDC1B95")> _
Public Interface IPositionCollection

    Sub ClearPositions()
    ''' <summary>
    ''' Removal takes the manager object itself, not a key.
    ''' </summary>
    Sub RemovePosition(ByVal oPosition As IPositionManager)
    Function ContainsPosition(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    ''' <summary>
    ''' This overload matches by the ID string alone, which is the same key the second default
    ''' property uses.
    ''' </summary>
    Function ContainsPosition(ByVal sID As String) As Boolean
    Function PositionsByAccount(ByVal sAccountName As String) As List(Of IPositionManager)
    Sub AddPosition(ByVal oPosition As IPositionManager)
    Function NumActive(ByVal sAccountName As String) As Integer
    Function NumPending(ByVal sAccountName As String) As Integer
    Function GetSymbols(sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer 'added 4/16/18
    ''' <summary>
    ''' Two default properties overload on their parameter lists, so oPositions(acct, sym, ctry,
    ''' exch, typ) and oPositions(sID) both compile and pick the matching one.
    ''' </summary>
    Default Property Position(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IPositionManager
    Default Property [Position](ByVal sID As String) As IPositionManager
    ReadOnly Property Positions() As List(Of IPositionManager)
    ''' <summary>
    ''' Returns IPosition items, one level below the IPositionManager items that Positions returns.
    ''' </summary>
    ReadOnly Property SubPositions() As List(Of IPosition)
    ''' <summary>
    ''' The VB6 forms return arrays rather than Lists, for callers that need plain arrays.
    ''' </summary>
    ReadOnly Property SubPositionsVB6() As IPosition()
    ReadOnly Property SubPositionsByAccount(ByVal sAccountName As String) As List(Of IPosition)
    ReadOnly Property SubPositionsByAccountVB6(ByVal sAccountName As String) As IPosition()
    ReadOnly Property NumPositions() As Integer
    ReadOnly Property NumPositionsByAccount(ByVal sAccountName As String) As Integer

End Interface
