' Declares the shared enumerations for charting, brokerage, data feed, drawing and optimizer code,
' plus one result record. Most enums carry a Guid attribute for a fixed COM identity. Member
' values come either from explicit numbers or by counting up from the previous member. Several
' enums start at 1 rather than 0, so a zero-initialized field then matches no named member. The
' aliases enuChartFieldLastField and enuChartColorLast repeat the final member's value and have to
' be moved when members are appended.
Option Explicit On 
Imports System.Runtime.InteropServices

''Enums, Types / Classes needed throughout the chart.

#Region "Absolute Perf                                                                                          ormance"

''' <summary>
''' nNumValues is a separate count; nothing here ties it to the length of afValues. The array is
''' also shared between copies of the structure.
''' </summary>
<Guid("A24BBD02-326F-4286-BAB9-4EBF3E497455")> Public Structure TypeResult
	Public sItem As String
	Public nNumValues As Integer
	Public afValues() As Single
End Structure

#End Region

#Region "Generic Enums / Types."


''' <summary>
''' Numbering starts at 1, giving values 1 to 4, so a field left at its default of 0 matches no
''' member.
''' </summary>
<Guid("CA8398B9-95B0-4127-A395-1DDF431EB318")> Public Enum enuChartSpeed
	enuAnalyzeEntireChart = 1
	enuVoteLineOnly
	enuCacheSignals
	enuFocusListSignalOnly
End Enum

#End Region

#Region "IB Enums"

<Guid("2D0232B6-07E8-4680-99A5-D9CEC197D05F")> Public Enum enuBrokerService
	enuBrokerServiceOrder = 0
	enuBrokerServicePrices
	enuBrokerServiceAll
End Enum

''' <summary>
''' Members count up from enuIBPriceTickNone = 0, so enuSPXHighTick is 12. The algo and generic tick
''' enums below follow the same scheme and end at 14 and 16.
''' </summary>
<Guid("FE18EBEB-1694-45E9-B0C1-FF4AC35D95E6")> Public Enum enuIBPriceTicks
	enuIBPriceTickNone = 0
	enuBidPriceTick
	enuAskPriceTick
	enuLastPriceTick
	enuHighPriceTick
	enuLowPriceTick
	enuCloseTick
	enuBidSizeTick
	enuAskSizeTick
	enuVolumeTick
	enuSPXOpenTick
	enuSPXLowTick
	enuSPXHighTick
End Enum

<Guid("8A082C33-BC48-46AC-8A32-A75FF44AB05B")> Public Enum enuIBAlgoDeviceTicks
	enuIBAlgoDeviceTickNone = 0
	enuOptionBidEqPrice
	enuOptionAskEqPrice
	enuOptionLastEqPrice
	enuOptionModelEqPrice
	enuHistoricalSigma
	enuHistoricalVolatility
	enuForward
	enu30DayImpliedVolatility
	enu60DayImpliedVolatility
	enu90DayImpliedVolatility
	enu120DayImpliedVolatility
	enu150DayImpliedVolatility
	enu180DayImpliedVolatility
	enu365DayImpliedVolatility
End Enum

<Guid("8AAD64D6-788B-4F32-998F-0C469D6A6CA7")> Public Enum enuIBGenericDeviceTicks
	enuIBGenericDeviceTickNone = 0
	enuRTVolume
	enuShortable
	enuOptionImpliedVol
	enuOptionBidExch
	enuOptionAskExch
	enuOptionLastExch
	enuOptionVolume
	enuOptionOpenInterest
	enuOptionHistoricalVol
	enuOptionBidImpliedVol
	enuOptionAskImpliedVol
	enuOptionImpliedVol2
	enuAuctionVolume
	enuAuctionPrice
	enuAuctionImbalance
	enuRegulatoryFee
End Enum


