' Declares a simulated, comparable order. It covers symbol and underlyer identity, an optional
' option contract, bar timing, action, type, prices, quantities, time in force and multi-leg
' parts. Nested enums define events, classes, actions, expiry, order types and price offsets.
' Orders duplicate through Clone or CopyProperties and stream through ToBinary/FromBinary.
Imports System.IO
Imports System.Runtime.InteropServices
''' <summary>Order interface allowing to simulate an order. Orders are IComparable objects.</summary>
<Guid("8E0996D1-2F7B-4F1D-B6A0-E0FF39AD71F1")> _
Public Interface IOrder
    Inherits IComparable

#Region "Enumerations"

    ''' <summary>
    ''' Implicit values follow enuOrderNotSubmitted = 0, so enuOrderExecuted is 3, enuOrderSubmitted
    ''' 14 and enuOrderExpired 16. Inserting a member renumbers everything after it.
    ''' </summary>
    <Guid("262C7592-F5DB-479D-A424-4BCDEB700940")> _
    Enum enuOrderEvent
        enuOrderNotSubmitted = 0
        enuOrderAcknowleged
        enuOrderLive
        enuOrderExecuted
        enuOrderCanceled
        enuOrderRejected
        enuOrderEnter
        enuOrderRemoved
        enuOrderPriceUpdate
        enuOrderCancelRejected
        enuOrderReplacePlaced
        enuOrderReplaceRejected
        enuOrderExecuting
        enuOrderStopped
        enuOrderSubmitted
        enuOrderPendingCancel
        enuOrderExpired
    End Enum

    ''' <summary>
    ''' enuStockFuture is 0, enuCall 1 and enuPut 2, and the three spread classes take 3 to 5.
    ''' </summary>
    <Guid("DC9F5F1B-5593-4B92-AEB1-0DBC1EA75D9B")> _
    Enum enuOrderClass
        enuStockFuture = 0
        enuCall
        enuPut
        enuSpread
        enuSpreadA
        enuSpreadB
    End Enum

    ''' <summary>Enumeration of order actions</summary>
    <Guid("DC308AFE-15B5-44EB-B583-3F340A2772A7")> _
    Enum enuOrderAction
        ''' <summary>
        ''' Values run 0 to 4, so enuSellShort is 3 and enuCover 4.
        ''' </summary>
        enuNoAction = 0
        enuBuy 'This constant only used for terminology REPORT
        enuSell 'This constant only used for terminology REPORT
        enuSellShort
        enuCover 'This constant only used for terminology REPORT
    End Enum

    ''' <summary>Enumeration type for Order Expiration</summary>
    <Guid("D8A818AE-6F14-4503-92E4-D8CF1B11422B")> _
    Enum enuTimeInForce
        ''' <summary>
        ''' Explicit values 0 to 6, with enuNone meaning no time in force.
        ''' </summary>
        enuNone = 0
        enuDay = 1
        enuDayNB = 2
        enuDayPlus = 3
        enuGTC = 4
        enuIOC = 5
        enuOPG = 6
    End Enum


    ''' <summary>
    ''' Implicit values, so enuLimit is 6, enuMarket 11, enuStopMarket 25 and enuBarOpen 33.
    ''' Appending new members keeps existing numbers unchanged.
    ''' </summary>
    <Guid("B80B7194-1654-4435-A859-8EC44166F509")> _
    Enum enuOrderType
        enuNoOrder = 0
        enuAON
        enuCondOrdLimit
        enuCondOrdMarket
        enuDiscretionary
        enuHidden
        enuLimit
        enuLimitClose
        enuLimitOpen
        enuLimitTrail
        enuLimitTTO
        enuMarket
        enuMarketClose
        enuMarketOpen
        enuMarketTrail
        enuMarketTTO
        enuNormal
        enuNOW
        enuPartial
        enuPNP
        enuReserve
        enuReserveDisc
        enuReserveTTO
        enuReservePEG
        enuStopLimit
        enuStopMarket
        enuStopTTO
        enuStopLimitTTO
        enuStopTrail
        enuThru
        enuTrailingStop
        enuTTOOrder
        enuLimitStop 'combination of limit and stop orders
        enuBarOpen 'bar open order
    End Enum

    ''' <summary>
    ''' Implicit values 0 to 5, for example enuOffsetUnitPoints is 3 and enuOffsetUnitPip 5.
    ''' </summary>
    <Guid("CBEED148-5CFE-4089-B854-5A2B94501A69")> _
    Enum enuOffsetUnit
        enuOffsetUnitNone = 0
        enuOffsetUnitATR
        enuOffsetUnitPercent
        enuOffsetUnitPoints
        enuOffsetVirtualLevel
        enuOffsetUnitPip
    End Enum

    ''' <summary>
    ''' Values run 0 to 12: the four Prior variants are 6 to 9 and enuBidAskSpread is 12.
    ''' </summary>
    <Guid("2843944B-2B56-4610-B4B7-DD3B9913B30C")> _
    Enum enuOffsetDirection
        enuAboveClose = 0
        enuAboveHigh
        enuBelowClose
        enuBelowLow
        enuAbovePriorFill
        enuBelowPriorFill
        enuAboveClosePrior
        enuAboveHighPrior
        enuBelowClosePrior
        enuBelowLowPrior
        enuBelowOpen
        enuAboveOpen
        enuBidAskSpread
    End Enum

