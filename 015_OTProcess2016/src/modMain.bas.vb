' Holds the process-wide constants and the shared service objects that the library's classes reach
' through module-level globals. Only goSymbolMgr, goSecurity and the trace switch are created at
' module start; the other object globals stay Nothing until assigned elsewhere.
Option Strict Off
Option Explicit On

Public Module modMain

    ' Process DLL

    ' API constants & declares
    Friend Const PROJECT_NAME As String = "Process Library"
    Friend Const PROJECT_NAME_SHORT As String = "Process"
    Friend Const PROJECT_NAMESPACE As String = "OTProcess2016"

    Public Const NATIVEDATASOURCE As String = "Nirvana"
    Public Const COMPRESSION_LOADDATA As Short = 1

    Public Const ALLSTRATEGIES As String = "All Strategies"
    Public Const PAT_STATS_TABLE As String = "PatternStats"
    Public Const INI_SECT_TASK_LIST As String = "To Do List"
    Public Const INI_ITEM_DATE_LAST_TESTSYSTEMS As String = "LastTestSystems Date"

    ''' <summary>
    ''' Both database paths begin with a backslash, so they are written to follow a folder path.
    ''' </summary>
    Friend Const COTDATABASE As String = "\Database\cot32.otd"
    Friend Const SEASONALITYDATABASE As String = "\Database\season32.otd"

    ' CSymbol.CheckFieldType: a field type it does not know.
    Friend Const ERROR_INVALID_FIELD_TYPE As Integer = vbObjectError + 1001

    Public goAnalyzeServer As CAnalyzeServer
    Public goDataServer As CDataServer
    ' The shared symbol object the data loads point at the symbol they load (CRTData.CreateDP_EOD).
    Public goDataSymbolObject As CSymbol
    Public goOmniScans As ZalneVo.COmniScans
    ''' <summary>
    ''' Created at module start, so CSymbolMgr holds its own collections before any symbol
    ''' registers.
    ''' </summary>
    Public goSymbolMgr As CSymbolMgr = New CSymbolMgr
    ''' <summary>
    ''' When set, DumpAllSymbols writes its symbol listing to the log.
    ''' </summary>
    Friend gbTraceData As Boolean = False
    Public goCOTData As CCOTData
    Public goSeasonality As CSeasonality
    Public goGraphicalObjects As CGraphicalObjects

    Public Const RootDate As Date = #1/1/1970#
    Public Const DEF_DATE As Date = #1/1/1998#
    Friend goSecurity As New CSecurity

    ''' <summary>
    ''' A TraceSwitch reads its level from the application configuration under this name and is Off
    ''' when none is set.
    ''' </summary>
    Friend gtsDebugRealTime As New TraceSwitch("DebugRealTime", "RealTime Tracing")

End Module
