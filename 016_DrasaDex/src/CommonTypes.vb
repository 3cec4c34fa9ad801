' Declares the interop structures shared by the chart code: pattern hits, backtest statistics,
' scales, option-curve inputs, order and sort records, symbol and strategy rows, throttle-trade
' and group-trader settings, commissions, and two parallel IV parameter blocks. None of the types
' has methods; they are plain field containers copied by value. Guid attributes fix their COM
' identity, and MarshalAs hints fix the unmanaged form of strings and booleans. The boolean
' markers differ between structures, so changing an attribute changes that field's unmanaged size.
Option Explicit On
Imports OTBase
Imports System.Runtime.InteropServices

#Region "New Chart Types"
'Enums, Types / Classes needed throughout the chart.
<Guid("8222472E-22F1-4EB8-AD65-35F81F2F7134")> Public Structure TypePatternInfo
	<MarshalAs(UnmanagedType.BStr)> Public sPattern As String
	<MarshalAs(UnmanagedType.BStr)> Public sShortName As String
	<MarshalAs(UnmanagedType.BStr)> Public sDescription As String
    Public nDirection As enuPatternDirection
    Public nStrength As enuPatternPower
	Public dDate As Date
    Public nBarsAgo As Integer
End Structure

''' <summary>
''' The structure has no logic, so nothing keeps the percentages lpp and spp consistent with the
''' counts nl, pl, ns and ps; writers must set them together. resParm is an array reference, so
''' copies of a TypeSysStats share it.
''' </summary>
<Guid("0251BEB6-F98A-4284-9114-C73AC260858F")> Public Structure TypeSysStats
	Public resParm() As Single 'Best Results
	Public nl As Integer 'number of long trades
	Public pl As Integer 'profitable long trades
    Public lpp As Single 'profitable long trades percentage
    Public ns As Integer ' number of short trades
    Public ps As Integer 'profitable short trades
    Public spp As Single ' profitable short trades percentage
    Public fNet As Single ' PERCENTAGE NET PROFIT
	Public fAPR As Single 'APR
    Public nDaysInMarket As Integer 'Days in market
    Public fAvgPerTrade As Single 'Avg Pct Per Trade
    ''' <summary>
    ''' nHitRate is a Short while nSigRate next to it is a Single, so only a whole-number hit rate
    ''' fits here.
    ''' </summary>
    Public nHitRate As Short
    Public nSigRate As Single
    Public dBTEndDate As Date ' Last date of Backtest
End Structure

<Guid("803599FE-DD18-439E-81E5-FFE0C84663C8")> Public Structure TypeUserScale
    Public tDevScale As tScale        ' actual scale
    Public tUserScale As tScale       ' user defined scale
	Public bUsed As Boolean
    Public bLogScale As Boolean
    Public nChartZone As enuPCDChartZone
    Public bUseThisScale As Boolean     ' for pcd Manager scales to update the PCDChart only.
End Structure

''' <summary>
''' colPositions is a List reference, so two copies of this structure share one position list and
''' see each other's changes. bDirty is a plain flag; the structure never sets it itself.
''' </summary>
<Guid("1C33B518-2A01-4921-ACFE-1D32A115DF6A")> Public Structure TypeOptionCurvesInfo
	Public colPositions As List(Of CPositionInfo)
	Public fStockPrice As Single
	Public fPositionValueAtEntry As Single
	Public dStartDate As Date
	Public dEndDate As Date
	Public bDirty As Boolean
    Public fCommissionPerContract As Single
    Public dMultiplierDate As Date
    Public bDrawFixedLoss As Boolean
    Public fFixedLoss As Single
    Public bDrawFixedProfit As Boolean
    Public fFixedProfit As Single
    Public bLabelPercGain As Boolean
    Public bLabelPoints As Boolean
    Public bLabelTotalGain As Boolean
    Public nOptionLabelJustify As IOptionFinderSettings.enuOptionLabelJustify
End Structure

<Guid("03053784-0FAC-43C6-8D58-B0F0B4D859D5")> Public Structure TypeCCSymbol
    Public dp As IOTDP
    Public fnDate As Date
End Structure

<Guid("3DE4E50C-CA4D-43B3-9EB6-DEEC36FF6C09")> Public Structure TypePoint
    Public dX As Double
    Public dY As Double
End Structure

''' <summary>
''' bMechanical and bLong are marshaled as VARIANT_BOOL, a 2-byte value where True is -1. This
''' differs from the 4-byte BOOL used by the Bool-marked structures. The remaining fields are 32-bit
''' integers.
''' </summary>
<Guid("ABB7C6AC-EA2D-46D5-8C7F-F781B5BB5E73")> Public Structure TypeOrderRec
    Public lSigEntryRec As Integer
	Public lSigEntryTBO As Integer
	Public nSigEntryMask As Integer
	Public lSigEntrySigIndex As Integer
    Public lSigExitRec As Integer
    Public lSigExitTBO As Integer
    Public lSigExitSigIndex As Integer
	Public nSigExitMask As Integer
	Public lEntryTBO As Integer
	Public lEntrySigIndex As Integer
    Public nEntryMask As Integer
    Public lExitTBO As Integer
    Public lExitSigIndex As Integer
	Public nExitMask As Integer
	Public nEntryExecution As Integer
	<MarshalAs(UnmanagedType.VariantBool)> Public bMechanical As Boolean
	<MarshalAs(UnmanagedType.VariantBool)> Public bLong As Boolean
