Imports DrasaDex

' One position of the paper broker (one symbol in one account) with its transactions (CPaperClient).
Public Class CPosition
	Implements IPosition

	''' <summary>
	''' Transactions are kept in the order they were added; Transaction indexes this list from zero.
	''' </summary>
	Private ReadOnly moTransactions As New List(Of IPosition.TypePositionTransaction)

	''' <summary>
	''' Appends one record holding every argument as given. It does not touch AggregateQuantity,
	''' prices or profit and loss, which are separate properties.
	''' </summary>
	Public Sub AddTransaction(ByVal sOrderNumber As String, ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal bMultiLeg As Boolean, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dFees As Double, ByVal dAmount As Double) Implements IPosition.AddTransaction
		moTransactions.Add(New IPosition.TypePositionTransaction With {.sOrderNumber = sOrderNumber, .dTransDate = dTransDate, .nOrderAction = nOrderAction, .nOrderType = nOrderType, .bMultiLeg = bMultiLeg, .fQuantity = fQuantity, .dPrice = dPrice, .dCommission = dCommission, .dFees = dFees, .dAmount = dAmount})
	End Sub

	''' <summary>
	''' Orders positions by account, then symbol, comparing ordinally and so case-sensitively. The
	''' tab separator keeps the fields apart: "A"+"BC" becomes "A\tBC", which sorts before "AB\tC"
	''' because a tab is lower than "B". A Nothing argument or one that is not an IPosition gives 1,
	''' so this position sorts after it.
	''' </summary>
	Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
		Dim o = TryCast(obj, IPosition)
		Return If(o Is Nothing, 1, String.Compare(AccountName & vbTab & Symbol, o.AccountName & vbTab & o.Symbol, StringComparison.Ordinal))
	End Function

	Public ReadOnly Property NumTransactions As Integer Implements IPosition.NumTransactions
		Get
			Return moTransactions.Count
		End Get
	End Property

	Public Default ReadOnly Property Transaction(ByVal nIndex As Integer) As IPosition.TypePositionTransaction Implements IPosition.Transaction
		Get
			' The index is zero-based; an index outside 0 to NumTransactions-1 makes the List
			' throw.
			Return moTransactions(nIndex)
		End Get
	End Property

	Public ReadOnly Property Transactions As IPosition.TypePositionTransaction() Implements IPosition.Transactions
		Get
			' Each call builds a new array, so adding to it or clearing it does not change the
			' position's own list.
			Return moTransactions.ToArray()
		End Get
	End Property

	Public Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter) Implements IPosition.ToBinary
		Throw New NotSupportedException()
	End Sub
	Public Sub FromBinary(ByVal oReader As System.IO.BinaryReader) Implements IPosition.FromBinary
		Throw New NotSupportedException()
	End Sub
	Public Function Clone() As IPosition Implements IPosition.Clone
		Throw New NotSupportedException()
	End Function
	Public Sub CopyProperties(ByVal oPositionSource As IPosition) Implements IPosition.CopyProperties
		Throw New NotSupportedException()
	End Sub
	Public Sub EditTransaction(ByVal nTransNumber As Integer, ByVal sOrderNumber As String, ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dAmount As Double) Implements IPosition.EditTransaction
		Throw New NotSupportedException()
	End Sub
	Public Sub DeleteTransaction(ByVal nTransNumber As Integer) Implements IPosition.DeleteTransaction
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' Plain auto properties with no checks. CPaperClient sets the identity fields when it creates
	''' a position and changes only the pending quantities afterwards.
	''' </summary>
	Public Property AccountName As String Implements IPosition.AccountName
	Public Property Symbol As String Implements IPosition.Symbol
	Public Property Country As String Implements IPosition.Country
	Public Property Exchange As String Implements IPosition.Exchange
	Public Property SymbolType As enuSymbolType Implements IPosition.SymbolType
	Public Property UnderlyerSymbol As String Implements IPosition.UnderlyerSymbol
	Public Property UnderlyerCountry As String Implements IPosition.UnderlyerCountry
	Public Property UnderlyerExchange As String Implements IPosition.UnderlyerExchange
	Public Property UnderlyerSymbolType As enuSymbolType Implements IPosition.UnderlyerSymbolType
	Public Property ManagerID As String Implements IPosition.ManagerID
	Public Property OptionContract As IOption Implements IPosition.OptionContract
	Public Property PriceFactor As Double Implements IPosition.PriceFactor
	Public Property Margin As Double Implements IPosition.Margin
	Public Property Advisor As Integer Implements IPosition.Advisor
	Public Property Memo As String Implements IPosition.Memo
	Public Property Periodicity As enuPeriodicity Implements IPosition.Periodicity
	Public Property Compression As Short Implements IPosition.Compression
	Public Property EntryDate As Date Implements IPosition.EntryDate
	Public Property ExitDate As Date Implements IPosition.ExitDate
	Public Property EntryPrice As Double Implements IPosition.EntryPrice
	Public Property ExitPrice As Double Implements IPosition.ExitPrice
	Public Property BarEntryDate As Date Implements IPosition.BarEntryDate
	Public Property BarExitDate As Date Implements IPosition.BarExitDate
	Public Property LastPrice As Double Implements IPosition.LastPrice
	''' <summary>
	''' The paper client never changes this value, so it stays 0 while orders are only pending;
	''' CancelOrder tests it together with both pending quantities.
	''' </summary>
	Public Property AggregateQuantity As Single Implements IPosition.AggregateQuantity
	Public Property CloseableQuantity As Single Implements IPosition.CloseableQuantity
	Public Property PendingBuyQuantity As Single Implements IPosition.PendingBuyQuantity
	Public Property PendingSellQuantity As Single Implements IPosition.PendingSellQuantity
	Public Property BarsInTrade As Integer Implements IPosition.BarsInTrade
	Public Property CurrentPL As Double Implements IPosition.CurrentPL
	Public Property RealizedPL As Double Implements IPosition.RealizedPL
	Public Property CurrentCommission As Double Implements IPosition.CurrentCommission
End Class
