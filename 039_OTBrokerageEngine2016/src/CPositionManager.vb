Imports DrasaDex

' The positions of one account in one underlyer (CPaperClient's open positions).
Public Class CPositionManager
	Implements IPositionManager

	''' <summary>
	''' The positions held, in the order they were added; every lookup below walks this list from
	''' the front.
	''' </summary>
	Private ReadOnly moPositions As New List(Of IPosition)

	Public Sub AddPosition(ByVal oPosition As IPosition) Implements IPositionManager.AddPosition
		' Adds the position without checking for one of the same symbol and type; the Position
		' setter replaces a held position instead.
		moPositions.Add(oPosition)
	End Sub

	Public Sub RemovePosition(ByVal oPosition As IPosition) Implements IPositionManager.RemovePosition
		' Removes the first entry equal to oPosition; when none is held, the list stays as it was.
		moPositions.Remove(oPosition)
	End Sub

	Public Sub ClearPositions() Implements IPositionManager.ClearPositions
		moPositions.Clear()
	End Sub

	Public Function ContainsPosition(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IPositionManager.ContainsPosition
		' Matches the same way as the Position getter: symbol ignoring case, symbol type exactly.
		Return Position(sSymbol, nSymbolType) IsNot Nothing
	End Function

	Public Default Property Position(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As IPosition Implements IPositionManager.Position
		Get
			' Returns the first position whose symbol equals sSymbol ignoring case and whose type
			' equals nSymbolType, or Nothing; e.g. "msft" finds a stock held as "MSFT", but not an
			' option on "MSFT".
			Return moPositions.FirstOrDefault(Function(p) String.Compare(p.Symbol, sSymbol, True) = 0 AndAlso p.SymbolType = nSymbolType)
		End Get
		Set(value As IPosition)
			' Drops the position held under this symbol and type before adding value, so a second
			' set for the same key replaces rather than duplicates; with none held, Remove is
			' handed Nothing.
			RemovePosition(Position(sSymbol, nSymbolType))
			moPositions.Add(value)
		End Set
	End Property

	Public ReadOnly Property Positions As List(Of IPosition) Implements IPositionManager.Positions
		Get
			' Builds a new list on each call, so callers may add or remove entries without
			' touching the held list; the positions in it are the same objects.
			Return New List(Of IPosition)(moPositions)
		End Get
	End Property

	Public ReadOnly Property NumPositions As Integer Implements IPositionManager.NumPositions
		Get
			Return moPositions.Count
		End Get
	End Property

	Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
		Dim o = TryCast(obj, IPositionManager)
		' Orders by account name, then symbol, ordinally, so letter case counts here. The tab
		' between them keeps apart pairs that join to the same text, e.g. account "AB" with symbol
		' "C" against "A" with "BC". Any object that is not an IPositionManager, Nothing included,
		' gives 1, so it sorts before this one.
		Return If(o Is Nothing, 1, String.Compare(AccountName & vbTab & Symbol, o.AccountName & vbTab & o.Symbol, StringComparison.Ordinal))
	End Function

	Public Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter) Implements IPositionManager.ToBinary
		Throw New NotSupportedException()
	End Sub
	Public Sub FromBinary(ByVal oReader As System.IO.BinaryReader) Implements IPositionManager.FromBinary
		Throw New NotSupportedException()
	End Sub
	Public Function Clone() As IPositionManager Implements IPositionManager.Clone
		Throw New NotSupportedException()
	End Function
	Public Sub CopyProperties(ByVal oSource As IPositionManager) Implements IPositionManager.CopyProperties
		Throw New NotSupportedException()
	End Sub
	Public Function PositionsByType(ByVal nSymbolType As enuSymbolType) As List(Of IPosition) Implements IPositionManager.PositionsByType
		Throw New NotSupportedException()
	End Function
	Public Function NumActive() As Integer Implements IPositionManager.NumActive
		Throw New NotSupportedException()
	End Function
	Public Function NumPending() As Integer Implements IPositionManager.NumPending
		Throw New NotSupportedException()
	End Function
	Public Function AllPositionsValue(oOTUtility As IOTUtility, oDataManager As IDataManager) As Double Implements IPositionManager.AllPositionsValue
		Throw New NotSupportedException()
	End Function
	Public Function LongPositionsValue(oOTUtility As IOTUtility, oDataManager As IDataManager) As Double Implements IPositionManager.LongPositionsValue
		Throw New NotSupportedException()
	End Function
	Public Function ShortPositionsValue(oOTUtility As IOTUtility, oDataManager As IDataManager) As Double Implements IPositionManager.ShortPositionsValue
		Throw New NotSupportedException()
	End Function
	Public Function GetSymbols(ByRef asSymbols() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements IPositionManager.GetSymbols
		Throw New NotSupportedException()
	End Function
	Public Property ID As String Implements IPositionManager.ID
	Public Property AccountName As String Implements IPositionManager.AccountName
	Public Property Symbol As String Implements IPositionManager.Symbol
	Public Property Country As String Implements IPositionManager.Country
	Public Property Exchange As String Implements IPositionManager.Exchange
	Public Property SymbolType As enuSymbolType Implements IPositionManager.SymbolType
	Public Property Grouping As String Implements IPositionManager.Grouping
	Public ReadOnly Property PositionsShortFirst As List(Of IPosition) Implements IPositionManager.PositionsShortFirst
	Public ReadOnly Property NumPositionsByType(ByVal nSymbolType As enuSymbolType) As Integer Implements IPositionManager.NumPositionsByType
		Get
			Throw New NotSupportedException()
		End Get
	End Property
End Class