''' <summary>
''' Every member has an explicit value, so the order of the list has no effect. Success is 0 and
''' every failure is negative, so a result can be tested with less than zero. No member has a value
''' from -61 to -69.
''' </summary>
<Guid("4B8E9595-39F7-4F80-B29A-9259956A1F2F")> Public Enum enuErrorCode
	enuSuccess = 0
	enuErrorServerBusy = -1
	enuErrorTooManyConnections = -2
	enuErrorAlreadyConnected = -3
	enuErrorWrongUserName = -4
	enuErrorWrongPassword = -5
	enuErrorWrongUserNamePassword = -6
	enuErrorClosedByAdmin = -7
	enuErrorServerNotAvailable = -8
	enuErrorNotEntitled = -9
	enuErrorAddressChange = -10
	enuErrorNotEndOfDay = -11
	enuErrorNotConnected = -12
	enuErrorMemoryAlloc = -13
	enuErrorNotSupported = -14
	enuErrorNotInitialized = -15
	enuErrorInvalidParam = -16
	enuErrorInvalidHostAddress = -17
	enuErrorConnRefused = -18
	enuErrorWinsock = -19
	enuErrorProxy = -20
	enuErrorServerClosed = -21
	enuErrorTooManySymbols = -22
	enuErrorInvalidSymbol = -23
	enuErrorConnectTimeout = -24
	enuErrorLoginCancelledByUser = -25
	enuErrorInvalidProgID = -26
	enuErrorUnknown = -27
	enuErrorAccountViolation = -28
	enuErrorBadResponse = -29
	enuErrorBadData = -30
	enuErrorFatal = -31
	enuErrorComponentNotRegistered = -32
	enuErrorPasswordLockedTooManyLoginFailures = -33
	enuErrorPasswordExpired = -34
	enuErrorAccessDenied = -35
	enuErrorAPINotInstalled = -36
	enuErrorAPIInstallationCorrupted = -37
	enuErrorAPIIncorrectVersion = -38
	enuErrorUserWorkOffline = -39
	enuErrorAPIInstallationEnforced = -40
	enuErrorProgramaticDisconnect = -41
	enuErrorBadProductId = -42
	enuErrorSlaveRetryingConnection = -43
	enuErrorDisconnectedFromStreamingServer = -44
	enuErrorDisconnectedFromHistoryServer = -45
	enuErrorStreamingServerConnection = -46
	enuErrorHistoryServerConnection = -47
	enuErrorStreamingServerCRC = -48
	enuErrorHistoryServerCRC = -49
	enuErrorStreamingServerDropPacket = -50
	enuErrorHistoryServerDropPacket = -51
	enuErrorStreamingServerDataLen = -52
	enuErrorHistoryServerDataLen = -53
	enuErrorStreamingServerDropRequestOut = -54
	enuErrorHistoryServerDropRequestOut = -55
	enuErrorStreamingServerDropRequestIn = -56
	enuErrorHistoryServerDropRequestIn = -57
	enuErrorStreamingServerSlaveRetryConnection = -58
	enuErrorHistoryServerSlaveRetryConnection = -59
	enuErrorStreamingServerServerFull = -60
	enuErrorHistoryServerServerFull = -70
	enuErrorStreamingServerStackFull = -71
	enuErrorHistoryServerStackFull = -72
	enuErrorStreamingServerUnknown = -73
	enuErrorHistoryServerUnknown = -74
	enuErrorSetServerInsterestTimeout = -75
End Enum

#End Region


#Region "Enums for Rollover, Portfolio, FollowList, PositionMgr, Run When"
''' <summary>
''' Starts at 1, so enuAccountValuesNetLiquidation is 19 and 0 names no member.
''' </summary>
<Guid("EFFBC433-A6D1-47A2-B337-602977A8E6D5")> Public Enum enuAccountValues
	enuAccountValuesCashBalance = 1
	enuAccountValuesAccountValue
	enuAccountValuesStockValue
	enuAccountValuesAvailableCash
	enuAccountValuesAvailableCashwoOpenOrders
    enuAccountValuesAvailableCashForWithDrawal
    enuAccountValuesAvailableCashForWithDrawalwoOpenOrders
    enuAccountValuesStockBuyingPower
	enuAccountValuesStockBuyingPowerwoOpenOrders
	enuAccountValuesStockDayTradingBuyingPower
	enuAccountValuesOptionBuyingPower
    enuAccountValuesOptionValue
    enuAccountValuesMarginableEquity
	enuAccountValuesEquityWithLoan
	enuAccountValuesInitMarginReq
    enuAccountValuesUnalteredInitMarginReq
    enuAccountValuesMaintMarginReq
	enuAccountValuesUnalteredMaintMarginReq
	enuAccountValuesNetLiquidation
   End Enum

