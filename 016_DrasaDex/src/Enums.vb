Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Keep each Guid unchanged and unique, because it fixes the enum's identity in COM type
''' information.
''' </summary>
<Guid("58FD1372-DCF1-4FFA-9347-C8EA475F5E8E")>
Public Enum enuGlobalCurrencyIndicator
    enuInvalid = 0
    enuGlobalCurrencyBase = 1
    enuGlobalCurrencyCounter = 2
    enuGlobalCurrencyNotPresent = 3
End Enum

<Guid("6AB180A9-9806-4390-9AC8-548E5DFF0705")>
Public Enum enuNTBCalcPrice
    enuInvalid = 0

    enuClose = 1

    enuHighLow = 2

    enuOpenHighLowClose = 3

End Enum

''' <summary>
''' Specifies the keys masks used in a Key event. A mask is a suite of bits
''' occupying a known position into a longword, used to selectively extract
''' parts from the value - Beware : Make sure you use the correct parts and
''' do not interpret a combination of masked values as a single value!
''' </summary>
<Guid("F61E2207-AB46-4C9C-8DC3-9784394D56CB")>
Public Enum enuKeyMasks
    ''' <summary>
    ''' These are bits. Shift plus Ctrl arrives as 3, so test each key with And rather than
    ''' comparing for equality.
    ''' </summary>
    enuShiftMask = 1
    enuCtrlMask = 2
    enuAltMask = 4
End Enum


''' <summary>
''' Specifies the locking to be set on a tool window.
''' </summary>
<Guid("114A7876-386F-4671-9877-8B8F40324E59")>
Public Enum enuLockType
    ''' <summary>
    ''' Lock on current symbol.
    ''' </summary>
    enuLockSymbolCurrent
    ''' <summary>
    ''' Lock on symbol's sector.
    ''' </summary>
    enuLockSymbolSector
    ''' <summary>
    ''' Lock on symbol's group.
    ''' </summary>
    enuLockSymbolGroup
    ''' <summary>
    ''' Lock on symbol's subgroup.
    ''' </summary>
    enuLockSymbolSubGroup
    ''' <summary>
    ''' Lock on symbol's index.
    ''' </summary>
    enuLockSymbolIndex
    ''' <summary>
    ''' Lock on symbol's symbol.
    ''' </summary>
    enuLockSymbolSymbol
End Enum

''' <summary>
''' Specifies the modes used by Strategy Laboratory
''' </summary>

