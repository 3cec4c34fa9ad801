Imports System.ComponentModel
Imports DrasaDex

Namespace Global.OTTradePlanEngine2016

	' A trade-plan template in its plainest form: the entry order a plan made from it places (order type, time in force,
	' quantity). Kept in the brokerage database by the trade-plan manager. Members no job calls yet throw.
	Public Class CTradePlanTemplate
		Implements ITradePlanTemplate

		''' <summary>
		''' The key the manager stores templates under, and the name that CompareTo and Validate
		''' look at.
		''' </summary>
		Public Property TemplateName As String = "" Implements ITradePlanTemplate.TemplateName
		Public Property Target As ITradePlanTemplate.enuTemplateTarget Implements ITradePlanTemplate.Target
		''' <summary>
		''' The entry-order quantity used when the caller gives no positive quantity of its own (see
		''' CreatePlan in the manager).
		''' </summary>
		Public Property Quantity As Single = 100
		''' <summary>
		''' The order type and time in force the entry order is placed with; a new template places a
		''' market day order.
		''' </summary>
		Public Property OrderType As IOrder.enuOrderType = IOrder.enuOrderType.enuMarket
		Public Property OrderTIF As IOrder.enuTimeInForce = IOrder.enuTimeInForce.enuDay
		''' <summary>
		''' Browsable(False) keeps these out of a property grid; SaveTemplate writes none of them to
		''' the database, so they are lost on reload.
		''' </summary>
		<Browsable(False)> Public Property OptionsClass As ITradePlanTemplate.enuOptionsClass Implements ITradePlanTemplate.OptionsClass
		<Browsable(False)> Public Property CopyLong As Boolean Implements ITradePlanTemplate.CopyLong
		<Browsable(False)> Public Property StrategyBased As Boolean Implements ITradePlanTemplate.StrategyBased
		<Browsable(False)> Public Property LongPlan As ITradePlan Implements ITradePlanTemplate.LongPlan
		<Browsable(False)> Public Property ShortPlan As ITradePlan Implements ITradePlanTemplate.ShortPlan

		Public Function Clone(colStops As SortedList, oOTUtility As IOTUtility) As ITradePlanTemplate Implements ITradePlanTemplate.Clone
			' Makes a shallow copy with MemberwiseClone: reference members such as LongPlan and
			' ShortPlan are shared with the original.
			Return CType(MemberwiseClone(), ITradePlanTemplate)
		End Function
		Public Function CompareTo(oTemplate As ITradePlanTemplate) As Integer Implements ITradePlanTemplate.CompareTo
			' Compares names ignoring case, so "alpha" sorts before "Beta", and "ABC" against
			' "abc" gives 0.
			Return String.Compare(TemplateName, oTemplate.TemplateName, True)
		End Function
		Public Sub SetTradeInfo(sAccountName As String, fInitialQuantity As Single, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, sTPExchange As String) Implements ITradePlanTemplate.SetTradeInfo
			' Only a positive quantity replaces the current one; 0 or -5 leaves the default 100 in
			' place.
			If fInitialQuantity > 0 Then Quantity = fInitialQuantity
		End Sub
		Public Function Validate(oOrderSupport As IOrderSupport, ByRef bOptionOrderTemplate As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlanTemplate.Validate
			' A name of only spaces counts as empty; a failed check fills sError and returns False
			' without setting nError or bOptionOrderTemplate.
			If TemplateName.Trim().Length = 0 Then sError = TL("The template needs a name.") : Return False
			If Quantity <= 0 Then sError = TL("The template's quantity must be above zero.") : Return False
			Return True
		End Function
		Public Sub ToBinary(oWriter As IO.BinaryWriter) Implements ITradePlanTemplate.ToBinary
			Throw New NotSupportedException()
		End Sub
		Public Sub FromBinary(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, sTPExchange As String, colStops As SortedList, oOTUtility As IOTUtility, oReader As IO.BinaryReader) Implements ITradePlanTemplate.FromBinary
			Throw New NotSupportedException()
		End Sub
		Public Function ValidateForStrategies(ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlanTemplate.ValidateForStrategies
			Throw New NotSupportedException()
		End Function
	End Class

	' A trade plan: a template applied to a symbol in an account from an entry, with the entry order it placed at the
	' account's broker. Completed once closed. Members no job calls yet throw.
	Public Class CTradePlan
		Implements ITradePlan

		''' <summary>
		''' The name of the broker the entry order went to; CloseTradePlan finds the broker again by
		''' account, not by this name.
		''' </summary>
		Public Property Broker As String
		Public Property Account As String
		Public Property Symbol As String Implements ITradePlan.Symbol
		Public Property Country As String Implements ITradePlan.Country
		Public Property Exchange As String
		Public Property SymbolType As enuSymbolType
		Public Property TemplateName As String
		''' <summary>
		''' The bar record and price the plan was entered at, as the caller gave them;
		''' CreateTradePlanAutoEx passes -1 and 0.
		''' </summary>
		Public Property EntryRec As Integer
		Public Property EntryPrice As Double
		Public Property Order As CTypePlaceOrderDetails
		''' <summary>
		''' The broker's PlaceOrder fills this in, and CloseTradePlan hands it back to cancel the
		''' entry order.
		''' </summary>
		Public Property OrderToken As String
		Public Property Completed As Boolean Implements ITradePlan.Completed
		Public ReadOnly Property CurrentStep As Integer Implements ITradePlan.CurrentStep
		Public ReadOnly Property Steps(nStep As Integer) As ITradeStep Implements ITradePlan.Steps
			Get
				Throw New NotSupportedException()
			End Get
		End Property

		Public Function Matches(sAccount As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As Boolean
			' Every string compares ordinally ignoring case, and the symbol type must be equal;
			' broker, template and entry are not compared. Nothing equals only Nothing, not "", so
			' a plan stored with exchange "" is not found by a search passing Nothing.
			Return String.Equals(Account, sAccount, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(Symbol, sSymbol, StringComparison.OrdinalIgnoreCase) AndAlso
				String.Equals(Country, sCountry, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(Exchange, sExchange, StringComparison.OrdinalIgnoreCase) AndAlso SymbolType = nSymbolType
		End Function

		Public Function Clone() As CTradePlan
			' Makes a shallow copy: reference members are shared with this plan, but Completed is
			' a value, so marking the copy completed leaves this plan active.
			Return CType(MemberwiseClone(), CTradePlan)
		End Function
	End Class

End Namespace
