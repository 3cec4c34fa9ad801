' Holds the mutable state of a trade plan as plain public fields with no logic of their own.
' CTradePlanData carries plan, step, condition, price-level and integer marker fields, and keeps
' per-position details as CTradePlanPosition objects in a sorted list with integer keys.
Imports DrasaDex


''' <summary>
''' Data for one position, with no constructor, so every object field starts as Nothing and every
''' number as zero.
''' </summary>
Friend Class CTradePlanPosition
  Public sSymbol As String
  Public sCountry As String
  Public sExchange As String
  Public nSymbolType As enuSymbolType

  Public oSymbolX As CSymbolX
  Public oProfitData As IProfitData
  Public nLegID As Integer
  Public nOrderClass As IOrder.enuOrderClass
  Public fClosableQuantity As Single
  Public fPrevOrderPrice As Single
  Public fLastOrderPrice As Single
  Public fUnderlyerAtEntry As Single

  Public nLastOrderRec As Integer
  ''' <summary>
  ''' These arrays start as Nothing; code must allocate them with ReDim before indexing, or access
  ''' throws.
  ''' </summary>
  Public afReturnNet() As Single
  Public afReturnGross() As Single
  Public afTimeWidth() As Single
  Public afAmountInvested() As Single
  Public nNumPlanExits As Integer
  Public nExpirationRec As Integer

  ''' <summary>
  ''' Stored as Double, unlike the Single order prices above, so comparisons between them can differ
  ''' in low digits.
  ''' </summary>
  Public dEntryPrice As Double
  Public nNumOrders As Integer
End Class

Friend Class CTradePlanData
  Public oBasePlan As ITradePlan
  Public oTradePlan As ITradePlan
  Public oCurrentStep As ITradeStep
  Public oCurrentCondition As ITradeCondition
  Public oDP As CNSDPBase
  Public oOTDP As IOTDP
  Public oStrategyOrder As COrderStrategy
  ''' <summary>
  ''' SortedList keeps keys in ascending order, and Add throws on a duplicate key, so each key can
  ''' map to only one position.
  ''' </summary>
  Public colPositions As SortedList(Of Integer, CTradePlanPosition)
  Public colOptionData As SortedList(Of Integer, DrasaDex.IOptionContract)
  Public tCommissions As TypeTradeCommissions
  ''' <summary>
  ''' Not allocated here, so it stays Nothing until assigned.
  ''' </summary>
  Public aoPositions() As CPositionInfo
  Public bAnyOpenPosition As Boolean
  Public bCancelledEntry As Boolean
  Public bExpired As Boolean
  Public bLossStop As Boolean
  Public bPositionStop As Boolean
  Public bDirection As Boolean
  Public dCurrentVirtualLevel As Double
  Public dCurrentOrderLevel As Double
  Public dStopPrice As Double
  Public dLimitPrice As Double
  Public dMarketStopPrice As Double
  Public anShortScore() As Short
  Public anLongScore() As Short
  Public nPrevStep As Integer
  Public nUnderlyerLegID As Integer
  Public nSigRec As Integer
  Public nVirtualExecutedRec As Integer
  Public nVirtualExitCode As Integer
  Public nOrderExecutedRec As Integer
  Public nTimeoutRec As Integer
  Public nNextStep As Integer
  Public nStartRec As Integer
  Public nEndRec As Integer
  Public nRec As Integer
  Public nPlotEndRec As Integer
  Public nNumBarsPerYear As Integer
  Public nNumPlanOrders As Integer
  Public nFinalExitRec As Integer
  Public nFinalExitCode As Integer
  Public fEntryValue As Single
  Public sCondition As String
  Public sUniqueID As String
  Public sStrategyName As String
End Class
