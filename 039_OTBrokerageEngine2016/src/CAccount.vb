Imports System.IO
Imports DrasaDex

' A brokerage account of the paper broker: balances, settings, cash transactions and equity curve (039 CTesting, CPaperClient).
Public Class CAccount
	Implements IAccount

	''' <summary>
	''' The account's cash transactions in the order they were added. The indices that Transaction,
	''' EditTransaction and DeleteTransaction take are positions in this list, so deleting one moves
	''' every later transaction down by one.
	''' </summary>
	Private ReadOnly moTransactions As New List(Of IAccount.TypeAccountTransaction)

	Public Property AccountName As String Implements IAccount.AccountName
	Public Property AccountNumber As String Implements IAccount.AccountNumber
	Public Property AccountType As IAccount.enuAccountType Implements IAccount.AccountType
	Public Property DefaultAccount As Boolean Implements IAccount.DefaultAccount
	Public Property Bank As String Implements IAccount.Bank
	Public Property Branch As String Implements IAccount.Branch
	Public Property DayTradingBuyingPower As Double Implements IAccount.DayTradingBuyingPower
	Public Property DayTradingBuyingPowerSOD As Double Implements IAccount.DayTradingBuyingPowerSOD
	Public Property StockBuyingPower As Double Implements IAccount.StockBuyingPower
	Public Property StockBuyingPowerSOD As Double Implements IAccount.StockBuyingPowerSOD
	Public Property OptionBuyingPower As Double Implements IAccount.OptionBuyingPower
	Public Property OptionBuyingPowerSOD As Double Implements IAccount.OptionBuyingPowerSOD
	Public Property Credit As Double Implements IAccount.Credit
	Public Property CurrentBP As Double Implements IAccount.CurrentBP
	Public Property CurrentCash As Double Implements IAccount.CurrentCash
	Public Property CurrentEquity As Double Implements IAccount.CurrentEquity
	Public Property UnsettledFunds As Double Implements IAccount.UnsettledFunds
	Public Property FundsForWithdrawal As Double Implements IAccount.FundsForWithdrawal
	Public Property LongPositionsValue As Double Implements IAccount.LongPositionsValue
	Public Property ShortPositionsValue As Double Implements IAccount.ShortPositionsValue
	Public Property LongStocksPositionsValue As Double Implements IAccount.LongStocksPositionsValue
	Public Property LongOptionsPositionsValue As Double Implements IAccount.LongOptionsPositionsValue
	Public Property ShortOptionsPositionsValue As Double Implements IAccount.ShortOptionsPositionsValue
	Public Property ShortStocksPositionsValue As Double Implements IAccount.ShortStocksPositionsValue
	Public Property TotalPositionsValue As Double Implements IAccount.TotalPositionsValue
	Public Property CurrentExcess As Double Implements IAccount.CurrentExcess
	Public Property CustomerInfo As String Implements IAccount.CustomerInfo
	Public Property ExchangeRate As Double Implements IAccount.ExchangeRate
	Public Property Loaded As Boolean Implements IAccount.Loaded
	Public Property RealizedPL As Double Implements IAccount.RealizedPL
	Public Property UnrealizedPL As Double Implements IAccount.UnrealizedPL
	Public Property RequireNotificationConfirmation As Boolean Implements IAccount.RequireNotificationConfirmation
	Public Property Margin As Double Implements IAccount.Margin
	Public Property MarginBalance As Double Implements IAccount.MarginBalance
	Public Property MorningBP As Double Implements IAccount.MorningBP
	Public Property MorningCash As Double Implements IAccount.MorningCash
	Public Property MorningEquity As Double Implements IAccount.MorningEquity
	Public Property MorningExcess As Double Implements IAccount.MorningExcess
	Public Property MorningOvernightBP As Double Implements IAccount.MorningOvernightBP
	Public Property OpeningBalance As Double Implements IAccount.OpeningBalance
	Public Property QuantityToday As Single Implements IAccount.QuantityToday
	Public Property TaxType As IAccount.enuTaxType Implements IAccount.TaxType
	Public Property TradesToday As Integer Implements IAccount.TradesToday
	Public Property PermedForEquities As Boolean Implements IAccount.PermedForEquities
	Public Property PermedForFutures As Boolean Implements IAccount.PermedForFutures
	Public Property PermedForForex As Boolean Implements IAccount.PermedForForex
	Public Property PermedForOptions As Boolean Implements IAccount.PermedForOptions
	''' <summary>
	''' Each account starts with its own commission object. FromBinary fills this existing object
	''' through Commissions.FromBinary rather than replacing it, and a clone gets its own filled
	''' copy.
	''' </summary>
	Public Property Commissions As ICommissions = New OTUtility2016.CCommissions Implements IAccount.Commissions
	''' <summary>
	''' EquityDates and EquityValues are parallel arrays. ToBinary takes the count from EquityDates
	''' alone and reads EquityValues at the same index, so EquityValues must be at least as long as
	''' EquityDates.
	''' </summary>
	Public Property EquityDates As DateTime() Implements IAccount.EquityDates
	Public Property EquityValues As Double() Implements IAccount.EquityValues
	Public Property StartingBalance As Double Implements IAccount.StartingBalance
	Public Property EndingBalance As Double Implements IAccount.EndingBalance
	Public Property NetProfit As Double Implements IAccount.NetProfit
	Public Property PercentReturn As Single Implements IAccount.PercentReturn
	Public Property AnnualPercentReturn As Single Implements IAccount.AnnualPercentReturn
	Public Property AveragePercentInvested As Single Implements IAccount.AveragePercentInvested
	Public Property MaxDrawdown As Single Implements IAccount.MaxDrawdown
	Public Property MaxDrawdownPercent As Single Implements IAccount.MaxDrawdownPercent
	Public Property ReturnvsDrawdown As Single Implements IAccount.ReturnvsDrawdown
	Public Property NumberOfTrades As Integer Implements IAccount.NumberOfTrades
	Public Property HitRate As Single Implements IAccount.HitRate
	Public Property ProfitPerTrade As Single Implements IAccount.ProfitPerTrade

	''' <summary>
	''' The clone is built through CopyProperties, so it is a round trip through the binary form. It
	''' gets its own transaction list and equity arrays, newly allocated by FromBinary, instead of
	''' sharing this account's.
	''' </summary>
	Public Function Clone() As IAccount Implements IAccount.Clone
		Dim oAccount As New CAccount
		oAccount.CopyProperties(Me)
		Return oAccount
	End Function

	''' <summary>
	''' Copies any IAccount whose ToBinary writes fields in the order this FromBinary reads them.
	''' Both directions use the same in-memory stream.
	''' </summary>
	Public Sub CopyProperties(oAccountSource As IAccount) Implements IAccount.CopyProperties
		Dim oStrm As New MemoryStream
		oAccountSource.ToBinary(New BinaryWriter(oStrm))
		' The writer leaves the stream at its end. Rewinding to 0 lets the reader start at the
		' first field; without it, the first read would hit the end of the stream.
		oStrm.Position = 0
		FromBinary(New BinaryReader(oStrm))
	End Sub

	''' <summary>
	''' The layout is positional, with no field names or markers, so this order and FromBinary's
	''' must stay identical. A field added here must be read at the same spot there, and streams
	''' written before the change no longer read correctly. Null strings are written as "" because
	''' BinaryWriter.Write(String) rejects Nothing, so after a round trip those properties hold ""
	''' rather than Nothing.
	''' </summary>
	Public Sub ToBinary(oWriter As BinaryWriter) Implements IAccount.ToBinary
		oWriter.Write(If(AccountName, ""))
		oWriter.Write(If(AccountNumber, ""))
		' Enums travel as Int32 values, and FromBinary casts them back. Renumbering the enum
		' members changes what old data means.
		oWriter.Write(CInt(AccountType))
		oWriter.Write(DefaultAccount)
		oWriter.Write(If(Bank, ""))
		oWriter.Write(If(Branch, ""))
		oWriter.Write(DayTradingBuyingPower)
		oWriter.Write(DayTradingBuyingPowerSOD)
		oWriter.Write(StockBuyingPower)
		oWriter.Write(StockBuyingPowerSOD)
		oWriter.Write(OptionBuyingPower)
		oWriter.Write(OptionBuyingPowerSOD)
		oWriter.Write(Credit)
		oWriter.Write(CurrentBP)
		oWriter.Write(CurrentCash)
		oWriter.Write(CurrentEquity)
		oWriter.Write(UnsettledFunds)
		oWriter.Write(FundsForWithdrawal)
		oWriter.Write(LongPositionsValue)
		oWriter.Write(ShortPositionsValue)
		oWriter.Write(LongStocksPositionsValue)
		oWriter.Write(LongOptionsPositionsValue)
		oWriter.Write(ShortOptionsPositionsValue)
		oWriter.Write(ShortStocksPositionsValue)
		oWriter.Write(TotalPositionsValue)
		oWriter.Write(CurrentExcess)
		oWriter.Write(If(CustomerInfo, ""))
		oWriter.Write(ExchangeRate)
		oWriter.Write(Loaded)
		oWriter.Write(RealizedPL)
		oWriter.Write(UnrealizedPL)
		oWriter.Write(RequireNotificationConfirmation)
		oWriter.Write(Margin)
		oWriter.Write(MarginBalance)
		oWriter.Write(MorningBP)
		oWriter.Write(MorningCash)
		oWriter.Write(MorningEquity)
		oWriter.Write(MorningExcess)
		oWriter.Write(MorningOvernightBP)
		oWriter.Write(OpeningBalance)
		' QuantityToday and the statistics from PercentReturn on are Single values, 4 bytes each.
		' FromBinary must read them with ReadSingle, not ReadDouble.
		oWriter.Write(QuantityToday)
		oWriter.Write(CInt(TaxType))
		oWriter.Write(TradesToday)
		oWriter.Write(PermedForEquities)
		oWriter.Write(PermedForFutures)
		oWriter.Write(PermedForForex)
		oWriter.Write(PermedForOptions)
		oWriter.Write(StartingBalance)
		oWriter.Write(EndingBalance)
		oWriter.Write(NetProfit)
		oWriter.Write(PercentReturn)
		oWriter.Write(AnnualPercentReturn)
		oWriter.Write(AveragePercentInvested)
		oWriter.Write(MaxDrawdown)
		oWriter.Write(MaxDrawdownPercent)
		oWriter.Write(ReturnvsDrawdown)
		oWriter.Write(NumberOfTrades)
		oWriter.Write(HitRate)
		oWriter.Write(ProfitPerTrade)
		' The commission object writes its own block at this exact spot, between the statistics
		' and the transactions. FromBinary hands the reader to Commissions.FromBinary at the same
		' point.
		Commissions.ToBinary(oWriter)
		' The transactions follow as a count, then one record per transaction: the date as the
		' Int64 from Date.ToBinary, which keeps the date's Kind, the type as Int32, the amount as
		' Double, and the memo with Nothing written as "". For example, two transactions are
		' written as 2 followed by two such records.
		oWriter.Write(moTransactions.Count)
		For Each t In moTransactions
			oWriter.Write(t.dTransDate.ToBinary()) : oWriter.Write(CInt(t.nTransType)) : oWriter.Write(t.dAmount) : oWriter.Write(If(t.sMemo, ""))
		Next
		' A missing equity curve is written as a count of 0 with nothing after it. FromBinary then
		' produces empty arrays rather than Nothing.
		Dim n As Integer = If(EquityDates Is Nothing, 0, EquityDates.Length)
		oWriter.Write(n)
		For i As Integer = 0 To n - 1
			oWriter.Write(EquityDates(i).ToBinary()) : oWriter.Write(EquityValues(i))
		Next
	End Sub

	''' <summary>
	''' Overwrites every property and replaces the transaction list and the equity curve. A stream
	''' shorter than the layout ends in an EndOfStreamException, leaving the properties already read
	''' changed.
	''' </summary>
	Public Sub FromBinary(oReader As BinaryReader) Implements IAccount.FromBinary
		AccountName = oReader.ReadString()
		AccountNumber = oReader.ReadString()
		AccountType = CType(oReader.ReadInt32(), IAccount.enuAccountType)
		DefaultAccount = oReader.ReadBoolean()
		Bank = oReader.ReadString()
		Branch = oReader.ReadString()
		DayTradingBuyingPower = oReader.ReadDouble()
		DayTradingBuyingPowerSOD = oReader.ReadDouble()
		StockBuyingPower = oReader.ReadDouble()
		StockBuyingPowerSOD = oReader.ReadDouble()
		OptionBuyingPower = oReader.ReadDouble()
		OptionBuyingPowerSOD = oReader.ReadDouble()
		Credit = oReader.ReadDouble()
		CurrentBP = oReader.ReadDouble()
		CurrentCash = oReader.ReadDouble()
		CurrentEquity = oReader.ReadDouble()
		UnsettledFunds = oReader.ReadDouble()
		FundsForWithdrawal = oReader.ReadDouble()
		LongPositionsValue = oReader.ReadDouble()
		ShortPositionsValue = oReader.ReadDouble()
		LongStocksPositionsValue = oReader.ReadDouble()
		LongOptionsPositionsValue = oReader.ReadDouble()
		ShortOptionsPositionsValue = oReader.ReadDouble()
		ShortStocksPositionsValue = oReader.ReadDouble()
		TotalPositionsValue = oReader.ReadDouble()
		CurrentExcess = oReader.ReadDouble()
		CustomerInfo = oReader.ReadString()
		ExchangeRate = oReader.ReadDouble()
		Loaded = oReader.ReadBoolean()
		RealizedPL = oReader.ReadDouble()
		UnrealizedPL = oReader.ReadDouble()
		RequireNotificationConfirmation = oReader.ReadBoolean()
		Margin = oReader.ReadDouble()
		MarginBalance = oReader.ReadDouble()
		MorningBP = oReader.ReadDouble()
		MorningCash = oReader.ReadDouble()
		MorningEquity = oReader.ReadDouble()
		MorningExcess = oReader.ReadDouble()
		MorningOvernightBP = oReader.ReadDouble()
		OpeningBalance = oReader.ReadDouble()
		QuantityToday = oReader.ReadSingle()
		TaxType = CType(oReader.ReadInt32(), IAccount.enuTaxType)
		TradesToday = oReader.ReadInt32()
		PermedForEquities = oReader.ReadBoolean()
		PermedForFutures = oReader.ReadBoolean()
		PermedForForex = oReader.ReadBoolean()
		PermedForOptions = oReader.ReadBoolean()
		StartingBalance = oReader.ReadDouble()
		EndingBalance = oReader.ReadDouble()
		NetProfit = oReader.ReadDouble()
		PercentReturn = oReader.ReadSingle()
		AnnualPercentReturn = oReader.ReadSingle()
		AveragePercentInvested = oReader.ReadSingle()
		MaxDrawdown = oReader.ReadSingle()
		MaxDrawdownPercent = oReader.ReadSingle()
		ReturnvsDrawdown = oReader.ReadSingle()
		NumberOfTrades = oReader.ReadInt32()
		HitRate = oReader.ReadSingle()
		ProfitPerTrade = oReader.ReadSingle()
		Commissions.FromBinary(oReader)
		' Clearing first makes the read replace the transactions rather than append to them.
		moTransactions.Clear()
		' VB evaluates the loop's upper bound once, so the transaction count is read before the
		' first record. A count of 0 gives 1 To 0, and the loop does not run.
		For i As Integer = 1 To oReader.ReadInt32()
			Dim t As IAccount.TypeAccountTransaction
			t.dTransDate = Date.FromBinary(oReader.ReadInt64()) : t.nTransType = CType(oReader.ReadInt32(), IAccount.enuTransactionType) : t.dAmount = oReader.ReadDouble() : t.sMemo = oReader.ReadString()
			moTransactions.Add(t)
		Next
		Dim n As Integer = oReader.ReadInt32()
		' The bound n - 1 gives exactly n elements: n = 3 makes indices 0 to 2, and n = 0 makes
		' New Date(-1) {}, an empty array.
		EquityDates = New Date(n - 1) {} : EquityValues = New Double(n - 1) {}
		For i As Integer = 0 To n - 1
			EquityDates(i) = Date.FromBinary(oReader.ReadInt64()) : EquityValues(i) = oReader.ReadDouble()
		Next
	End Sub

	' 0 when both accounts write the same data, else the order of their names (or 1 when they differ otherwise).
	Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
		' Nothing or an object that is not an IAccount compares as greater, giving 1.
		Dim oOther = TryCast(obj, IAccount)
		If oOther Is Nothing Then Return 1
		' The ordinal comparison is case-sensitive and goes by character codes. For example,
		' "Beta" sorts before "alpha" because "B" (66) is below "a" (97).
		Dim n As Integer = String.Compare(AccountName, oOther.AccountName, StringComparison.Ordinal)
		If n <> 0 Then Return n
		Dim s1 As New MemoryStream, s2 As New MemoryStream
		' When the names match, the whole serialized form is compared byte for byte, including
		' commissions, transactions and the equity curve. Any difference, even in one memo, gives
		' 1 whichever side is compared first.
		ToBinary(New BinaryWriter(s1)) : oOther.ToBinary(New BinaryWriter(s2))
		Return If(s1.ToArray().SequenceEqual(s2.ToArray()), 0, 1)
	End Function

	Public Sub AddTransaction(dTransDate As DateTime, nTransType As IAccount.enuTransactionType, dAmount As Double, sMemo As String) Implements IAccount.AddTransaction
		' The new transaction goes to the end, so its index is NumTransactions - 1.
		moTransactions.Add(New IAccount.TypeAccountTransaction With {.dTransDate = dTransDate, .nTransType = nTransType, .dAmount = dAmount, .sMemo = sMemo})
	End Sub

	Public Sub EditTransaction(nTransactionNumber As Integer, dTransDate As DateTime, nTransType As IAccount.enuTransactionType, dAmount As Double, sMemo As String) Implements IAccount.EditTransaction
		' Replaces the entire record at that position. An index outside 0 to NumTransactions - 1
		' makes the list throw ArgumentOutOfRangeException.
		moTransactions(nTransactionNumber) = New IAccount.TypeAccountTransaction With {.dTransDate = dTransDate, .nTransType = nTransType, .dAmount = dAmount, .sMemo = sMemo}
	End Sub

	Public Sub DeleteTransaction(nTransactionNumber As Integer) Implements IAccount.DeleteTransaction
		moTransactions.RemoveAt(nTransactionNumber)
	End Sub

	Public Sub ClearTransactions() Implements IAccount.ClearTransactions
		moTransactions.Clear()
	End Sub

	Public ReadOnly Property NumTransactions As Integer Implements IAccount.NumTransactions
		Get
			Return moTransactions.Count
		End Get
	End Property

	''' <summary>
	''' Because this is the default property, account(i) returns transaction i. The same index range
	''' applies as for EditTransaction.
	''' </summary>
	Public Default ReadOnly Property Transaction(ByVal nIndex As Integer) As IAccount.TypeAccountTransaction Implements IAccount.Transaction
		Get
			Return moTransactions(nIndex)
		End Get
	End Property

	Public ReadOnly Property Transactions As IAccount.TypeAccountTransaction() Implements IAccount.Transactions
		Get
			' Returns a new array on each call, so changing it does not change the account.
			Return moTransactions.ToArray()
		End Get
	End Property

End Class