''' <summary>
''' Values run from 1 for Bought to 7 for Other.
''' </summary>
<Guid("D10E811F-CA3A-4CCC-A2E4-33519434E8D5")> Public Enum enuBrokerHistory
	enuBrokerHistoryBought = 1
	enuBrokerHistorySold
	enuBrokerHistoryCashDividend
	enuBrokerHistoryCredit
	enuBrokerHistoryMargin
	enuBrokerHistoryOrderFlowRebate
	enuBrokerHistoryOther
End Enum

#End Region

#Region "Enums for Rollover, Selection, Options, Strategy Building"
''' <summary>
''' Here enuNone is 1, while enuCommandId.enuNone and enuAnalyzedStrategies.enuNone are 0.
''' References need the enum name to pick the right one.
''' </summary>
<Guid("EFA23976-7ACD-47EF-B6C2-73FC33F154D2")> Public Enum enuBadTicksFilter
	enuNone = 1
	enuDefault
	enuVT7
	enuOT2008
End Enum

<Guid("7A0ABC7C-4E32-47D4-A8D1-25DF06DED577")> Public Enum enuCalculationMethod
	enuCalculationMethodNet = 0
	enuCalculationMethodPercent
	enuCalculationMethodSharesBased ' per share or contract (039 CTesting's commissions)
End Enum

''' <summary>
''' Starts at 1: enuShareContract is 1 and enuTrade is 2.
''' </summary>
<Guid("6C82A969-30FD-4477-A193-8A08569C93DA")> Public Enum enuCommissionReference
	enuShareContract = 1
	enuTrade
End Enum


''' <summary>
''' Values run 0 to 3, so bar by bar is the zero default.
''' </summary>
<Guid("B97A4008-708C-4711-9757-EF88F01C6A38")> Public Enum enuFastRealTime
	enuFastRealTime_BarByBar
	enuFastRealTime_SecondBySecond
	enuFastRealTime_ThirdBySecond
	enuFastRealTime_HalfBySecond
End Enum

#End Region

#Region "Translated Data Types used by the user."

''' <summary>
''' enuChartFieldNone sits at -1 so that real fields start at 0. Counting up from Open = 0 puts
''' enuChartFieldBarEnds at 33, so a range from 0 to enuChartFieldLastField covers 34 fields.
''' </summary>
<Guid("038E7DC3-7D4B-4EA4-9BF6-618E297DA1EA")> Public Enum enuChartField
	enuChartFieldNone = -1
	enuChartFieldOpen = 0
	enuChartFieldHigh
	enuChartFieldLow
	enuChartFieldLast
	enuChartFieldPrevClose
	enuChartFieldVolume
	enuChartFieldOpenInt
	enuChartFieldNet
	enuChartFieldNetPct
	enuChartField52WeekHigh
	enuChartField52WeekLow
	enuChartFieldTradeTime
	enuChartFieldTradeSize
	enuChartFieldBidIndicator
	enuChartFieldBid
	enuChartFieldAsk
	enuChartFieldBidSize
	enuChartFieldAskSize
    enuChartFieldBidExchange
    enuChartFieldAskExchange
    enuChartFieldBarOpen
    enuChartFieldBarHigh
    enuChartFieldBarLow
    enuChartFieldBarClose
    enuChartFieldBarPrevClose
    enuChartFieldBarVolume
    enuChartFieldBarNet
    enuChartFieldBarNetPct
	enuChartFieldSymbol
	enuChartFieldCountry
	enuChartFieldExchange
    enuChartFieldType
    enuChartFieldClose
    enuChartFieldBarEnds
    ''' <summary>
    ''' This alias has the value 33. A member appended after enuChartFieldBarEnds would fall beyond
    ''' it unless the alias is moved to the new last member.
    ''' </summary>
    enuChartFieldLastField = enuChartFieldBarEnds
End Enum

''' <summary>
''' Counts up from enuSymbolField_None = 0 to enuSymbolField_Status = 10.
''' </summary>
<Guid("13F4466B-87A1-448B-B54C-01D49431BC40")> Public Enum enuSymbolFields
	enuSymbolField_None = 0
	enuSymbolField_StartDate
	enuSymbolField_EndDate
	enuSymbolField_Open
	enuSymbolField_High
	enuSymbolField_Low
    enuSymbolField_Close
    enuSymbolField_PrevClose
    enuSymbolField_Volume
    enuSymbolField_OpenInt
    enuSymbolField_Status
