' Declares a named trade plan template that pairs a long ITradePlan with a short one, plus a
' market target, an options class and flags. ToBinary and FromBinary persist it, and Clone copies
' it using the same stop collection and utility inputs that ITradeCondition.Clone takes.
' SetTradeInfo supplies account, quantity and symbol details. Validate and ValidateForStrategies
' check the template.
Option Strict Off
Option Explicit On


Imports System.Runtime.InteropServices


<GuidAttribute("0BAA4D86-D56D-42B9-96A8-8FA85E2FE85E")> _
  Public Interface ITradePlanTemplate

  <GuidAttribute("CC67E7FD-6CE9-4400-AA4F-417AFC7B60A3")> _
  Enum enuTemplateTarget
    enuStocksFutures = 0
    enuOptions
    enuSpreads
  End Enum

  <GuidAttribute("C9472A04-36CD-42C5-91CC-A4143A3D525B")> _
  Enum enuOptionsClass
    enuBullishBearish = 0
    enuNeutral
  End Enum

  Property TemplateName() As String
  Property Target() As enuTemplateTarget

  Property OptionsClass() As enuOptionsClass
  Property CopyLong() As Boolean

  Property StrategyBased() As Boolean

  Property LongPlan() As ITradePlan
  Property ShortPlan() As ITradePlan

  Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
  ''' <summary>
  ''' Unlike the other FromBinary members, the reader comes last, after the same account and symbol
  ''' details that SetTradeInfo takes, minus the quantity.
  ''' </summary>
  Sub FromBinary(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTPExchange As String, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility, ByVal oReader As System.IO.BinaryReader)
  Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradePlanTemplate
  Function CompareTo(ByVal oTemplate As ITradePlanTemplate) As Integer
  Sub SetTradeInfo(ByVal sAccountName As String, ByVal fInitialQuantity As Single, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTPExchange As String)
  ''' <summary>
  ''' Besides the error code and text, this sets bOptionOrderTemplate for the caller.
  ''' </summary>
  Function Validate(ByVal oOrderSupport As IOrderSupport, ByRef bOptionOrderTemplate As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean
  Function ValidateForStrategies(ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean
End Interface
