' Declares COM-visible enumerations and two interop structures used across the program: command
' identifiers, profile tabs, line and calculation kinds, a plot template, and a settings block of
' dates, lengths and flags for backtest and forward-test runs. Each type has a fixed Guid
' attribute. MarshalAs hints set how fields are laid out when these values cross COM boundaries.
' Nothing here has behaviour; what matters is the numeric value of each enum member and how the
' structures copy.
Option Explicit On
Imports OT.Assistant.Database
Imports OTBase
Imports System.Runtime.InteropServices


''' <summary>
''' Members take the implicit values 0, 1 and 2. The two retired members stay in place so that
''' enuPivotCalcMethod_HalverWeighted keeps the value 2; removing them would renumber it to 0.
''' </summary>
<Guid("033AA740-9972-4BDD-A4BB-88D82BDDCA4A")> Public Enum enuPivotCalcMethod
    enuPivotCalcMethod_DontCalc     ' index no longer used
    enuPivotCalcMethod_PCW            ' index no longer used.
    enuPivotCalcMethod_HalverWeighted
End Enum

''' <summary>
''' Value 1 is skipped. HitRate is 0 and APR is 2, so NetProfit and AvgPerTrade follow as 3 and 4,
''' and a zero-initialized field reads as HitRate.
''' </summary>
<Guid("7EE1BA4E-99B5-4550-8EFA-E4D7F59DA272")> Public Enum enuCalculationType
    enuCalculationTypeHitRate = 0
    enuCalculationTypeAPR = 2
    enuCalculationTypeNetProfit
    enuCalculationTypeAvgPerTrade
End Enum

<Guid("903BF8B8-D041-47B2-98A0-7DA98FE7551C")> Public Enum enuLineType
    enuSharpNumberLines = 0
    enuSharpDateLines
    enuSharpPathLines
    enuSimpleIntervalLines
End Enum

<Guid("A74BCA9D-D025-4C71-A40F-A92CBAD7A8F7")> Public Enum enuProfileTab
    enuProfileTabMain = 0
    enuProfileTabBacktesting
    enuProfileTabForwardTesting
    enuProfileTabSelection
    enuProfileTabBrokers
    enuProfileTabOptions
    enuProfileTabNotes
End Enum

''' <summary>
''' Only enuNone has an explicit value, and every later member counts up from it. So enuExit is 1
''' and enuRunDynamicScansAnalysis is 59, and inserting a member anywhere but the end shifts every
''' value after it.
''' </summary>
<Guid("AC432E0C-F2EC-4F1C-BBD3-3BA3B079CC48")> Public Enum enuCommandId
	enuNone = 0
	enuExit
	enuModeChange
	enuModeChangeProgramatically
	enuCloseProfile
	enuOpenProfile
	enuSelectProfile
	enuCopyProfile
	enuNewProfile
	enuImportProfile
	enuDataPeriods_Update
	enuProfile_EditStrategy
	enuViewTODOList
	enuViewPatternSettings
	enuContinueTODOList
	enuFL_EditSymbols
	enuFL_RemoveSymbols
	enuFL_DeleteData
	enuMDI_ViewDataSettings
	enuMDI_ViewBrokerageSettings
	enuMenuReloadData
	enuReloadAllData
	enuSymbolReloadData
	enuViewOptionChain
	enuUpdateAllSessions
	enuSymbolUpdateAllSessions
	enuFL_ConfigureFL
	enuUpdatePortfolio
	enuTrainNeuralNetwork
	enuFLResort
	enuRunPortfolioSimulation
	enuCallFreeKeepGetReferences
	enuFL_SetQuickChart
	enuMDI_PrintReports
	enuCalculateGroupStatistics
	enuSaveMapAs
	enuTimeframesToVote
	enuOpenMap
	enuNewMap
	enuImportSymbols
	enuConnectToDatafeed
	enuDisconnectFromDatafeed
	enuOpenHandle
	enuCloseHandle
	enuRequestData
	enuInitializeRealTime
	enuRolloverContracts
	enuRunDSSAnalysis
	enuSetQuickTradeSymbol
	enuAddSymbol
	enuRemoveSymbol
	enuGetRTObjectsForSymbols
	enuUpdateServerSignals
	enuStartGameModeAsInstructor
	enuStartGameModeAsStudent
	enuDownloadDataForSymbol
	enuRemoveGroup
	enuImportSymbolsFromOmniScan
	enuEditEliteTraderSettings
	enuRunDynamicScansAnalysis
End Enum

''' <summary>
''' sProgID is marshaled as a COM BSTR; the other fields use default marshaling.
''' </summary>
<Guid("CE55E655-A629-475F-8BAF-59863B913455")> Public Structure TypePlotTemplate
	Public nType As enuPlotType
	<MarshalAs(UnmanagedType.BStr)> Public sProgID As String
    Public oPlottable As INSPlottable
    Public nPlotarea As enuPCDChartZone