End Enum


#End Region

#Region " Followlist related Enums "

''' <summary>
''' This enum has no Guid attribute. The retired first member holds 0, so NoCorner keeps 1 and Scale
''' keeps 4, and a zero-initialized field reads as Obsolete.
''' </summary>
Public Enum enuPCDChartZoneCornerSetting
    Obsolete ' no longer used
    enuPCDChartZoneCornerSetting_NoCorner
    enuPCDChartZoneCornerSetting_Grid
    enuPCDChartZoneCornerSetting_TimeScale
    enuPCDChartZoneCornerSetting_Scale
End Enum
#End Region

#Region " Old (Be Careful with these values, are used in the .Version file and should not be modified beside adding extra entries with a new number. "
''' <summary>
''' Implicitly numbered, so enuDeleteNRecords is 0 and enuDeleteAll is 2 only as long as the order
''' stays.
''' </summary>
<Guid("2957C310-2272-4D7A-A9F6-9BB651D9EF9E")> Public Enum enuDeleteData
	enuDeleteNRecords = 0
	enuDeletePastDate
	enuDeleteAll
End Enum
#End Region

#Region "Enum Halts"
''' <summary>
''' Enumeration for halts (only 2 at the moment)
''' </summary>
''' <remarks>Execution must be the smaller one, never larger.</remarks>
<Guid("BB22EC89-BDC2-40BB-ACE6-885E5EFCE6E0")>
Public Enum EnumHaltFilters
    ''' <summary>
    ''' Values are explicit, so the rule in the remarks holds by number: HaltedForExecution at 1 is
    ''' below HaltedForAnalysis at 2.
    ''' </summary>
    NoHalt = 0
    HaltedForExecution = 1
    HaltedForAnalysis = 2
End Enum
#End Region

#Region "Enum ThrottleTrade"
''' <summary>
''' enuDirectionDown is 0, so a default field reads as down.
''' </summary>
<Guid("2CB3A08F-4691-4550-B8AA-D4F7A07C773F")> Public Enum enuDirection
	enuDirectionDown
	enuDirectionUp
End Enum

''' <summary>
''' Implicit values run 0 to 4, from TimeFrame to SubGroup.
''' </summary>
<Guid("4FC6CD39-4F79-4250-ABDB-704D2832CF8F")> Public Enum enuDPConfirmation
    enuDPConfirmationTimeFrame
    enuDPConfirmationIndex
    enuDPConfirmationSector
    enuDPConfirmationGroup
    enuDPConfirmationSubGroup
End Enum

<Guid("6F4EE794-F0FB-4B05-8146-7A2212470733")> Public Enum enuBasketType
	enuBasketTypeEquallyWeighted = 1
	enuBasketTypeIndividual
End Enum

#End Region


