' Declares one order inside a trade condition. It carries the broker number and token, status
' flags, the action, type, route and time in force, quantity, option selection settings, stop and
' limit offsets, submission and execution records, and timing triggers. ToBinary and FromBinary
' persist an order, and this FromBinary needs only the reader, unlike the condition's version.
' OrderSummary takes the same arguments as ITradeCondition.OrdersSummary.
Option Strict Off
Option Explicit On


Imports OpenTrading.OTSDK30
Imports System.Runtime.InteropServices

<GuidAttribute("2A35D7D0-07C1-49E4-A405-4A6E2A78FC4A")> _
  Public Interface ITradePlanOrder


  Property LegID() As Integer

  Property OrderClass() As IOrder.enuOrderClass

  Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
  Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
  Function OrderSummary(ByVal bInTrade As Boolean, ByVal fInitialQuantity As Single, ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal bShortHand As Boolean) As String
  Function OrderSymbol(ByVal nRec As Integer, ByVal oDP As CNSDPBase) As String
  Function Clone() As ITradePlanOrder

  Function CompareTo(ByVal oTPOrder As ITradePlanOrder) As Integer
  Sub CopyOrderDetails(ByVal oTradePlanOrder As ITradePlanOrder)
  ''' <summary>
  ''' This takes the same step, condition and total-steps arguments as
  ''' ITradeCondition.ValidateCondition, without bCustom.
  ''' </summary>
  Function ValidateOrder(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByRef sError As String) As Boolean
  Function GetOptionContract(ByVal oDP As CNSDPBase, ByVal nRec As Integer) As IOption

  Property OrderSubmitted() As Boolean
  Property OrderFilled() As Boolean
  Property OrderError() As Boolean
  ''' <summary>
  ''' OrderNumber and OrderToken are separate strings, and ITradeCondition looks orders up by each
  ''' one through OrderByNumber and OrderByToken.
  ''' </summary>
  Property OrderNumber() As String
  Property OrderToken() As String
  Property OrderEvent() As IOrder.enuOrderEvent

  Property OrderAction() As IOrder.enuOrderAction
  Property OrderType() As IOrder.enuOrderType
  Property OrderRoute() As String
  Property OrderTIF() As IOrder.enuTimeInForce

  Property Quantity() As Single
  Property QuantityPercent() As Single

  Property OptionRoll() As Integer
  Property OptionExpiration() As Integer
  Property OptionITM() As Boolean
  Property OptionOffset() As IOptionable.enuMoneyOffset
  Property OptionOffsetAmount() As Single
  Property UseWeeklyOptions() As Boolean

  Property OptionContract() As IOption


  ''' <summary>
  ''' Stop and limit offsets each have their own direction and unit, using the same IOrder enums as
  ''' ITradeCondition's multi-leg properties.
  ''' </summary>
  Property StopOffsetDirection() As IOrder.enuOffsetDirection
  Property StopOffsetUnit() As IOrder.enuOffsetUnit
  Property LimitOffsetDirection() As IOrder.enuOffsetDirection
  Property LimitOffsetUnit() As IOrder.enuOffsetUnit
  Property StopOffset() As Double
  Property LimitOffset() As Double
  Property ATRPeriods() As Integer

  Property DateSubmitted() As Date
  Property DateExecuted() As Date
  Property SubmittedPrice() As Double
  Property SubmittedStopPrice() As Double
  Property ExecutedPrice() As Double

  Property TimeLimit() As Integer

  Property Adjusting() As Boolean
  Property AdjustedOffset() As Double

  Property TriggerAtTime() As Boolean
  Property AllorNone() As Boolean
  Property TriggerTime() As Date

  Property StopTriggered() As Boolean

  Property ContractKey() As String
  Property PositionKey() As String

End Interface