End Structure

''' <summary>
''' Assigning this structure copies every field. asStrategies and colDynamicScansSymbols are
''' reference-typed, so a copy still shares the same array and object with its source. The nested
''' tCommissions structure is copied by value.
''' </summary>
<Guid("E803E715-EF95-4C76-AD1E-88C09521B891")> Public Structure TypeAnalyzeSettings
	Public bFixedMarketDate As Boolean
	Public dMarketDate As Date
	Public dStatsDate As Date              ' is whatever evially (or filtered)
	Public bStatsAtLastBar As Boolean
    Public dLastOptimized As Date
    Public dBTEndDate As Date
	Public dBTRunDate As Date
	''' <summary>
	''' UnmanagedType.Bool marshals the flags that carry it as 4-byte Win32 BOOL values.
	''' bFixedMarketDate, bStatsAtLastBar and bFloatingForwadTest have no MarshalAs attribute and
	''' take the default.
	''' </summary>
	<MarshalAs(UnmanagedType.Bool)> Public bFloatingBacktest As Boolean
    Public dBTFixedStartDate As Date
    Public dBTFixedEndDate As Date
    Public nLenBT As Integer
	Public nLenFT As Integer
	Public bFloatingForwadTest As Boolean
	Public dFTFixedStartDate As Date
	Public dFTFixedEndDate As Date
	Public dFTStartDate As Date
    Public dFTEndDate As Date
    Public nUpdatePeriodicity As enuPeriodicity
    Public nUpdateCompression As Short
    Public nPass As enuNeuralNetworkPass
    Public tCommissions As TypeTradeCommissions
	<MarshalAs(UnmanagedType.Bool)> Public bAnalyzeFormingBars As Boolean
	<MarshalAs(UnmanagedType.Bool)> Public bAnalyzePriorBarCompletion As Boolean
	<MarshalAs(UnmanagedType.Bool)> Public bOptimized As Boolean ' Realtime MDI - True if the user requested to optimize
	<MarshalAs(UnmanagedType.Bool)> Public bFullRun As Boolean   ' for example performance measures for the summary tab
    Public dSymBTStartDate As Date              ' START AND END DATE FOR SYMBOLS if the run is symbol-specific (portfolio simulation etc.)
    Public dSymBTEndDate As Date
    <MarshalAs(UnmanagedType.Bool)> Public bOptimizeAsNeeded As Boolean
	''' <summary>
	''' A zero-initialized structure leaves this as enuAnalyzedStrategies.enuNone, the value 0.
	''' </summary>
	Public nAnalyzedStrategies As enuAnalyzedStrategies
	Public asStrategies() As String
	<MarshalAs(UnmanagedType.Bool)> Public bDynamicBacktest As Boolean
	Public nDynamicConfirmId As Integer
    <MarshalAs(UnmanagedType.Bool)> Public bForceFullOptimization As Boolean    ' used to make sure when optimize is pressed the neural net works in full mode
    <MarshalAs(UnmanagedType.Bool)> Public bDSSEnabled As Boolean    ' used in rt charts to make sure if we are using the dyn sup res script and recalcs.
    <MarshalAs(UnmanagedType.Bool)> Public bDynamicScans As Boolean
	<MarshalAs(UnmanagedType.BStr)> Public sDynamicScansList As String
    Public colDynamicScansSymbols As Object         ' strategy's symbol if analyzedstrategies = enuspecified then only for other symbols.
End Structure
