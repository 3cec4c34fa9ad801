Option Explicit On

''' <summary>
''' The fixed Guid lets COM clients bind to this interface by id; modMain.goOTSignalWatch holds the
''' implementation that other parts call through it.
''' </summary>
<System.Runtime.InteropServices.Guid(IOTSignalWatch_GUID)>
Public Interface IOTSignalWatch
    ' Remote control of the running program (OT control, strategy finder, portfolio simulation).
    <System.Runtime.InteropServices.Guid(enuCheckState_GUID)>
    Enum enuCheckState
        ''' <summary>
        ''' RunAutoMode takes one of these states for each of its four steps: collect data, update
        ''' portfolio, analyze and option as needed.
        ''' </summary>
        Unchecked = 0
        Checked = 1
        Grayed = 2
    End Enum

    ReadOnly Property AppPath() As String
    ReadOnly Property Version() As Short
    ReadOnly Property Initialized() As Boolean
    ReadOnly Property CommandCount() As Integer
    Property Mode() As enuMode
    ReadOnly Property Periodicity() As enuPeriodicity
    ReadOnly Property Compression() As Short
    ReadOnly Property ProfileDate() As Date
    Property ChartBars() As Short
    Property ChartDate() As Date
    Property FLVisible() As Boolean
    ReadOnly Property FLList() As String
    ReadOnly Property ProcessIsCancellable() As Boolean
    ''' <summary>
    ''' SymbolExists and GetField are read-only properties with parameters, so VB callers index them
    ''' like arrays; GetField(sSymbol, sField) returns Object, which callers convert to the field's
    ''' type.
    ''' </summary>
    ReadOnly Property SymbolExists(ByVal sSymbol As String) As Boolean
    ReadOnly Property GetField(ByVal sSymbol As String, ByVal sField As String) As Object
    ''' <summary>
    ''' IniFile is a parameterised property that can be both read and assigned, addressed by file,
    ''' section and item name.
    ''' </summary>
    Property IniFile(ByVal sFile As String, ByVal sSection As String, ByVal sItem As String) As String
    ReadOnly Property LastDPDate(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date

    Function OpenProfile(ByVal sProfileName As String, ByVal bWait As Boolean, ByVal bHidden As Boolean) As Boolean
    Sub CloseProfile()
    Function GetProfileLists(ByVal sProfileName As String) As String()
    ''' <summary>
    ''' tSettings is ByRef, so the settings for the given periodicity and compression come back in
    ''' the caller's structure.
    ''' </summary>
    Sub GetAnalyzeSettings(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings)
    Function GetMarketDate(ByVal oTradePeriod As INSTradePeriodPC) As Date
    Sub AddSignalToChart(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dSigDate As Date, ByVal nSignal As enuSignals)
    Function AddSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function MakeTradeDate(ByVal dDate As Date) As Date
    Function PrevTradeDate(ByVal dDate As Date) As Date
    Function NextTradeDate(ByVal dDate As Date) As Date
    Sub CloseCharts()
    ''' <summary>
    ''' DisableFLFilter, EnableFLFilter and RunAutoMode each take a profile count beside a ByRef
    ''' profile-name array, so callers pass both.
    ''' </summary>
    Sub DisableFLFilter(ByVal nNumProfiles As Integer, ByRef asProfiles() As String)
    Sub EnableFLFilter(ByVal nNumProfiles As Integer, ByRef asProfiles() As String)
    Function GetRTField(ByVal sSymbol As String, ByVal nFieldID As enuField) As String
    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Sub ReplaceChart(ByVal sSymbol As String, ByVal bRequireInProfile As Boolean, ByVal bAddIfNotInProfile As Boolean)
    Sub RunAutoMode(ByVal nNumProfiles As Integer, ByRef asProfiles() As String, ByVal nCollectData As enuCheckState, ByVal nUpdatePortfolio As enuCheckState, ByVal nAnalyze As enuCheckState, ByVal nOptionAsNeeded As enuCheckState)
    Sub SetDataService(ByVal sServiceID As String, ByVal sUserName As String, ByVal sPassword As String, ByVal bEndOfDay As Boolean, ByVal bIntraday As Boolean, ByVal bRealtime As Boolean, ByVal nTab As Short)
    Sub SetupChart(ByVal sFont As String, ByVal fFontSize As Single, ByVal nChartType As enuChartType, ByVal nColorScheme As enuChartColorScheme, ByVal lWidth As Integer, ByVal lHeight As Integer)
    ''' <summary>
    ''' Both window-detail calls take IWindowInfo ByRef, so an implementation may fill the object or
    ''' hand back another one.
    ''' </summary>
    Sub MainChartDetails(ByRef oWindowInfo As IWindowInfo)
    Sub MainWindowDetails(ByRef oWindowInfo As IWindowInfo)
    Sub CancelProcess()
    Sub SubscribeAnalyzeNotification(ByVal oNotify As INSAnalyzeNotify, ByVal sName As String)
    Sub CloseOT()
End Interface