<Guid("FD70F0A2-7173-40AF-B89F-B98357A28FB1")>
Public Enum enuMode
    ''' <summary>
    ''' Values are positional, ending at 11 for HOT_STRATEGY_FINDER_MODE, so a mode inserted
    ''' mid-list renumbers the modes after it.
    ''' </summary>
    STARTUP_MODE = 0
    REAL_MODE
    LAB_MODE
    GAME_MODE
    AUTO_MODE
    WELCOME_MODE
    MARKET_MODE
    SIGNALS_MODE
    TRADES_MODE
    REMOTE_MODE
    SIMULATION_MODE
    HOT_STRATEGY_FINDER_MODE
    ImRdWrOnly ' OTUtility2016.CMsgBox.MessageBox: centre the box on the window given
    AUDIT_MODE ' 014 CDrawFulcrum: audit and review read the newest bar like real trading
    REVIEW_MODE
    EOD_MODE ' 015 CRTData: end-of-day data only, no realtime feed
    COT_MODE ' 015 CRTData: the COT update run, which loads no realtime data
    UPDATE_MODE ' 015 CDPMgr: the data update run
    PREDICTOR_TRAINING_MODE ' 015 CAnalyze: training the predictors, which analyzes symbols off the focus list too
    ' 041 mdiMain: the main window's own states besides the operating modes (menus enabled by state)
    en_Init
    en_Evaluate
    en_Closing
    en_ProfileMode
    en_NewSessionCheck
    en_PaperTrade_CopyDB
    en_Optimize
    en_ExchangeMode
    OTResearchUserLimited
    ' The chart's modes of the other editions (041's chart reads them)
    Compare
    enuModeDisabled
    enuModeScroll
    enuModeZoom
    enuModeOmniVest
    enuModeOTChartUrlLoader
    enuModeAnalysis
    modeDisableBalance
    modeDisableCharts
    modeSimpleSheet
    ' 041 CDynamicTrendManager: the program run as a library by another program (the API editions), which draws nothing
    OTAPI
    MKCAPI
    ' 041 frmChartOptions: the dialog opened to add a template (not to edit one)
    Add
End Enum

''' <summary>
''' Specifies the buttons on a mouse.
''' </summary>
<Guid("A4FD1249-0E6D-4DEE-9B6F-464265C2D1E0")>
Public Enum enuMouseButtons
    ''' <summary>
    ''' The left button on a mouse.
    ''' </summary>
    enuLeftButton = 1
    ''' <summary>
    ''' The right button on a mouse.
    ''' </summary>
    enuRightButton = 2
    ''' <summary>
    ''' The middle button on a mouse.
    ''' </summary>
    enuMiddleButton = 4
    ' No button pressed (a move).
    enuNoButton = 0
End Enum
''' <summary>
''' FilledWithClose is 0, so an unassigned fill type reads as a close fill. No member means unset.
''' </summary>
Public Enum enuFilledPriceType

    'Bar was Filled With a Close Order
    FilledWithClose = 0

    'Bar was Filled With an Open Order
    FilledWithOpen = 1

    'Bar was Filled With a Stop Order
    FilledWithStop = 2

    'Bar was Filled With a Limit Order
    FilledWithLimit = 3

End Enum
''' <summary>
''' Specifies the Modeling data will be updated 
''' </summary>

<Guid("9A51BFF3-70D8-4101-849E-37B17BE29AE8")>
Public Enum enuModelingDataUpdate
    enuInvalid
    enuOnFirstUse
    enuOpenProfile
    enuManual
End Enum

Public Enum enuMoneyZoneBoundaries
    enuDefault
    enuWeekly
    enuMonthly
    enuQuartly
End Enum

<Guid("94824DDF-2BC2-4A20-BF34-F1F91D8ED671")>
Public Enum enuOptionType
    enuUnknown
    enuWeekly
    enuRegular
    enuQuarterly

End Enum

<Guid("A235D34C-838C-4725-AB5F-D9FD3B7552B7")>
Public Enum enuPeriodicity

    ''' <summary>
    ''' Negative members are chart styles and positive ones are time-based bars, with ticks as 0 and
    ''' &amp;HFF for all. Every member after enuPeriodThreeLineBreak takes its value by counting up
    ''' from -3, so inserting or removing one shifts everything after it.
    ''' </summary>
    enuPeriodInvalid = -100
    enuPeriodHeikinAshi = -7
    enuPeriodPointAndFigure = -6
    enuPeriodRenko = -5
    enuPeriodKagi = -4
    enuPeriodThreeLineBreak = -3

    ''' <summary>
    ''' Range is -2, Volume is -1 and Ticks is 0.
    ''' </summary>
    enuPeriodRange
    enuPeriodVolume
    enuPeriodTicks

    ''' <summary>
    ''' Minutes is 1, Daily 2, Weekly 3, Monthly 4, Quarterly 5 and Yearly 6.
    ''' </summary>
    enuPeriodMinutes
    enuPeriodDaily
    enuPeriodWeekly
    enuPeriodMonthly
    enuPeriodQuarterly
    enuPeriodYearly
    ''' <summary>
    ''' 255 lies far above Yearly (6), so adding a time periodicity below it does not collide with
    ''' it.
    ''' </summary>
    enuPeriodAll = &HFF
    ' 041 CDynamicTrendManager's timeframe codes S, E and X: spread bars and equivolume (aggregated or not)
    enuPeriodSpread
    enuPeriodEquivolumeAggregated
    enuPeriodEquivolume

End Enum

''' <summary>
''' Specifies the types of Graph
''' </summary>
<Guid("13C65389-398E-4A82-9CC6-EC7180C9875E")>
Public Enum enuGraphType
    enuGraphTypeOther
    enuGraphTypeText
    enuGraphTypeLine
    enuGraphTypeSegment
    enuGraphTypeRay
    enuGraphTypeSupport
    enuGraphTypeSystem
    ''' <summary>
    ''' The explicit 7 matches the value the count would give anyway. Inserting a member above it
    ''' would silently give two members the value 7.
    ''' </summary>
    enuGraphTypeEights = 7
    enuGraphTypeAlert
    enuGraphTypeSignalsArray
    enuGraphTypeSignal
    enuGraphTypeZigZag
    enuGraphTypeFibonacciRetracement
    enuGraphTypeRewardRisk
    enuGraphTypePatternAssistant
    enuGraphTypeChart
    enuGraphTypeEquityCurve
    enuGraphTypeFulcrum
    enuGraphTypeStrategyFinderCurve
    ''' <summary>
    ''' Pitchfork (19) and RegressionChannel (20) are pinned the same way as Eights. Members after
    ''' them count on from 20, so FibonacciArc is 21.
    ''' </summary>
    enuGraphTypePitchfork = 19
    enuGraphTypeRegressionChannel = 20
    enuGraphTypeFibonacciArc
    enuGraphTypeGannFan
    enuGraphTypeTironeLevels
    enuGraphTypeCycleLines
    enuGraphTypeFibonacciExt
    enuGraphTypeRectangle
    enuGraphTypeEllipse
    enuGraphTypeArc
    enuGraphTypeParallelLines
    enuGraphTypeArrow
    enuGraphTypeVLine
    enuGraphTypeTarget
    enuGraphTypeInsideRange
    enuGraphTypeOutsideRange
    enuGraphTypeSineWave
    ' Line kinds of the drawing tools and their settings dialog (014).
    enuGraphTypeDashedHLine
    enuGraphTypeHLine
    enuGraphTypeSquareRoot
    enuGraphTypeReturnLine
    enuGraphTypeBranchLine
    enuGraphTypeELine
    enuGraphTypeOutsideBar
    enuGraphTypeFibonacciFan
    enuGraphTypeEnvelope
    enuGraphTypeChartPatternEx
    enuGraphTypeThresholdEx
    enuGraphTypeBasicLine
    enuGraphTypeNewsMarker
    enuGraphTypeIndicator
    enuGraphTypeLineStudy
End Enum

<Guid("22A39AAD-907D-4AF0-909E-E927136337C4")>
Public Enum enuGraphProp
    ''' <summary>
    ''' All values are negative, so they cannot coincide with the non-negative members of
    ''' enuOutRangeProp, enuPitchforkProp or enuFulcrumProp.
    ''' </summary>
    enuGraphPropChartZone = -9999
    enuGraphPropDataPeriod = -9998
    enuGraphPropDataCompression = -9997
    enuGraphType = -9996
    enuGraphActive = -9995
    enuGraphPoints = -9994
    enuGraphTPExchange = -9993
    enuGraphPropShowAcrossAllTimeframes = -9992
    ' Tool state the drawing tools (014) hand through Get/SetProperties.
    enuGraphPropRealLine = -9991
    enuGraphPropSelected = -9990
    enuGraphPropPaintable = -9989
    enuGraphPropTextUseBaseFont = -9988
    enuGraphPropTextFontSize = -9987
    ' The strategy finder's curve (014): the curve whose line the style/width/colour ids address, and the trade periods' availability.
    enuGraphPropLineIndex = -9986
    enuGraphPropTPAvailable = -9985
End Enum

''' <summary>
''' Specifies to interpret NSTimeframes
'''Align: (Default Method)    Bar is closed on the first Primary Timeframe bar that is aligned with the current NSTimeframes
'UsePreviousBar: Bar is statically closed on the last bar of the previous NSTimeframe
'UseCurrentBar: Bar is statically closed on the last bar of the current NSTimeframe
''' </summary>
<Guid("053B5554-3316-4808-843B-AB29EFD77D52")>
Public Enum enuHigherTimeframesMethod

    ''' <summary>
    ''' A zero-initialised value is enuInvalid, not enuAlign, even though the summary names Align as
    ''' the default method.
    ''' </summary>
    enuInvalid = 0
    enuAlign
    enuUsePreviousBar
    enuUseCurrentBar
End Enum

''' <summary>
''' Specifies the type of voting a group of users can use.
''' </summary>
<Guid("ACFF088E-AAF2-4D1E-B7F2-241F38B579E8")>
Public Enum enuGroupVotingMethod
    ''' <summary>
    ''' Based on the majority of votes for or against a position.
    ''' </summary>
    enuMajority = 1
    ''' <summary>
    ''' Based on the agreement of every single person in the group.
    ''' </summary>
    enuAll = 2
    ''' <summary>
    ''' Based on a specific percentage of people in the group agreeing to vote for or against a
    ''' </summary>
    ''' <remarks>position. NOTE: The percentage should be an integer between 0 and 100
    ''' inclusive.</remarks>
    enuPercentage = 3
End Enum

<Guid("08A280A3-7BEF-4D38-AC81-803E4E79F8CA")>
Public Enum enuOrderTransactions

    ''' <summary>
    ''' Specifies an Order Buy Transaction
    ''' </summary>
    enuOrderTransactionsBuy = 1
    ''' <summary>
    ''' Specifies an Order Sell Transaction
    ''' </summary>
    enuOrderTransactionsSell = 2
    ''' <summary>
    ''' Specifies an Order Sell Short Transaction
    ''' </summary>
    enuOrderTransactionsSellShort = 3
    ''' <summary>
    ''' Specifies an Order Cover Transaction
    ''' </summary>
    enuOrderTransactionsCover = 4
    ''' <summary>
    ''' Specifies an Order None Transaction
    ''' </summary>
    enuOrderTransactionsNone = 5
    ''' <summary>
    ''' None is 5 rather than 0, so an unassigned transaction reads as no named member.
    ''' </summary>
    enuOrderTransactionsInLong = 6
End Enum

<Guid("2F57EFDC-C13C-4868-B9A9-A05692992F3E")>
Public Enum enuOrderTimeFrame
    ''' <summary>
    ''' 0 is not a member, so an unassigned time frame matches none of them.
    ''' </summary>
    enuOrderTimeFrameGoodForDay = 1
    enuOrderTimeFrameGoodTillCancelled = 2
    enuOrderTimeFrameGoodForDayAfterHours = 3
    enuOrderTimeFrameGoodTillCancelledAfterHours = 4
    ''' <summary>
    ''' Same As ImmediateOrCancelled
    ''' </summary>
    enuOrderTimeFrameImmediateOrCancel = 5
End Enum
''' <summary>
''' Specifies the result of a order modification.
''' </summary>
<Guid("8F9E97C7-35AB-4B79-9E01-75F96B72F15B")>
Public Enum enuOrderModification
    ''' <summary>
    ''' Modification was successful.
    ''' </summary>
    enuOrderModificationSuccess
    ''' <summary>
    ''' An unknown error occured during the order modification.
    ''' </summary>
    enuOrderModificationUnknownError
    ''' <summary>
    ''' The order has been already executed so modifications are not possible anymore.
    ''' </summary>
    enuOrderModificationAlreadyExecuted
    ''' <summary>
    ''' The order is either invalid or unknown to the System.
    ''' </summary>
    enuOrderModificationUnknownOrder
End Enum

<Guid("230FD09A-5605-42B7-93A7-A3D9911ADF70")>
Public Enum enuPlaceOrderResult
    ''' <summary>
    ''' Success is 0, so an unassigned result variable reads as success.
    ''' </summary>
    enuPlaceOrderResultSuccess = 0
    enuPlaceOrderResultUnknownError = 1
    enuPlaceOrderResultUnknownSymbol = 2
    enuPlaceOrderResultNotEnoughMoney = 3
    enuPlaceOrderResultInvalidOrder = 4
    enuPlaceOrderResultCantShort = 5
    enuPlaceOrderResultNotUpTick = 6
    enuPlaceOrderResultRejected = 7
    enuPlaceOrderResultPendingSubmit = 8
    enuPlaceOrderResultPendingCancel = 9
    enuPlaceOrderResultPreSubmitted = 10
End Enum


''' <summary>
''' Specifies the type of an import source
''' </summary>
<Guid("48BA946C-0098-4774-BB83-BF0C66E5F464")>
Public Enum enuImportType
    enuImportInvalid = -1
    enuImportTypeExcel
    enuImportTypeMDB
    enuImportTypeText

    ''' <summary>
    ''' This equals the number of real import types (3) only because the first real type is 0 and
    ''' the values are consecutive. Adding a member after it breaks the count.
    ''' </summary>
    NUMBER_IMPORT_TYPES ' Keep At the end
End Enum


''' <summary>
''' Specifies the pass to process the Bar for a Neural Network.
''' </summary>
<Guid("2E9A3587-6D53-4494-A725-14578EEDECF5")>
Public Enum enuNeuralNetworkPass
    enuAnalyze
    enuCollectDataInitialize
    enuCollectData
    enuCollectDataFinalize
    enuTrain
    enuTrainPerSymbol
End Enum

''' <summary>
''' Specifies the line flags to format a line.
''' </summary>
<Guid("77A9EE9B-E02A-4A42-B9ED-0D62CD6113F2")>
Public Enum enuLineFlags As Short
    ''' <summary>
    ''' Specifies the plotting of a plotting a border and using the end points as corners.
    ''' </summary>
    B = 22
    ''' <summary>
    ''' Acts like B but fills the area with the same color as the border of the rectangle.
    ''' </summary>
    BF = 38
End Enum

''' <summary>
''' Specifies the position of the price scale in the chart.
''' </summary>
<Guid("8A14DF1E-4C98-4E21-9F29-CB86929541D5")>
Public Enum enuPriceScalePosition
    ''' <summary>
    ''' The price scale is displayed at the right side of the chart.
    ''' </summary>
    enuPriceScaleRight
    ''' <summary>
    ''' The price scale is displayed at the left side of the chart.
    ''' </summary>
    enuPriceScaleLeft
End Enum

''' <summary>
''' Specifies how prices can be stored.
''' </summary>
<Guid("CE3C9EC2-54D7-4CE2-B7E9-A715D684129C")>
Public Enum enuFieldType
    enuFieldTypeString
    enuFieldTypeDate
    enuFieldTypeBoolean
    enuFieldTypeLong
    enuFieldTypeSingle
    enuFieldTypeDouble
    enuFieldTypeBinary
End Enum

<Guid("1D22610F-01D5-4429-ADB0-766F4BA90286")>
Public Enum enuField
    ''' <summary>
    ''' Each field is one bit and fields combine with Or and test with And. For example, Bid Or Ask
    ''' = 96, and 96 And enuFieldBid = 32.
    ''' </summary>
    enuFieldOpen = 1
    enuFieldHigh = 2
    enuFieldLow = 4
    enuFieldLast = 8
    enuFieldPrevClose = 16
    enuFieldBid = 32
    enuFieldAsk = 64
    enuFieldVolume = 128
    enuFieldOpenInt = 256
    enuFieldTradeSize = 512
    enuFieldBidSize = 1024
    enuFieldAskSize = 2048
    enuFieldBidExchange = 4096
    enuFieldAskExchange = 8192
    enuFieldTradeTime = 16384
    enuField52WeekHigh = 32768
    enuField52WeekLow = 65536
    enuFieldNet = 131072
    enuFieldNetPct = 262144
    enuFieldBidIndicator = 524288
    enuFieldSymbolType = 1048576
    enuFieldExLast = 2097152
    enuFieldClose = 4194304
    enuFieldBidTime = 8388608
    enuFieldAskTime = 16777216
    ''' <summary>
    ''' This is Int32.MaxValue, so all 31 non-sign bits are set, including bits no member uses yet.
    ''' A new field must take the next free bit (33554432), never a sum of existing ones.
    ''' </summary>
    enuFieldAll = 2147483647
End Enum

<Guid("2BA2D943-C478-479F-8FE0-C97025C36935")>
Public Enum enuPrice
    enuInvalid = -1
    ''' <summary>
    ''' These are ordinal, not bits: Low is 3 here but 4 in enuField, so the two enums do not
    ''' convert into each other.
    ''' </summary>
    enuOpen = 1
    enuHigh = 2
    enuLow = 3
    enuClose = 4
    enuVolume = 5
    enuOpenInterest = 6
End Enum

<Guid("741119C3-DBC5-4F29-838B-C4AE4611F16D")> _
Public Enum enuPortSimCompareField
    ''' <summary>
    ''' enuNone and enuStart are both 0, and enuStrategy and enuEnd are both 16. A loop from
    ''' enuStart to enuEnd inclusive visits 17 values. A field added after Strategy needs enuEnd
    ''' moved to it.
    ''' </summary>
    enuNone = 0
    enuStart = 0
    enuLongShort = 1
    enuSymbol = 2
    enuExchange = 3
    enuAdvisor = 4
    enuBTHR = 5
    enuBTAPR = 6
    enuBTNumLongs = 7
    enuBTNumShorts = 8
    enuBTNumTrades = 9
    enuBTNumProfitableLongs = 10
    enuBTNumProfitableShorts = 11
    enuBTNumProfitableTrades = 12
    enuBTNetProfit = 13
    enuBTAvgProfitPerTrade = 14
    enuBTNumDaysInTrade = 15
    enuStrategy = 16
    enuEnd = 16
End Enum

''' <summary>
''' Event Priority
''' </summary>
<Guid("3958D588-0D68-4116-84CA-0B53DE984435")>
Public Enum enuEventPriority As Integer
    ''' <summary>
    ''' There are only two distinct values: 0 (Min, Highest, Priority0) and 1 (None, Lowest, Max).
    ''' The aliases compare equal.
    ''' </summary>
    enuPriorityMin = 0
    enuPriorityHighest = 0
    enuPriority0 = 0
    enuPriorityNone = 1
    enuPriorityLowest = 1
    enuPriorityMax = 1
End Enum

Public Enum enuPairRatioDateType
    BacketestEnd = 0
    FloatDate = 1
    Current = 2
    Dynamic = 3
    ' The ratio frozen over a fixed span of dates.
    FixedDates = 4
End Enum
''' <summary>
''' Specifies the type of fundamental data to return
''' </summary>
<Guid("B2B57C79-C6CC-403C-8DD9-3B609653036B")>
Public Enum enuFundamentalHistoricalField
    enuNotSet = 0
    enuFirst
    ''' <summary>
    ''' enuFirst is 1 and BasicEPS shares it, so the range from enuFirst to enuLast is 1 to 14 and
    ''' skips enuNotSet.
    ''' </summary>
    enuBasicEPS = enuFirst
    enuNetIncome
    enuOperatingIncome
    enuCashAndEquivalents
    enuFreeCashFlow
    enuNetCashFromOperatingActivities
    enuTotalDebtEquityRatio
    enuOperatingProfit
    enuOperatingIncomeBeforeDepreciation
    enuGrossMargin
    enuLTMProfitMarginFromTotalOperations
    enuEarningsDate
    enuEarningsEstimate
    enuDaysToEarnings
    ''' <summary>
    ''' A field appended after DaysToEarnings must move enuLast, or loops to enuLast will miss it.
    ''' </summary>
    enuLast = enuDaysToEarnings
End Enum

''' <summary>
''' Specifies the type of indicator.
''' </summary>
<Guid("7322D123-69C4-46E2-AC69-32425B5F63FE")>
Public Enum enuIndicatorType
    ''' <summary>
    ''' Unknown type.
    ''' </summary>
    enuIndicatorTypeUnknown = 0
    ''' <summary>
    ''' Price Based.
    ''' </summary>
    enuIndicatorTypePriceBased
    ''' <summary>
    ''' Price Based Envelope.
    ''' </summary>
    enuIndicatorTypePriceEnvelope
    ''' <summary>
    ''' Common Oscillator.
    ''' </summary>
    enuIndicatorTypeZeroBased
    enuIndicatorTypeOscillator
    enuIndicatorTypeLevel
    ''' <summary>
    ''' Accumulation Indicator.
    ''' </summary>
    enuIndicatorTypeAccumulation
    enuIndicatorTypeCustomFilter
    ''' <summary>
    ''' Volume Based Indicator.
    ''' </summary>
    enuIndicatorTypeVolumeBased
End Enum

<Guid("5C64999F-3443-40AF-9500-2C34D9728421")>
Public Enum enuPlotType
    enuPlotTypeNone = 0
    enuPlotTypeSystem = 1
    enuPlotTypeIndicator = 2
    enuPlotTypeFilter = 3
    enuPlotTypeStops = 4
    enuPlotTypePatterns = 5
    enuPlotTypeTradePlans = 6
    enuPlotTypeMeasurement = 7
    ''' <summary>
    ''' The count is explicit and includes None (0 to 7), so it must be raised by hand when a plot
    ''' type is added.
    ''' </summary>
    ' the chart's own plots (041): the price bars, the vote line, broker orders, reference and drawn lines
    enuPlotTypePrice = 8
    enuPlotTypeVoting = 9
    enuPlotTypeBroker = 10
    enuPlotTypeReference = 11
    enuPlotTypeLine = 12
    enuPlotTypePolyline = 13
    enuPlotTypeFreehand = 14
    enuNumPlotTypes = 15
End Enum

<Guid("F06DA13B-C877-45C5-9BEB-3B1A72CF87DE")>
Public Enum enuFLColumnClass
    enucolumnClassNone
    enuColumnClassVisual
    enuColumnClassProfile
    enuColumnClassDatabase
    enuColumnClassIntraday
    enuColumnClassMTSignal
    enuColumnClassOmniVest
End Enum

<Guid("DBC5AF2B-2EC8-4FB6-BFFC-B855BC26B5A1")>
Public Enum enuFLGrid
    ''' <summary>
    ''' These are single bits and may be combined. For example, GRID_FOCUS Or GRID_WATCH = 17.
    ''' </summary>
    GRID_FOCUS = 1
    GRID_EASY = 2
    GRID_USER = 4
    GRID_WORDEN = 8
    GRID_WATCH = 16
    GRID_GROUP = 32
End Enum

<Guid("FC4A79FE-9716-495B-BA3B-3F65D799B661")>
Public Enum enuNSTimeZone
    enuTZInvalid = -1
    enuTZFirst
    ''' <summary>
    ''' enuTZFirst and enuTZSystem are both 0, and every other zone is positional from there.
    ''' </summary>
    enuTZSystem = enuTZFirst
    enuTZDateline
    enuTZSamoa
    enuTZHawaiian
    enuTZAlaskan
    enuTZPacific
    enuTZMountain
    enuTZUSArizona
    enuTZCanadaCentral
    enuTZCentral
    enuTZMexico
    enuTZCentralAmerica
    enuTZEastern
    enuTZSAPacific
    enuTZUSIndiana
    enuTZAtlantic
    enuTZSAWestern
    enuTZPacificSA
    enuTZNewfoundland
    enuTZESouthAmerica
    enuTZSAEastern
    enuTZGreenland
    enuTZMidAtlantic
    enuTZAzores
    enuTZCapeVerde
    enuTZGMT
    enuTZGreenwich
    enuTZCentralEurope
    enuTZRomance
    enuTZCentralEuropean
    enuTZWEurope
    enuTZWCentralAfrica
    enuTZSouthAfrica
    enuTZEEurope
    enuTZGTB
    enuTZIsrael
    enuTZEgypt
    enuTZFLE
    enuTZEAfrica
    enuTZRussian
    enuTZIran
    enuTZCaucasus
    enuTZArab
    enuTZArabian
    enuTZArabic
    enuTZAfghanistan
    enuTZWestAsia
    enuTZEkaterinburg
    enuTZIndia
    enuTZNepal
    enuTZSriLanka
    enuTZCentralAsia
    enuTZNCentralAsia
    enuTZMyanmar
    enuTZSEAsia
    enuTZNorthAsia


    enuTZNorthAsiaEast
    enuTZTaipei
    enuTZWAustralia
    enuTZChina
    enuTZSingapore
    enuTZTokyo
    enuTZYakutsk
    enuTZKorea
    enuTZCenAustralia
    enuTZAUSCentral
    enuTZAUSEastern
    enuTZWestPacific
    enuTZVladivostok
    enuTZTasmania
    enuTZEAustralia
    enuTZCentralPacific
    enuTZFiji
    enuTZNewZealand
    enuTZTonga
    ''' <summary>
    ''' Tonga is 74, so enuTZFirst to enuTZLast covers 75 zones. Inserting a zone renumbers every
    ''' zone after it.
    ''' </summary>
    enuTZLast = enuTZTonga
End Enum

<Guid("341A55A9-C0C9-4A6E-B914-A05BDCA5EF0F")>
Public Enum enuPriceUnit
    enuPriceUnitNone
    enuPriceUnitATR
    enuPriceUnitPercent
    enuPriceUnitPoints
    enuPriceUnitPip
End Enum

<Guid("A197DCB2-095C-401C-A66B-1A0F09B1C188")>
Public Enum enuFillStyle

    ''' <summary>
    ''' Opaque follows as 2, and 0 is not a member.
    ''' </summary>
    enuFillStyleTransparent = 1

    enuFillStyleOpaque

End Enum

<Guid("C77F09C9-7401-409F-8346-5453BD6BCA34")>
Public Enum enuPlotScale

    enuPlotScaleCustom

    enuPlotScalePrice

    enuPlotScaleVolume

End Enum

<Guid("A56C38D1-2A88-4F0C-95C9-5665C86222F4")>
Public Enum enuPositionUnit

    enuDollars

    enuShares

End Enum

<Guid("16E6155A-720C-44E4-8816-3FF50B0CE06C")>
Public Enum enuPCDChartZone

    enuChartZoneNone = -1

    enuChartZoneSystemPlot = -2

    enuChartZonePricePlot = 1

    enuChartZonePriceScale

    enuChartZoneVolumePlot

    enuChartZoneVolumeScale

    enuChartZoneStops

    ''' <summary>
    ''' 16 sits between Stops (5) and Plot1, so values 6 to 15 have no member. Plot n is 16 + n
    ''' (Plot1 = 17, Plot16 = 32).
    ''' </summary>
    enuNumPlotAreas = &H10

    enuChartZonePlot1

    enuChartZonePlot2

    enuChartZonePlot3

    enuChartZonePlot4

    enuChartZonePlot5

    enuChartZonePlot6

    enuChartZonePlot7

    enuChartZonePlot8

    enuChartZonePlot9

    enuChartZonePlot10

    enuChartZonePlot11

    enuChartZonePlot12

    enuChartZonePlot13

    enuChartZonePlot14

    enuChartZonePlot15

    enuChartZonePlot16

    ''' <summary>
    ''' PlotScale n is 32 + n (PlotScale1 = 33, PlotScale16 = 48). Moving enuNumPlotAreas shifts
    ''' every plot and scale value.
    ''' </summary>
    enuChartZonePlotScale1

    enuChartZonePlotScale2

    enuChartZonePlotScale3

    enuChartZonePlotScale4

    enuChartZonePlotScale5

    enuChartZonePlotScale6

    enuChartZonePlotScale7

    enuChartZonePlotScale8

    enuChartZonePlotScale9

    enuChartZonePlotScale10

    enuChartZonePlotScale11

    enuChartZonePlotScale12

    enuChartZonePlotScale13

    enuChartZonePlotScale14

    enuChartZonePlotScale15

    enuChartZonePlotScale16

    ''' <summary>
    ''' These follow PlotScale16, so FibST is 49, FibMT 50, FibLT 51 and Chevron 52.
    ''' </summary>
    enuChartZoneFibST

    enuChartZoneFibMT

    enuChartZoneFibLT

    enuChartZoneChevron
    ' The strategy finder's curve (014): the x axis (bin numbers) and the legends below it.
    enuChartZoneXAxis
    enuChartZoneLegends

End Enum


<Guid("B390C81B-CBAD-4C02-A33A-5548530E0AD3")>
Public Enum enuPivotPointType

    ''' <summary>
    ''' enuAny is 2 and is not Peak Or Valley (0 Or 1 = 1).
    ''' </summary>
    enuPeak = 0

    enuValley = 1

    enuAny = 2

End Enum

<Guid("6BBB2606-3500-4D1F-83D4-86D244F58712")>
Public Enum enuPCDDrawMode

    ''' <summary>
    ''' The values run 1 (Black) to 16 (White) in the same order as the GDI binary raster operation
    ''' codes. 0 is not a member, and the order must not change.
    ''' </summary>
    enuDrawBlack = 1

    enuDrawNotMergePen

    enuDrawMaskNotPen

    enuDrawNotCopyPen

    enuDrawMaskPenNot

    enuDrawNot

    enuDrawXorPen

    enuDrawNotMaskPen

    enuDrawMaskPen

    enuDrawNotXorPen

    enuDrawNop

    enuDrawMergeNotPen

    enuDrawCopyPen

    enuDrawMergePenNot

    enuDrawMergePen

    enuDrawWhite

End Enum

<Guid("2C06509E-31D3-452E-94E6-33D97D88FFCD")>
Public Enum enuPCDGraphMode

    ''' <summary>
    ''' Values are positional from 0 and differ from enuGraphType for the same tool. Text is 5 here
    ''' but 1 in enuGraphType, so never cast one to the other.
    ''' </summary>
    enuGraphModeNone

    enuGraphModeLine

    enuGraphModeSupport

    enuGraphModeSegment

    enuGraphModeRay

    enuGraphModeText

    enuGraphModeAlert

    enuGraphModeEights

    enuGraphModeLongSignal

    enuGraphModeReinforcingLongSignal

    enuGraphModeShortSignal

    enuGraphModeReinforcingShortSignal

    enuGraphModeFibonacciRetracement

    enuGraphModeRewardRisk

    enuGraphModeDelete

    enuGraphModeFulcrum

    enuGraphModePitchfork

    enuGraphModeRegressionChannel

    enuGraphModeFibonacciArc

    enuGraphModeGannFan

    enuGraphModeTironeLevels

    enuGraphModeCycleLines

    enuGraphModeFibonacciExt

    enuGraphModeArc

    enuGraphModeEllipse

    enuGraphModeRectangle

    enuGraphModeParallelLines

    enuGraphModeVLine

    enuGraphModeArrow

    enuGraphModeTarget

    enuGraphModeInRange

    enuGraphModeOutRange

    enuGraphModeSineWave

    enuGraphModeSupResAlert

    enuGraphModeEightsAlert

End Enum

<Guid("10DDA679-0CFA-459F-830A-4FB0E6EC64BB")>
Public Enum enuPCDPalette

    ''' <summary>
    ''' Values are positional from 0 to 30. Sysplot n is 9 + n, and inserting a palette entry shifts
    ''' every later one.
    ''' </summary>
    enuPalPrice

    enuPalVolume

    enuPalScale

    enuPalScaleText

    enuPalBackground

    enuPalGridlines

    enuPalAsstlines

    enuPalAsstbuytag

    enuPalAsstselltag

    enuPalOverlayplot

    enuPalSysplot1

    enuPalSysplot2

    enuPalSysplot3

    enuPalSysplot4

    enuPalSysplot5

    enuPalBorder

    enuPalSigLong

    enuPalSigShort

    enuPalSigExit

    enuPalSidTxt

    enuPalSidTxtSel

    enuPalPcdMarkBT

    enuPalGraphText

    enuPalGraphLine

    enuPalGraphAlert

    enuPalGraphEights

    enuPalSysGenEntry

    enuPalSysGenExit

    enuPalSysConfirmEntry

    enuPalSysConfirmExit

    enuPalSysBlue

End Enum

<Guid("7A4A8821-3DCF-43A1-AA36-E9B889FA426E")>
Public Enum enuOutRangeProp As Short


    enuLinePropStyle

    enuLinePropWidth

    enuLinePropColor

    enuLinePropDate1

    enuLinePropDate2

    enuLinePropPrice1

    enuLinePropPrice2

    enuLinePropPriceR1

    enuLinePropPriceR2

    enuLinePropTag

    enuLinePropAlert

    enuLinePropAlertEnabled

    ''' <summary>
    ''' This is 12, not the -9994 of enuGraphProp.enuGraphPoints, so the name must always be
    ''' qualified by its enum.
    ''' </summary>
    enuGraphPoints

End Enum

<Guid("26D40FA0-CBF2-4908-9370-8610D425F334")>
Public Enum enuFulcrumProp
    ''' <summary>
    ''' Starting at 200 keeps these apart from the 0-based line properties. Date1 is 209, Tag 215
    ''' and EndTBO 228.
    ''' </summary>
    enuLinePropTradingCushionWidth = 200
    enuLinePropTradingCushionColor
    enuLinePropTradingCushionStyle
    enuLinePropFulcrumCushionWidth
    enuLinePropFulcrumCushionColor
    enuLinePropFulcrumCushionStyle
    enuLinePropFulcrumWidth
    enuLinePropFulcrumColor
    enuLinePropFulcrumStyle
    enuLinePropDate1
    enuLinePropDate2
    enuLinePropDateMid
    enuLinePropPrice1
    enuLinePropPrice2
    enuLinePropPriceMid
    enuLinePropTag
    enuLinePropTradingCushion
    enuLinePropFulcrumCushion
    enuLinePropTradingCushionUnit
    enuLinePropFulcrumCushionUnit
    enuLinePropTradingCushionActive
    enuLinePropFulcrumCushionActive
    enuLinePropATRPeriods
    enuLinePropTradeCondition
    enuLinePropDateActivated
    enuLinePropDateExpired
    enuLinePropExpired
    enuLinePropEditingTradingParams
    enuLinePropEndTBO
End Enum

<Guid("2C1A10C0-8613-48B6-A6D4-B4DC22C01EC3")>
Public Enum enuMoneyZoneUnit

    enuMoneyZoneUnitNone

    enuMoneyZoneUnitTicksPerIncrement

    enuMoneyZoneUnitPointsPerIncrement

    enuMoneyZoneUnitIncrements

End Enum

<Guid("8109F3E4-0CED-422C-B425-3FE351502C8F")>
Public Enum enuMoneyZoneHistorical

    enuHistorical

    enuCurrent

    enuAll

End Enum

<Guid("8EC75B9D-47D0-4012-89F3-99BB474E9A65")>
Public Enum enuParamType

    enuParamTypeFloat = 0
    enuParamTypeInteger = 1
    enuParamTypeBoolean = 2
    enuParamTypeString = 3
    enuParamTypeEnum = 4
    enuParamTypePeriod = 5
    enuParamTypePlot = 6

End Enum

<Guid("DC1034DC-B619-46BC-B653-5D6901819C3C")>
Public Enum enuPitchforkProp

    ''' <summary>
    ''' Values run 0 to 9, the same range as enuOutRangeProp. Date1 is 3 here but 3 is Date1 there
    ''' only by coincidence of order, so map properties by name.
    ''' </summary>
    enuLinePropLineWidth = 0

    enuLinePropLineColor

    enuLinePropLinetyle

    enuLinePropDate1

    enuLinePropDate2

    enuLinePropDate3

    enuLinePropPrice1

    enuLinePropPrice2

    enuLinePropPrice3

    enuLinePropTag

End Enum

<Guid("A8DCB449-4EBF-4BE6-A17F-3E79C32C992D")>
Public Enum enuPatternDirection
    ''' <summary>
    ''' All values are negative and are not bit flags. enuBoth is its own value, not a Long member
    ''' Or a Short member.
    ''' </summary>
    enuLongCurrent = -1
    enuLongRecent = -2
    enuLongDistant = -3
    enuShortCurrent = -4
    enuShortRecent = -5
    enuShortDistant = -6
    enuNone = -7
    enuBoth = -8
End Enum

<Guid("4DC52734-54D1-4DF4-AEDB-A78D1BB606FD")>
Public Enum enuPatternPower

    ''' <summary>
    ''' From enuPatternPowerOff on, each value equals the number in its name (Off 0 to Power5 5).
    ''' </summary>
    enuPatternPowerToolbarDefined = -1

    enuPatternPowerOff

    enuPatternPower1

    enuPatternPower2

    enuPatternPower3

    enuPatternPower4

    enuPatternPower5

End Enum

<Guid("9F21F928-4F6F-45F8-B19B-6AAB011DFFBC")>
Public Enum enuLineStyle
    ''' <summary>
    ''' First/Solid and Last/DashDotDot are aliases. The range 0 to 4 holds five styles, so a new
    ''' style needs enuLineStyleLast moved.
    ''' </summary>
    enuLineStyleFirst = 0
    enuLineStyleSolid = 0
    enuLineStyleDash = 1
    enuLineStyleDot = 2
    enuLineStyleDashDot = 3
    enuLineStyleDashDotDot = 4
    enuLineStyleLast = 4
    ' Draws nothing (014's Fibonacci selection marks).
    enuLineStyleTransparent = 5
