Option Strict Off
Option Explicit On
Imports DrasaDex.modCoreTypes
Imports DrasaDex.modEnums
Imports OTExchangeMgr2016
Imports ZalneVo
Imports OTUtility2016.modUtil2016
Imports OTLoadSave2016
Imports ADODB


''' <summary>
''' Shared state for the whole library. Fields here are process-wide, so every caller in the
''' assembly reads and changes the same instance.
''' </summary>
Module modMain
    '-------------------- Public constants ------------------------
    Friend Const PROJECT_NAME As String = "Core Library"
    Friend Const PROJECT_NAME_SHORT As String = "Core"
	'
	Friend Const PROJECT_NAMESPACE As String = "MelveNo"
    
    

    '    relative file paths to save files
    Friend Const INI_TABLE As String = "INI"
    ''' <summary>
    ''' Same text as OTMDB in modGUIDs, but held as a separate constant.
    ''' </summary>
    Friend Const INI_DB As String = "\OT.otd"
    ''' <summary>
    ''' Public constants are compiled into any assembly that uses them. A changed value reaches
    ''' those assemblies only after they are rebuilt.
    ''' </summary>
    Public Const NATIVEDATASOURCE As String = "Nirvana"
    Friend Const ALLSTRATEGIES As String = "All Strategies"

    '    subfolder names
    Friend Const STRATEGY_DIR As String = "\Strategies"
    Friend Const STRATEGY_EXTENSION As String = ".ots"
    Friend Const MAX_STRATEGY_LEN As Integer = 34

    Friend Const PROFILE_DIR As String = "\Profiles"
    Friend Const PROFILE_EXTENSION As String = ".otp"

    Friend Const RESULTS_DIR As String = "\RESULTS"
    Friend Const RESULTS_EXTENSION As String = ".otr"

    Friend Const TRADEPLANS_DIR As String = "\TradePlans"
    Friend Const TRADEPLANS_EXTENSION As String = ".ott"

    Friend Const VBA_DIR As String = "\VBA"

    Friend Const CHARTTEMPLATE_DIR As String = "\ChartTemplates"

    ' Template file extension
    Friend Const TEMPLATEEXTENSION As String = ".otd"

    ' OTWeb.ini Constants
    Friend Const OTWEBINI As String = "\Database\OTWeb.ini"

    Public Const INI_SECT_GENERAL As String = "General"
    Public Const INI_SECT_OPTIONS As String = "Options"
    Public Const INI_ITEM_OPTIONS_DEFCOUNTRY As String = "Default Country"
    Public Const INI_ITEM_OPTIONS_DEFEXCHANGE As String = "Default Exchange Name"
    Public Const INI_ITEM_OPTIONS_COUNTRYSYMDB As String = "CountrySymbolsDB"
    '-------------------- End Public constants ------------------------

    Public Structure SymbolList
        ''' <summary>
        ''' Assigning a SymbolList copies every field. String fields that were never set are Nothing
        ''' rather than an empty string.
        ''' </summary>
        Dim sName As String
        Dim sCountry As String
        Dim sExchange As String
        Dim sSymbol As String
        Dim sBaseSym As String
        Dim sGroup As String
        Dim nTradeSession As Integer
        Dim nType As DrasaDex.enuSymbolType
    End Structure

    Public Structure Commodity
        ''' <summary>
        ''' The symbol is embedded by value, so copying a Commodity also copies its symbol.
        ''' </summary>
        Dim tSymbol As SymbolList
        Dim nContractSize As Integer
        Dim dTickSize As Double
        Dim fMargin As Double
        Dim sDaySession As String
        Dim sNigntSession As String
        Dim sBrokerRoute As String
        Dim sTradingMonths As String
        Dim fPfactor As Double
        Dim sFNDay As String
        ''' <summary>
        ''' An unset value equals DATE_INVALID, because both are midnight on 1 January of year 1.
        ''' </summary>
        Dim dFnDay As Date
        Dim fTypical As Double
        Dim sLastTradingDay As String
        Dim sQuotedIn As String
        Dim nSpread As Integer
    End Structure

    '-------------------- Public API declarations ------------------------
    ' The shell's "open" of a document or web link (shell32's ShellExecute has no counterpart here): handed on to
    ' the system's program for it; above 32 when handed on, the failure logged otherwise
    Friend Function ShellExecute(ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        Try
            Process.Start(lpFile)
            Return 33
        Catch ex As Exception
            Log("ShellExecute: " & lpFile & ": " & ex.Message)
            Return 2
        End Try
    End Function

    ''' <summary>
    ''' Returns as soon as the message is queued, without waiting for the window to process it.
    ''' </summary>
    ' (user32's PostMessage has no counterpart here: the message is queued to the program's window hWnd, whose WndProc gets it)
    Friend Function PostMessage(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Dim oWnd As Control = Control.FromHandle(New IntPtr(hWnd))
        If oWnd Is Nothing Then Return 0
        oWnd.BeginInvoke(New Action(Sub() oWnd.WindowTarget.OnMessage(Message.Create(New IntPtr(hWnd), wMsg, New IntPtr(wParam), New IntPtr(lParam)))))
        Return 1
    End Function

    '-------------------- End Public API declarations ------------------------

    Public goChartBook As New CBook

    '------------------------------ Copied from modDrawingRoutines --------------------
    ' The drawing toolbar's command on a chart: a new drawing tool of that kind, which the next mouse press on the chart
    ' places (a line's kind set on the trend line); Delete makes the next press delete the drawing it hits; Edit
    ' Properties opens the selected drawing's settings, as the chart menu's Properties does
    Public Sub DrawCommand(ByVal oChartCtl As ctlChart, ByVal oChart As CChart, ByVal nCommand As DrasaDex.enuDrawCommand)
        Dim oGraph As IOTGraph = Nothing
        Select Case nCommand
            Case enuDrawCommand.enuDrawDelete : oChart.DeleteGraphMode()
            Case enuDrawCommand.enuDrawProp : oChart.ChartMenuClick("", "mnuGraphProperties")
            Case enuDrawCommand.enuDrawText : oGraph = New OTGraphs2016.CDrawText
            Case enuDrawCommand.enuDrawSupport, enuDrawCommand.enuDrawRay, enuDrawCommand.enuDrawLine, enuDrawCommand.enuDrawSegment
                oGraph = New OTGraphs2016.CDrawTrendline
                oGraph.SetProperties(-9996, {enuGraphType.enuGraphTypeSupport, enuGraphType.enuGraphTypeRay, enuGraphType.enuGraphTypeLine, enuGraphType.enuGraphTypeSegment}(nCommand - enuDrawCommand.enuDrawSupport))
            Case enuDrawCommand.enuDrawLongSignal To enuDrawCommand.enuDrawReinforcingShortSignal
                oGraph = New OTGraphs2016.CDrawSignal
                oGraph.SetProperties(OTGraphs2016.CDrawSignal.enuSignalProp.enuSignalPropSignal, {enuSignals.enuSignalsLong, enuSignals.enuSignalsShort, enuSignals.enuSignalsReinforcingLong, enuSignals.enuSignalsReinforcingShort}(nCommand - enuDrawCommand.enuDrawLongSignal))
            Case enuDrawCommand.enuDrawAlert : oGraph = New OTGraphs2016.CDrawAlert
            Case enuDrawCommand.enuDrawEights : oGraph = New OTGraphs2016.CDrawEights
            Case enuDrawCommand.enuDrawFibonacciRetracement : oGraph = New OTGraphs2016.CDrawFibonacciRetracements
            Case enuDrawCommand.enuDrawRewardRisk : oGraph = New OTGraphs2016.CDrawRewardRisk
            Case enuDrawCommand.enuDrawFulcrum : oGraph = New OTGraphs2016.CDrawFulcrum
            Case enuDrawCommand.enuRegressionChannel : oGraph = New OTGraphs2016.CDrawRegressionChannel
            Case enuDrawCommand.enuPitchfork : oGraph = New OTGraphs2016.CDrawPitchfork
            Case enuDrawCommand.enuFibonacciArc : oGraph = New OTGraphs2016.CDrawFibonacciArc
            Case enuDrawCommand.enuGannFan : oGraph = New OTGraphs2016.CDrawGannFan
            Case enuDrawCommand.enuTironeLevels : oGraph = New OTGraphs2016.CDrawTironeLevels
            Case enuDrawCommand.enuDrawCycleLines : oGraph = New OTGraphs2016.CDrawCycleLines
            Case enuDrawCommand.enuDrawFibonacciExt : oGraph = New OTGraphs2016.CDrawFibonacciExt
            Case enuDrawCommand.enuDrawEllipse : oGraph = New OTGraphs2016.CDrawEllipse
            Case enuDrawCommand.enuDrawArc : oGraph = New OTGraphs2016.CDrawEllipse With {.Arc = True}
            Case enuDrawCommand.enuDrawRectangle : oGraph = New OTGraphs2016.CDrawRectangle
            Case enuDrawCommand.enuDrawParallelLines : oGraph = New OTGraphs2016.CDrawParallelLines
            Case enuDrawCommand.enuDrawVLine : oGraph = New OTGraphs2016.CDrawVLine
            Case enuDrawCommand.enuDrawArrow : oGraph = New OTGraphs2016.CDrawArrow
            Case enuDrawCommand.enuDrawTarget : oGraph = New OTGraphs2016.CDrawTarget
            Case enuDrawCommand.enuDrawOutRange : oGraph = New OTGraphs2016.CDrawOutsideRange
            Case enuDrawCommand.enuDrawSineWave : oGraph = New OTGraphs2016.CDrawSineWave
        End Select
        oChart.AddGraph(oGraph)
    End Sub

    '-----------------------------------------------------------------------------------

    '-------------------- Public Variables ------------------------
    Friend goBaseLib As DrasaDex.CBaseLib
    ''' <summary>
    ''' Declared without New, so this field and the ones below stay Nothing until something assigns
    ''' them.
    ''' </summary>
    Friend goVotingEngineLib As OTVotingEngine2016.CVotingEngineLib
    Friend goPatternEngineLib As OTPatternEngine2016.CPatternEngineLib
    '-------------------- End Public Variables ------------------------

    '-------------------- Non-UI Public Code Objects in -----------------
    '    OTKernel --------------
    Friend goPatternMgr         As OTPatternEngine2016.CPatternManager
    Friend goSecurity           As CSecurity
    ''' <summary>
    ''' A single counter for all charts in the process, starting at 0.
    ''' </summary>
    Friend glChartCounter       As Integer           'makes window names unique per instance
    Friend mfrmPatternExamples As frmPatternExamples
    'No modCalendar ('Won't do this: Compatibility with VB is maintained)
    Friend Const DATE_INVALID As Date = #12:00:00 AM#

    '-------------------- Public Code Objects -----------------
    Public goSimulation As CPortfolioSimulation         'Encapsulation the simulation object. This module declares it and makes it publicly availabl
    ' the main window, the chart window that has the focus, and the IDE behind Edit > OmniLanguage (048 CIDE)
    Friend gmdiMain As mdiMain
    Friend gfrmActiveChart As frmChart
    Friend goIDE As ICIDE

End Module