#Region "Rollover"
''' <summary>
''' enuDefineSingleSymbolAllocation is 0 and is therefore the default.
''' </summary>
<Guid("B35FBA74-FB61-408F-91FE-B0C625F5E853")> Public Enum enuAllocationMode
	enuDefineSingleSymbolAllocation = 0
	enuDefineBuyingPower
End Enum
#End Region

#Region "Enums for Datafeed and Realtime"

''' <summary>
''' Starts at 1, so values run 1 through 12, with enuDPCalculationDynamicTarget at 12; 0 names no
''' calculation.
''' </summary>
<Guid("5B558F17-C771-439A-8C6E-5A175BF8AAFB")> Public Enum enuDPCalculationType
    enuDPCalculationTypeVolatility = 1
    enuDPCalculationTypeTrendLines
    enuDPCalculationTypePivotPoints
    enuDPCalculationTypeMedian
    enuDPCalculationTypeSimpleMovAvg
    enuDPCalculationTypeCOTNetLongData
    enuDPCalculationTypePointAndFigure
    enuDPCalculationSWLevels
    enuDPCalculationEquityCurve
    enuDPCalculationOptionPLCurve
    enuDPCalculationWildersPivots
    enuDPCalculationDynamicTarget
End Enum

''' <summary>
''' Numbering runs unbroken across both groups: enuRTData_Initialize is 6 and eSymbolUpdate through
''' eParamStringUpdate are 7 to 11. Inserting a member in the first group renumbers the second.
''' </summary>
<Guid("8E7CA5A3-7F25-4F5C-B004-2B1B861E3250")> Public Enum enuDataChangedType
    enuRTData_SeizeDPUsage = 1
    enuRTData_DPChanged
    enuRTData_ReduceBarsPC
    enuRTData_StatusChanged
    enuRTData_StatusChangedPC ' same as above but calls ReduceApplication Charts afterwards
    enuRTData_Initialize ' 015 CRTData: a period's series was (re)loaded
    ' 015 CAnalyze: the symbol's settings, an indicator, the signal statistics, the chart cursor or a parameter string changed
    eSymbolUpdate
    eIndicatorUpdate
    eSignalStatsUpdate
    eCursorLevelUpdate
    eParamStringUpdate
End Enum

#End Region

#Region "Enums for AutoTrainer / Optimizer / Model settings."

<Guid("8FDC6A6E-88F1-4FF3-91F6-DFFD8A15099F")> Public Enum enuAnalyzedStrategies
    enuNone = 0
    enuAll = 1
    enuSpecified = 2
End Enum

''' <summary>
''' Values are explicit from 0 to 2; enuAITrainNone is the zero default.
''' </summary>
<Guid("0F3B7943-5B69-4769-A8FE-809C1210169E")> Public Enum enuAITrain
    enuAITrainNone = 0
    enuAITrainResumeTraining = 1
    enuAITrainFull = 2
End Enum

''' <summary>
''' Starts at 1, so enuIntervalSignalGenerated is 4.
''' </summary>
<Guid("2CBE872E-154A-46E3-AB6F-43FA1739D491")> Public Enum enuPopup
    enuChartAnnouncment = 1
    enuToDoListReminder
    enuChartGroupCrossed
	enuIntervalSignalGenerated
End Enum
#End Region

#Region "Enums for OTZip, ShrinkAtRuntime, Print Manager and others."
''' <summary>
''' Values run 1 to 6. enuChartColorLast aliases the black-and-white scheme at 6, so counting from 1
''' to enuChartColorLast covers all six schemes.
''' </summary>
<Guid("7EC096E6-6CF6-47FC-ABCE-642CE90F4B5F")> Public Enum enuChartColorScheme
	enuChartColorSchemeCustom = 1 ' IMPORTANT: This must match the order of tabs in the color scheme toggle
	enuChartColorSchemeNormal
	enuChartColorSchemeGrey
	enuChartColorSchemeReversed
	enuChartColorSchemeClasssicOT
    enuChartColorSchemeBlackWhite
	enuChartColorLast = enuChartColorSchemeBlackWhite
End Enum

''' <summary>
''' Implicit values run 0 to 3, with full size as the zero default.
''' </summary>
<Guid("817B5A61-DE82-4474-8409-FCF53A02EA24")> Public Enum enuPrintSizeMode
    enuShrinkAtRuntimeFullSize
    enuShrinkAtRuntimeHalf
    enuShrinkAtRuntimeQuarter
    enuShrinkAtRuntimeCustom
End Enum

#End Region

#Region "Drawings"
<Guid("5E5D5E99-FF3A-49FC-810E-E20DF4903539")> Public Enum enuSDPointerType
    enuSDPTLine
    enuSDPTFib
    enuSDPTBoth
End Enum