End Structure

''' <summary>
''' Besides the symbol identity and an Integer record number, the record has three typed data slots:
''' a Single, an Integer and a String. The structure itself does not mark which slot is filled.
''' </summary>
<Guid("9E026EE5-3688-424F-A4F3-A17A7717A2FE")> Public Structure TypeSortRecord
	<MarshalAs(UnmanagedType.BStr)> Public sSymbol As String
	<MarshalAs(UnmanagedType.BStr)> Public sCountry As String
	<MarshalAs(UnmanagedType.BStr)> Public sExchange As String
	Public nSymbolType As enuSymbolType
	Public nRecord As Integer
	Public fDataSingle As Single
	Public nDataInteger As Integer
	<MarshalAs(UnmanagedType.BStr)> Public sDataString As String
End Structure

<Guid("86D5B3AD-6F82-4789-A4CF-D5079FD93D67")> Public Structure TypeSymbolInfo
	<MarshalAs(UnmanagedType.BStr)> Public sCountry As String
	<MarshalAs(UnmanagedType.BStr)> Public sExchange As String
	Public nSymbolType As enuSymbolType
	<MarshalAs(UnmanagedType.BStr)> Public sName As String
	<MarshalAs(UnmanagedType.BStr)> Public sIndex As String
	<MarshalAs(UnmanagedType.BStr)> Public sSector As String
	<MarshalAs(UnmanagedType.BStr)> Public sGroup As String
	<MarshalAs(UnmanagedType.BStr)> Public sSubGroup As String
	Public dStartDate As Date
	Public dEndDate As Date
	Public fOpen As Single
	Public fhigh As Single
	Public fLow As Single
    Public fClose As Single
    Public fVOlume As Single
    Public fPrevClose As Single
End Structure

<Guid("13AB212D-5884-4669-A131-992F8AD4E987")> Public Structure TypeStrategyRecord
	<MarshalAs(UnmanagedType.BStr)> Public sName As String
	<MarshalAs(UnmanagedType.BStr)> Public sShortName As String
    <MarshalAs(UnmanagedType.BStr)> Public sType As String
    <MarshalAs(UnmanagedType.VariantBool)> Public bMechanicalExits As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public bNonOptimized As Boolean
	<MarshalAs(UnmanagedType.VariantBool)> Public bDynOptimized As Boolean
	<MarshalAs(UnmanagedType.VariantBool)> Public bUsesOptions As Boolean
	<MarshalAs(UnmanagedType.VariantBool)> Public bRunOnServer As Boolean
	<MarshalAs(UnmanagedType.BStr)> Public sLastRun As String
	<MarshalAs(UnmanagedType.BStr)> Public sRunStatus As String
    <MarshalAs(UnmanagedType.BStr)> Public sTimeframe As String
