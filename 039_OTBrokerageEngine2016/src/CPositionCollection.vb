Imports DrasaDex

' The open positions of a paper client, one position manager per account and underlyer (CPaperClient).
Public Class CPositionCollection
	Implements IPositionCollection

	''' <summary>
	''' Managers are kept in the order they were added; AddPosition does not check for duplicates,
	''' so a key can appear twice, and lookups return the first match.
	''' </summary>
	Private ReadOnly moManagers As New List(Of IPositionManager)

	''' <summary>
	''' Compares case-insensitively and treats Nothing as empty: Same(Nothing, "") is True, and so
	''' is Same("abc", "ABC").
	''' </summary>
	Private Shared Function Same(a As String, b As String) As Boolean
		Return String.Compare(If(a, ""), If(b, ""), True) = 0
	End Function

	Public Sub ClearPositions() Implements IPositionCollection.ClearPositions
		moManagers.Clear()
	End Sub

	Public Sub RemovePosition(ByVal oPosition As IPositionManager) Implements IPositionCollection.RemovePosition
		' Removes only the first occurrence of the manager; a manager not in the list is ignored.
		moManagers.Remove(oPosition)
	End Sub

	Public Sub AddPosition(ByVal oPosition As IPositionManager) Implements IPositionCollection.AddPosition
		moManagers.Add(oPosition)
	End Sub

	Public Function ContainsPosition(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IPositionCollection.ContainsPosition
		Return Position(sAccountName, sSymbol, sCountry, sExchange, nSymbolType) IsNot Nothing
	End Function

	Public Function PositionsByAccount(ByVal sAccountName As String) As List(Of IPositionManager) Implements IPositionCollection.PositionsByAccount
		' Returns a new list, so callers may add to or remove from the collection while they loop
		' over the result.
		Return moManagers.Where(Function(m) Same(m.AccountName, sAccountName)).ToList()
	End Function

	Public Default Property Position(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IPositionManager Implements IPositionCollection.Position
		Get
			' All four strings are compared with Same and the type must be equal; the first match
			' wins, and Nothing is returned when there is none.
			Return moManagers.FirstOrDefault(Function(m) Same(m.AccountName, sAccountName) AndAlso Same(m.Symbol, sSymbol) AndAlso Same(m.Country, sCountry) AndAlso Same(m.Exchange, sExchange) AndAlso m.SymbolType = nSymbolType)
		End Get
		Set(value As IPositionManager)
			' Setting replaces the first manager with the same key: it is removed and the value is
			' appended at the end. When there is no match, the value is simply added.
			moManagers.Remove(Position(sAccountName, sSymbol, sCountry, sExchange, nSymbolType))
			moManagers.Add(value)
		End Set
	End Property

	Public ReadOnly Property Positions As List(Of IPositionManager) Implements IPositionCollection.Positions
		Get
			' Returns a copy, so changes to the returned list do not reach the collection.
			Return New List(Of IPositionManager)(moManagers)
		End Get
	End Property

	Public ReadOnly Property SubPositionsByAccount(ByVal sAccountName As String) As List(Of IPosition) Implements IPositionCollection.SubPositionsByAccount
		Get
			' Flattens the account's managers into their positions, keeping the manager order.
			Return PositionsByAccount(sAccountName).SelectMany(Function(m) m.Positions).ToList()
		End Get
	End Property

	Public ReadOnly Property NumPositions As Integer Implements IPositionCollection.NumPositions
		Get
			Return moManagers.Count
		End Get
	End Property

	Public ReadOnly Property NumPositionsByAccount(ByVal sAccountName As String) As Integer Implements IPositionCollection.NumPositionsByAccount
		Get
			' Counts managers, not positions; a manager holding several positions counts once.
			Return PositionsByAccount(sAccountName).Count
		End Get
	End Property

	Public Function ContainsPosition(ByVal sID As String) As Boolean Implements IPositionCollection.ContainsPosition
		Return Position(sID) IsNot Nothing
	End Function

	Public Default Property Position(ByVal sID As String) As IPositionManager Implements IPositionCollection.Position
		Get
			' Compares IDs with VB's string equality, under which Nothing equals an empty ID; the
			' first manager with the ID wins.
			Return moManagers.FirstOrDefault(Function(m) m.ID = sID)
		End Get
		Set(value As IPositionManager)
			' Uses the same replace rule as the keyed setter: the first manager with this ID is
			' removed and the value is appended.
			moManagers.Remove(Position(sID))
			moManagers.Add(value)
		End Set
	End Property

	Public Function NumActive(ByVal sAccountName As String) As Integer Implements IPositionCollection.NumActive
		Throw New NotSupportedException()
	End Function
	Public Function NumPending(ByVal sAccountName As String) As Integer Implements IPositionCollection.NumPending
		Throw New NotSupportedException()
	End Function
	Public Function GetSymbols(sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements IPositionCollection.GetSymbols
		Throw New NotSupportedException()
	End Function
	Public ReadOnly Property SubPositions As List(Of IPosition) Implements IPositionCollection.SubPositions
		Get
			' Flattens every manager into its positions, across all accounts, in manager order.
			Return moManagers.SelectMany(Function(m) m.Positions).ToList()
		End Get
	End Property
	Public ReadOnly Property SubPositionsVB6 As IPosition() Implements IPositionCollection.SubPositionsVB6
	Public ReadOnly Property SubPositionsByAccountVB6(ByVal sAccountName As String) As IPosition() Implements IPositionCollection.SubPositionsByAccountVB6
		Get
			Throw New NotSupportedException()
		End Get
	End Property
End Class