''' <summary>
''' The two retired members keep enuFibonacciTargetPoint_MiddlePercentage at 2 and
''' enuFibonacciTargetPoint_FibonacciNumbers at 3; dropping them would renumber both.
''' </summary>
<Guid("AAD58C4E-446B-43DA-8A1C-6EE7DC75DD2E")> Public Enum enuFibonacciTargetPoint
    enuFibonacciTargetPoint_Top                 ' index now longer used
    enuFibonacciTargetPoint_Bottom              ' index now longer used
    enuFibonacciTargetPoint_MiddlePercentage
    enuFibonacciTargetPoint_FibonacciNumbers
End Enum

''' <summary>
''' Counting from enuDrawPointer = 0, enuDrawEightsAlert ends at 37. Members without the enuDraw
''' prefix, such as enuPitchfork, take their place in the count like the rest.
''' </summary>
<Guid("C714FB01-D8A6-4027-990A-B0E65F8842C8")> Public Enum enuDrawCommand
	enuDrawPointer = 0
	enuDrawSupport
	enuDrawRay
	enuDrawLine
	enuDrawSegment
	enuDrawAlert
	enuDrawEights
	enuDrawFibonacciRetracement
	enuDrawRewardRisk
	enuDrawText
	enuDrawLongSignal
	enuDrawShortSignal
	enuDrawReinforcingLongSignal
	enuDrawReinforcingShortSignal
	enuDrawDelete
	enuDrawPriceMagnet
	enuDrawProp
	enuDrawPublish
	enuDrawFulcrum
	enuRegressionChannel
	enuPitchfork
	enuFibonacciArc
	enuGannFan
    enuTironeLevels
    enuDrawCycleLines
    enuDrawFibonacciExt
    enuDrawArc
    enuDrawEllipse
    enuDrawRectangle
    enuDrawParallelLines
    enuDrawVLine
    enuDrawArrow
    enuDrawTarget
    enuDrawInRange
    enuDrawOutRange
    enuDrawSineWave
    enuDrawSupResAlert
    enuDrawEightsAlert
End Enum

''' <summary>
''' enuTrendUp is 0, so a zero-initialized direction reads as up rather than none; enuTrendNone is
''' 2.
''' </summary>
<Guid("EF17F0CB-9C37-4A72-B18D-509972D48448")> Public Enum enuSDTrendDirection
    enuTrendUp
    enuTrendDown
    enuTrendNone
End Enum

<Guid("7CC0ED00-F42A-47F8-B46A-BE8D24CEE54D")> Public Enum enuSRLevel
    enuSupport
    enuResistance
End Enum

#End Region

#Region "Enums for Patterns"

#End Region

#Region "Enums for Balance Of Power PatternnNotes Confluence etc."

''' <summary>
''' Implicit values run from enuMonthly at 0 to enuUnknown at 5.
''' </summary>
<Guid("57B1521E-6333-4016-8382-113A79844E62")>
Public Enum enuPeriodicity_OBSOLETE
    enuMonthly = 0
    enuWeekly
    enuDaily
    enuHourly
    enuCustom
    enuUnknown
End Enum

#End Region

#Region " Other Enums"


<Guid("D40B9337-9293-45E8-8E2B-3270E9BAF722")> Public Enum enuBarPos
	enuBarPosLeft = 0
	enuBarPosMiddle
	enuBarPosRight
End Enum

<Guid("98588312-E885-4B4D-A1E3-2E164023B657")> Public Enum enuYScaleMode
	enuYScale_Fundamental
	enuYScale_COT
	enuYScale_Max
End Enum

''' <summary>
''' Bar is 0 and therefore the default; Auto is 3.
''' </summary>
<Guid("5B5F30EF-1CFD-4C3B-9E25-F178CF76FC30")> Public Enum enuChartType
    enuChartTypeBar = 0
    enuChartTypeCandle
	enuChartTypeLine
	enuChartTypeAuto
End Enum


''' <summary>
''' Values run 0 to 3, with enuBoxStyleBoth at 3.
''' </summary>
<Guid("9848A84B-9F36-4B6B-9196-83140C277282")> Public Enum enuBoxStyle
	enuBoxStyleNone = 0
	enuBoxStyleSimple
	enuBoxStyleX
	enuBoxStyleBoth
End Enum

#End Region