End Enum


<Guid("EC967858-78B8-423E-83F2-84BA066D16D6")>
Public Enum enuListRunOptions

    ''' <summary>
    ''' These are single bits, so both options together are 3.
    ''' </summary>
    enuCurrentList = &H1

    enuAllListsInProfile = &H2

End Enum

''' <summary>
''' Members are listed by name, not value. Every value is explicit, so the listing order has no
''' effect. 0 to 15 are contiguous, and 99 is reserved for custom.
''' </summary>
<Guid("A6C7E9FF-3C7F-430D-A5CB-83F23903B1D2")>
Public Enum enuMousePointers

    ''' <summary>
    ''' Mouse Pointer: Arrow
    ''' </summary>
    enuArrow = 1

    ''' <summary>
    ''' Mouse Pointer: Arrow and Hourglass
    ''' </summary>
    enuArrowHourGlass = 13

    ''' <summary>
    ''' Mouse Pointer: Arrow and Question Mark
    ''' </summary>
    enuArrowQuestion = 14

    ''' <summary>
    ''' Mouse Pointer: CrossHair
    ''' </summary>
    enuCrossHair = 2

    ''' <summary>
    ''' Mouse Pointer: Customed
    ''' </summary>
    enuCustom = 99

    ''' <summary>
    ''' Mouse Pointer: Default
    ''' </summary>
    enuDefault = 0

    ''' <summary>
    ''' Mouse Pointer: HourGlass
    ''' </summary>
    enuHourGlass = 11

    ''' <summary>
    ''' Mouse Pointer: IBeam
    ''' </summary>
    enuIBeam = 3

    ''' <summary>
    ''' Mouse Pointer: IconPointer
    ''' </summary>
    enuIconPointer = 4

    ''' <summary>
    ''' Mouse Pointer: No Drop
    ''' </summary>
    enuNoDrop = 12

    ''' <summary>
    ''' Mouse Pointer: Size All
    ''' </summary>
    enuSizeAll = 15

    ''' <summary>
    ''' Mouse Pointer: Size NE SW
    ''' </summary>
    enuSizeNESW = 6

    ''' <summary>
    ''' Mouse Pointer: Size N S
    ''' </summary>
    enuSizeNS = 7

    ''' <summary>
    ''' Mouse Pointer: Size NW SE
    ''' </summary>
    enuSizeNWSE = 8

    ''' <summary>
    ''' Mouse Pointer: Size Pointer
    ''' </summary>
    enuSizePointer = 5

    ''' <summary>
    ''' Mouse Pointer: Size WE
    ''' </summary>
    enuSizeWE = 9

    ''' <summary>
    ''' Mouse Pointer: UpArrow
    ''' </summary>
    enuUpArrow = 10

End Enum

' The property numbers of a drawing tool (IOTGraph.GetProperties/SetProperties) callers name.
Public Enum enuOTGraphPropertyTypes
    enuAlertLine = 108
End Enum