End Structure

''' <summary>
''' Unlike most structures here, these fields have no MarshalAs attributes, so their strings and
''' booleans use default marshaling.
''' </summary>
<Guid("6C1278FB-F9A2-409A-A489-F1F03BA81C16")> Public Structure TypeThrottleTrade
	' the following info belongs in the phantom object.
	Public sBroker As String
	Public sAccount As String
    Public oSymbol As tSymbol
    Public nPeriodicity As enuPeriodicity
    Public nCompression As Short

	' everything below comes the phantom obj.
	Public sThrottleID As String
	Public nQuantity As Integer
	Public dLastPrice As Double
    Public bLong As Boolean
    Public dChokeStop As Double
    Public dChokeUpdate As Date
	Public dFundsNeeded As Double
	Public dMargin As Double
	Public bTrade As Boolean
	Public sTradePlan As String
	Public bOption As Boolean
End Structure

<Guid("A917D620-1683-4E48-81A2-8DF4925FC38B")> Public Structure TypeGroupTraderSettings
	<MarshalAs(UnmanagedType.BStr)> Public sSortField As String
	<MarshalAs(UnmanagedType.BStr)> Public sCalcField As String
    Public nChartsPlotted As Integer
    Public nTopCharts As Integer
    Public nLoopBack As Integer     ' number of bars back to check for group charts cross
	Public nVotingMethod As enuGroupVotingMethod
	Public fPercentage As Single
    ''' <summary>
    ''' UnmanagedType.Bool gives each of these flags a 4-byte Win32 BOOL.
    ''' </summary>
    <MarshalAs(UnmanagedType.Bool)> Public bWeightedVoting As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bAnalyzeAll As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bUseNewAndReinforced As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bPlotGroupChart As Boolean

    <MarshalAs(UnmanagedType.Bool)> Public bFastPlotting As Boolean ' this property affects how group traders and group charts are plotted...
    <MarshalAs(UnmanagedType.Bool)> Public bPlotMainSymbolOnly As Boolean ' ...here...
    <MarshalAs(UnmanagedType.Bool)> Public bRunStrategiesOnGroupSymbols As Boolean   ' ...and here.

    ''' <summary>
    ''' Each count is pinned to a 4-byte signed integer, the same size an Integer already has.
    ''' </summary>
    <MarshalAs(UnmanagedType.I4)> Public nCorrelationPeriods As Integer
    <MarshalAs(UnmanagedType.I4)> Public nCorrelationEMAPeriods As Integer
    <MarshalAs(UnmanagedType.I4)> Public nCorrelationSecantPeriods As Integer
    <MarshalAs(UnmanagedType.I4)> Public nBetaCorrelationPeriods As Integer
    <MarshalAs(UnmanagedType.I4)> Public nRelativeStrengthPeriods As Integer
 End Structure

''' <summary>
''' A default TypeTradeCommissions has nCalculationMethod 0, which is enuCalculationMethodNet, with
''' zero slippage and zero commissions.
''' </summary>
<Guid("2178B09E-EF03-45CB-B09D-8EB693125B91")> Public Structure TypeTradeCommissions
	Public nCalculationMethod As enuCalculationMethod
	Public fSlippage As Single
	Public fEntryCommission As Single
	Public fExitCommission As Single
End Structure

#End Region

#Region "IV Types"

''' <summary>
''' Inside a Structure, Dim declares public fields. This type has the same eight field names as
''' TypeIVParams, but in Double precision; copying field by field into TypeIVParams narrows each
''' value to Single. It has no Guid attribute.
''' </summary>
Public Structure TypeIVParamsDouble
    Dim IVA As Double
    Dim IVB As Double
    Dim IVC As Double
    Dim IVD As Double
    Dim IVE As Double
    Dim IVAvg As Double
    Dim VolSum As Double
    Dim OISum As Double
End Structure

Public Structure TypeIVParams
    Dim IVA As Single
    Dim IVB As Single
    Dim IVC As Single
    Dim IVD As Single
    Dim IVE As Single
    Dim IVAvg As Single
    Dim VolSum As Single
    Dim OISum As Single
End Structure

#End Region
