' Declares the contract for one trade condition: a virtual test (stop, indicator, system or VBA
' rule), a set of broker orders, or both, as enuConditionType selects. A condition is stored with
' ToBinary and FromBinary and copied with Clone; FromBinary and Clone take the same stop
' collection and utility object. During evaluation, TestStop, TestTickStop and the TestVBA members
' hand their results back through ByRef outputs. The order accessors return lists of the
' ITradePlanOrder items the condition holds. Option Strict Off allows late binding and implicit
' narrowing conversions in this file.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices


''' <summary>
''' The fixed GuidAttribute gives the interface a stable COM identity, and COM clients built against
''' it depend on that value not changing.
''' </summary>
<GuidAttribute("B5789A75-8726-4ED6-9311-6C023E16124B")> _
Public Interface ITradeCondition


    Function ConditionSummary() As String
    Function OrdersSummary(ByVal bInTrade As Boolean, ByVal fInitialQuantity As Single, ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal bShortHand As Boolean) As String
    Property ConditionType() As enuConditionType
    Property VirtualType() As enuVirtualType
    Property ConditionMet() As Boolean
    Property Satisfied() As Boolean
    Property DateSatisfied() As Date
    Property DateModified() As Date
    Property PriorDateModified() As Date
    Property Adjusting() As Boolean
    Property AdjustedOffset() As Double
    Property ModifiedEntry() As Double
    Property PriorModifiedEntry() As Double
    ''' <summary>
    ''' Stop is a reserved word in Visual Basic, so the property name has to stay in brackets.
    ''' </summary>
    Property [Stop]() As CStopBase
    ''' <summary>
    ''' TypeStopInfo is a structure, so the getter returns a copy; to change one field, read the
    ''' whole value, change it and assign it back through the setter.
    ''' </summary>
    Property StopInfo() As TypeStopInfo
    Property NextStep() As Integer
    Property VBARule() As String
    Property StopAlwaysActive() As Boolean
    Property SimBasedTesting() As Boolean
    Property TestStopDuringTradingSession() As Boolean
    Property Saved() As Boolean

    Property MultiLegOrder() As Boolean
    Property MultiLegOrderType() As IOrder.enuOrderType
    Property MultiLegOrderTIF() As IOrder.enuTimeInForce
    Property MultiLegOrderLevel() As Double
    Property MultiLegOrderLevelUnit() As IOrder.enuOffsetUnit
    Property MultiLegOffsetDirection() As IOrder.enuOffsetDirection
    Property MultiLegTimeLimit() As Integer

    Sub RefreshStopInfo()

    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    ''' <summary>
    ''' A BinaryReader has no field markers, so this must read values in exactly the order and types
    ''' that ToBinary wrote them.
    ''' </summary>
    Sub FromBinary(ByVal oReader As System.IO.BinaryReader, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility)
    Sub Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oSystemPlot As CSystemPlotBase, ByVal oDisplaySettings As INSDisplaySettings, ByVal anLongScore() As Short, ByVal anShortScore() As Short)
    Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradeCondition
    Function CompareTo(ByVal oTradeCondition As ITradeCondition, ByVal bInvertVBAFormulae As Boolean) As Integer

    ''' <summary>
    ''' The ByRef parameters from nExitRec onward are outputs the implementation sets for the
    ''' caller; note that bActive comes before fThreshold here.
    ''' </summary>
    Function TestStop( _
      ByVal oDP As CNSDPBase _
      , ByVal oIndicators As CIndicatorLibBase _
      , ByVal bLong As Boolean _
      , ByVal nEntryRec As Integer _
      , ByVal dRecentOrderLevel As Double _
      , ByVal anLongAdvisor() As Short _
      , ByVal anShortAdvisor() As Short _
      , ByVal aoPositions() As CPositionInfo _
      , ByRef nExitRec As Integer _
      , ByRef dCurrrentStopLevel As Double _
      , ByRef dNextStopLevel As Double _
      , ByRef bActive As Boolean _
      , ByRef fThreshold As Single _
      , ByRef nExitCode As Integer _
      , ByRef bDirection As Boolean _
      ) As Boolean

    ''' <summary>
    ''' Compared with TestStop, this adds dCurrentClose and nActiveBar and drops nExitCode and
    ''' bDirection. It also takes fThreshold before bActive, the reverse of TestStop, so a
    ''' positional argument list cannot be copied between the two.
    ''' </summary>
    Function TestTickStop( _
      ByVal oDP As CNSDPBase _
      , ByVal oIndicators As CIndicatorLibBase _
      , ByVal bLong As Boolean _
      , ByVal nEntryRec As Integer _
      , ByVal dRecentOrderLevel As Double _
      , ByVal dCurrentClose As Double _
      , ByVal anLongAdvisor() As Short _
      , ByVal anShortAdvisor() As Short _
      , ByVal aoPositions() As CPositionInfo _
      , ByRef nExitRec As Integer _
      , ByRef dCurrentStopLevel As Double _
      , ByRef dNextStopLevel As Double _
      , ByRef fThreshold As Single _
      , ByRef bActive As Boolean _
      , ByRef nActiveBar As Integer _
      ) As Boolean

    Function TestVBA(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nMode As enuMode, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short, ByRef nExitRec As Integer) As Boolean
    ''' <summary>
    ''' The two TestVBA_Strategy overloads differ in shape: this one takes nEntryRec and returns a
    ''' single Boolean plus nExitRec. The next one has neither record parameter and returns a
    ''' Boolean array.
    ''' </summary>
    Function TestVBA_Strategy(ByVal sStrategyName As String, ByVal sBlockID As String, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short, ByRef nExitRec As Integer) As Boolean
    Function TestVBA_Strategy(ByVal sStrategyName As String, ByVal sBlockID As String, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short) As Boolean()

    Function ValidateCondition(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByVal bCustom As Boolean, ByRef sError As String) As Boolean
    Overloads Function HasAdjustableOrders() As Boolean
    Overloads Function OrderByNumber(ByVal sOrderNumber As String) As ITradePlanOrder
    Overloads Function OrderByToken(ByVal sOrderNumber As String) As ITradePlanOrder
    Overloads Sub RemoveOrderByNumber(ByVal sOrderNumber As String)
    Overloads Sub RemoveOrderByToken(ByVal sOrderToken As String)
    Function SubmittedOrders() As List(Of ITradePlanOrder)
    Function ExecutedOrders() As List(Of ITradePlanOrder)
    Function LegOrders(ByVal nLegID As Integer) As List(Of ITradePlanOrder)
    Function Orders() As List(Of ITradePlanOrder)
    Function OrdersCopy() As List(Of ITradePlanOrder)
    Function OrdersCopyOpeningFirst() As List(Of ITradePlanOrder)
    Function OrdersCopyClosingFirst() As List(Of ITradePlanOrder)
    Function OrdersCopyLongFirst() As List(Of ITradePlanOrder)
    Sub Clean()
    Function NeedsCurrentData() As Boolean

    ''' <summary>
    ''' Dim fields in a Structure are Public. asParamNames and afParamValues are Nothing until
    ''' assigned, and copying the structure copies only the array references, so two copies share
    ''' one pair of parameter arrays.
    ''' </summary>
    <GuidAttribute("77E2019E-D9EB-45C6-B2E5-CA1C609A0616")> _
    Structure TypeStopInfo
        Dim sName As String
        Dim nNumParams As Integer
        Dim asParamNames() As String
        Dim afParamValues() As Single
        Dim nEntryCalcOption As INSStops.enuEntryCalcOptions
        Dim bUseClosePrice As Boolean
        Dim nUnit As enuPriceUnit
    End Structure

    <GuidAttribute("33684E64-2896-4054-B1D8-19E2BC288ACB")> _
    Enum enuConditionType
        enuUndefined = 0
        enuVirtual = 1
        enuOrder = 2
        enuBoth = 3
    End Enum

    <GuidAttribute("D17C966A-7D18-46E6-A775-925AEBFDC0C4")> _
    Enum enuVirtualType
        enuNone = -1
        enuStop = 0
        enuIndicator = 1
        enuSystem = 2
        enuVBA = 3
    End Enum

End Interface
