Option Explicit On

' The main program's command processor as the libraries call it (OTUtility2016.modUtilityMain.goOTProcessCallback);
' only the members that 015, 030, 041 and 047 call.
Public Interface IOTProcessCallback
    ''' <summary>
    ''' Unlike its neighbours, this interface carries no Guid attribute. CmdRequest's vParam is
    ''' typed Object, so its argument is not type-checked at compile time.
    ''' </summary>
    Sub CmdRequest(ByVal nCommand As enuCommandId, ByVal vParam As Object, ByVal nRequire As enuProcessRequire)
    ''' <summary>
    ''' ProcessCommands takes two flags, bProcessAll and bDoEvents.
    ''' </summary>
    Sub ProcessCommands(ByVal bProcessAll As Boolean, ByVal bDoEvents As Boolean)
    Function ProcessSymbolCmdCount() As Integer
    Sub QueueAnalysis(ByVal oAnalyze As IAnalyze, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    ''' <summary>
    ''' ResolveSymbolEx takes the key by value, then two tSymbol structures by reference, and
    ''' returns a Boolean.
    ''' </summary>
    Function ResolveSymbolEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByRef tResolved As tSymbol) As Boolean
    ''' <summary>
    ''' LoadOTDataNET returns Object and takes bAdjustNumRec and dStartDate ByRef, so both can come
    ''' back changed alongside the result.
    ''' </summary>
    Function LoadOTDataNET(ByVal oSymbol As INSSymbol, ByVal dDate As Date, ByVal nSymbolType As enuSymbolType, ByVal oPeriod As IPeriod, ByRef bAdjustNumRec As Boolean, ByRef dStartDate As Date) As Object
    ''' <summary>
    ''' CalculateGroupStatisticsPC returns nothing directly; tSettings and tStats are passed as
    ''' ByRef structures.
    ''' </summary>
    Sub CalculateGroupStatisticsPC(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nSymbolClass As enuSymbolClass, ByVal sRelativeSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sStrategy As String, ByVal bAllSymbols As Boolean, ByRef tSettings As TypeGroupTraderSettings, ByRef tStats As TSTATS)
    ''' <summary>
    ''' RunTestsAndSignals takes ten arguments in a fixed order, six of them Booleans. The type
    ''' checker will not catch swapped flags, so named arguments make calls easier to verify.
    ''' </summary>
    Sub RunTestsAndSignals(ByVal bTests As Boolean, ByVal bSignals As Boolean, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal nRunType As Short, ByVal bDSSOnly As Boolean, ByVal nNNPass As enuNeuralNetworkPass, ByVal bFocusListOnly As Boolean, ByVal bQuiet As Boolean, ByVal bHistorical As Boolean)
    Sub UpdateAllStrategyTables()
    Sub StartupRealtime(ByVal nStartup As enuRTStartup)
    Sub InitializeTradeScopes(ByVal sTradeScope As String, ByVal bReset As Boolean, ByVal bSymbol As Boolean)
    ''' <summary>
    ''' ChartDays is read-only; FLVisible and mdiWindowState are the only read-write properties in
    ''' this interface.
    ''' </summary>
    ReadOnly Property ChartDays() As Integer
    Sub SetupChartControls()
    Sub UpdateChartDate()
    ''' <summary>
    ''' SetDataValuesWindow and SetCrosshairVisible take the chart as an INSChart.
    ''' </summary>
    Sub SetDataValuesWindow(ByVal oChart As INSChart, ByVal dDate As Date)
    Sub SetCrosshairVisible(ByVal oChart As INSChart, ByVal bVisible As Boolean)
    Sub ChartBookReload(ByVal bReload As Boolean, ByVal sBook As String)
    Sub LoadChartBooks()
    Sub CloseAllCharts()
    Sub CloseFloatingCharts()
    Sub EditPrintSetup()
    Sub EditTradeplans()
    Sub ManageTemplates()
    Sub ViewDataPeriod()
    Property FLVisible() As Boolean
    Sub FLSetFocus()
    Sub FLRefresh()
    Function FLActiveListId() As String
    ''' <summary>
    ''' frmFocusListSymbolExists takes the same symbol and bAdd pair as INSSymbol.SymbolExistsInFL,
    ''' plus a list name.
    ''' </summary>
    Function frmFocusListSymbolExists(ByVal sSymbol As String, ByVal bAdd As Boolean, ByVal sList As String) As Boolean
    Sub frmFocusListRefreshRow(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub frmFocusListDataChanged()
    Sub frmFocusListDataChangedSetup()
    Sub frmFocusListApplyChartOptions()
    Sub frmFocusListApplyPlotOptions()
    ''' <summary>
    ''' nKeyCode and nShift are plain Integers here, while IOTGraph.KeyDown uses Short and
    ''' enuKeyMasks.
    ''' </summary>
    Sub frmFocusListCheckKeyDown(ByVal nKeyCode As Integer, ByVal nShift As Integer)
    Sub frmFocusListDateOfSignals(ByVal dDate As Date)
    Sub frmFocusListUpdateSymbolFilter(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub frmFocusListUpdateTimeframeSignals()
    Property mdiWindowState() As System.Windows.Forms.FormWindowState
    Sub AutoModeTimerTick()
    Sub AutoModeTimerFormClosed()
    ''' <summary>
    ''' Edition takes a bLong flag and returns a String.
    ''' </summary>
    Function Edition(ByVal bLong As Boolean) As String
    Function FormatSubscriptionsInfo() As String
    Sub ShowRegistration()
    Sub ShowRepairForm()
    Sub ShowDeleteProfile()
    Sub SubmitLogs()
    Sub ImportPriorSettings(ByVal bQuiet As Boolean)
    ''' <summary>
    ''' ValidProfileToImport takes a path and a bShowError flag and returns a Boolean.
    ''' </summary>
    Function ValidProfileToImport(ByVal sPath As String, ByVal bShowError As Boolean) As Boolean
    ''' <summary>
    ''' ImportSymbols takes a path, an enuScanList and a list name.
    ''' </summary>
    Sub ImportSymbols(ByVal sPath As String, ByVal nList As enuScanList, ByVal sListName As String)
End Interface