#End Region

    ''' <summary>
    ''' Returns a new IOrder, whereas CopyProperties overwrites an existing order from a source.
    ''' </summary>
    Function Clone() As IOrder

    Sub CopyProperties(ByVal oOrderSource As IOrder)

    Sub ToBinary(ByVal oWriter As BinaryWriter)

    Sub FromBinary(ByVal oReader As BinaryReader)

    Property AccountName As String

    Property Symbol As String

    Property Country As String

    Property Exchange As String

    Property SymbolType As enuSymbolType

    Property UnderlyerSymbol As String

    Property UnderlyerCountry As String

    Property UnderlyerExchange As String

    Property UnderlyerSymbolType As enuSymbolType

    ''' <summary>
    ''' Typed as IOption, so an option order carries the contract description; market data lives on
    ''' IOptionContract.
    ''' </summary>
    Property OptionContract As IOption

    Property Periodicity As enuPeriodicity

    ''' <summary>
    ''' Short, the same compression type used by IOTWalkForward.GetDPEx.
    ''' </summary>
    Property Compression As Short

    Property PriceFactor As Double

    Property Margin As Double

    Property Acknowledged As Boolean

    Property Submitted As Boolean

    Property BarSubmittedDate As Date

    Property BarExecutedDate As Date

    Property OrderClass As enuOrderClass

    ''' <summary>Order actions</summary>
    ''' <remarks>Buy and Cover are not used.</remarks>
    Property OrderAction() As enuOrderAction

    Property ExecutionDate() As Date

    Property ExecutionPrice() As Double

    ''' <summary>
    ''' Holds a single enuOrderEvent value, so an order carries its latest event rather than a
    ''' history.
    ''' </summary>
    Property OrderEvent() As enuOrderEvent

    Property OrderDate As Date

    ''' <summary>
    ''' References another IOrder, so one order can point at the order it replaces.
    ''' </summary>
    Property OrderBeingReplaced As IOrder

    Property OrderNumber() As String

    Property OrderType As enuOrderType

    Property LastPrice() As Double

    Property Commission As Double

    Property TrailOffset() As Double


    ''' <summary>
    ''' All quantity fields are Single, so fractional quantities can be held, while prices and
    ''' commission are Double.
    ''' </summary>
    Property Quantity As Single

    Property QuantityFilledLast As Single

    Property QuantityFilled As Single

    Property QuantityRemaining As Single

    ''' <summary>Contract remained quantity is the difference between quantity of open and close contracts.</summary>
    Property QuantityInPosition As Single

    Property Replaceable() As Boolean

    ''' <summary>Order route</summary>
    Property Route() As String

    Property LimitPrice() As Double

    Property StopPrice() As Double

    Property StopLossType() As Boolean

    ''' <summary>Time in force option</summary>
    Property TimeInForce() As enuTimeInForce

    ''' <summary>Time limit for a day or GTC order</summary>
    Property TimeLimit() As Integer

    ''' <summary>At time property</summary>
    Property OrderAtTime() As Date

    ''' <summary>Special token for Real order</summary>
    Property Token() As String

    ''' <summary>Message for order</summary>
    Property Message() As String

    Property MultiLeg() As Boolean

    ''' <summary>
    ''' The leg count is a separate property from the MultiLegs list, so whoever sets one must keep
    ''' the other in step.
    ''' </summary>
    Property NumMultiLegs() As Integer

    Property MultiLegs() As List(Of IMultiLeg)

    Property MultiLegDescription() As String

End Interface
