Option Strict Off
Option Explicit On

Imports OTUtility2016

' mdiMain's fields, constants and status-bar enum that its other pieces use and none declares.
Partial Public Class mdiMain

	''' <summary>
	''' Values count up by one from OTSB_None = 0, so OTSB_Events is 7, OTSB_EventsQueued is 10 and
	''' OTSB_AnalyzeCommandsQueued is 15; the status-case constants below reuse these numbers.
	''' </summary>
	Public Enum enumStatusBarType
		OTSB_None = 0
		OTSB_ProcessImage
		OTSB_ProcessMajor
		OTSB_ProcessMajorPercent
		OTSB_LocalTime
		OTSB_TimeSinceLastUpdate
		OTSB_SymbolsDone
		OTSB_Events
		OTSB_EventsProcessed
		OTSB_EventsUnProcessed
		OTSB_EventsQueued
		OTSB_EventsPerSecond
		OTSB_EventsPerSymbolSecond
		OTSB_Stats
		OTSB_AnalyzeTime
		OTSB_AnalyzeCommandsQueued
	End Enum

	Private Const INI_SECT_PROFILES As String = "Profiles"
	Private Const INI_ITEM_MRU_ As String = "MRU"
	Private Const INI_SECT_MDIFORMS As String = "MDIForms"
	Private Const INI_ITEM_TILE_MODE As String = "TileMode"
	Private Const INI_ITEM_TILE_AUTO As String = "TileAuto"
	Private Const INI_SECT_STATUSBAR As String = "StatusBar"
	Private Const INI_ITEM_SB_COUNT As String = "Count"
	Private Const INI_ITEM_SB_PANEL As String = "Panel"
	Private Const INI_SECT_PROCESS As String = "Process"
	Private Const INI_ITEM_LOG As String = "Log"
	''' <summary>
	''' Matches the ten recent-profile menu items that the handler below serves.
	''' </summary>
	Private Const NUMRECENTPROFILES As Integer = 10
	''' <summary>
	''' &amp;H400 is the start of the window-message range left for private use, so this is 1124.
	''' </summary>
	Private Const WM_RELOADCHARTS As Integer = &H400 + 100

	' UpdateStatusBar's panel codes, read from the Tag that InitializePanel writes: the panel types where one is meant, the rest apart
	Private Const STATUS_CASE_EMPTY As Integer = enumStatusBarType.OTSB_None
	''' <summary>
	''' Codes from 101 upward lie above every enum value (at most 15), so they cannot collide with a
	''' panel type.
	''' </summary>
	Private Const STATUS_CASE_MARKETPLACE As Integer = 101
	''' <summary>
	''' This shares the value 10 with OTSB_EventsQueued, so a panel given that type reaches this
	''' case.
	''' </summary>
	Private Const STATUS_CASE_DOWNLOADS_REMAINING As Integer = enumStatusBarType.OTSB_EventsQueued
	Private Const STATUS_CASE_BAR_COUNT As Integer = enumStatusBarType.OTSB_Events
	Private Const STATUS_CASE_PROCESSED_BARS As Integer = enumStatusBarType.OTSB_EventsProcessed
	Private Const STATUS_CASE_REMAINING_BARS As Integer = enumStatusBarType.OTSB_EventsUnProcessed
	Private Const STATUS_CASE_BARS_PER_SEC As Integer = enumStatusBarType.OTSB_EventsPerSecond
	Private Const STATUS_CASE_BARS_PER_SEC_INDIVIDUAL As Integer = enumStatusBarType.OTSB_EventsPerSymbolSecond
	Private Const STATUS_CASE_SPEED_PER_CHART As Integer = 108
	Private Const STATUS_CASE_PROGRESS_PHASE_CYCLE As Integer = 109
	Private Const STATUS_CASE_PROGRESS_PERCENT As Integer = 110
	Private Const STATUS_CASE_CONNECTION_STATE As Integer = 111
	Private Const STATUS_CASE_BARS_PER_SEC_SAMPLE As Integer = 112
	Private Const STATUS_CASE_VT_CONNECT_STATE As Integer = 113
	Private Const STATUS_CASE_CQG_CONNECT_STATE As Integer = 114
	Private Const STATUS_CASE_RT_CONNECT_STATE As Integer = 115
	Private Const STATUS_CASE_SNP_CONNECT_STATE As Integer = 116
	Private Const STATUS_CASE_TS_CONNECT_STATE As Integer = 117

	Private msProcessMajor As String = ""
	''' <summary>
	''' These hold panel indices on sbStatus; the insert and remove handlers shift them, and -1
	''' means the panel they tracked was removed.
	''' </summary>
	Private mnProcessMajorID As Integer
	Private mnProcessMajorPercentID As Integer
	Private mnProcessMajorPercent As Integer
	Private mnProcessMinorPercentDone As Integer
	Private mnProcessMinorID As Integer
	Private mnAnalyzeTimeID As Integer
	Private mnPatternsTimeID As Integer
	Private mnDebugStatsID As Integer
	Private mnRTTimeSinceLastUpdateID As Integer
	Private mnAnalyzeCommandsQueued As Integer
	Private mbProcessIsDone As Boolean
	Private mbProcessIsCancelable As Boolean
	Private mbProcessIsCanceled As Boolean
	Private mbProcessError As Boolean
	Private mbProcessChartsWhenDone As Boolean
	Private mbChartHasFocus As Boolean
	Private mbTileAuto As Boolean
	Private mnTileMode As MdiLayout
	''' <summary>
	''' This is the panel that a status-bar menu action works on; each such action clears it
	''' afterwards.
	''' </summary>
	Private moPanel As ToolStripStatusLabel

	' File > recent profiles: the item's number is the MRU index
	Private Sub mnuFileRecentProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileRecentProfile1.Click, mnuFileRecentProfile2.Click, mnuFileRecentProfile3.Click, mnuFileRecentProfile4.Click, mnuFileRecentProfile5.Click, mnuFileRecentProfile6.Click, mnuFileRecentProfile7.Click, mnuFileRecentProfile8.Click, mnuFileRecentProfile9.Click, mnuFileRecentProfile10.Click
		' For example, "mnuFileRecentProfile10" minus its 20-character prefix leaves "10", so
		' index 10 is passed; an item whose suffix is not numeric makes CInt throw.
		mnuFileSelection_Click(CInt(CType(sender, ToolStripMenuItem).Name.Substring("mnuFileRecentProfile".Length)))
	End Sub

	' Window > Close All
	Private Sub mnuWindowCloseAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowCloseAll.Click
		goOTProcessCallback.CloseAllCharts()
	End Sub

	' Tools > Options: the charts reloaded when the options are applied
	Private Sub mnuToolsOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsOptions.Click
		Dim bApply As Boolean
		' DisplayOptions sets bApply through its ByRef parameter, and the charts are reloaded only
		' when it comes back True.
		Call New CForms().DisplayOptions(bApply)
		If bApply Then goOTProcessCallback.ChartBookReload(True, "")
	End Sub

	' The deferred chart reload that ProcessIsDone posts
	Protected Overrides Sub WndProc(ByRef m As Message)
		' Returning before MyBase.WndProc keeps the private message from default handling, while
		' every other message still reaches the base form.
		If m.Msg = WM_RELOADCHARTS Then
			goOTProcessCallback.ChartBookReload(True, "")
			Exit Sub
		End If
		MyBase.WndProc(m)
	End Sub

End Class
