' Exposes process-wide service objects, option flags and run-time statistics as properties of the
' partial class CGlobals. The five manager and scan properties read and write fields of
' modUtilityMain directly, so every CGlobals instance and the module share one object. The other
' properties keep their values in fields of this instance. Each getter wraps its read in a Try
' whose Catch filter calls FilterNativeException with Marshal.GetExceptionPointers and then passes
' the native details to LogError. ResetAnalyzeStats clears the signal, pattern and analysis
' statistics and stamps a reset time of day that its next call measures against, and BatchDownload
' combines its stored flag with the current profile.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

Partial Public Class CGlobals
	
	
	''' <summary>
	''' The value is kept in modUtilityMain.goOptionsDataManager, not in this instance, so setting
	''' it through any CGlobals, or assigning the module field directly, changes what every reader
	''' sees.
	''' </summary>
	Public Property goOptionsDataManager() As IOptionsDataManager
		'UPGRADE_NOTE: Object goOptionsDataManager may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Get
			' This is declared per call, so native details gathered for one failing read never
			' appear in another call's log entry; it is handed to the filter below and read only
			' inside the Catch.
			Dim nativeExceptionInfo As String = String.Empty
			' The When clause runs before the stack unwinds, which is why
			' Marshal.GetExceptionPointers can still reach the exception in flight. If
			' FilterNativeException returns False, the Catch is skipped and the exception reaches
			' the caller of the getter unlogged.
			Try
				'UPGRADE_WARNING: Couldn't resolve default property of object goOptionsDataManager. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				goOptionsDataManager = modUtilityMain.goOptionsDataManager
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				' After logging, the getter ends without assigning its return name, so the caller
				' receives Nothing instead of an exception. The stack text passed on appends the
				' native details under a fixed heading after a blank line.
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As IOptionsDataManager)
			' This writes straight through to the module field with no Try or check, so assigning
			' Nothing clears the shared reference for every reader at once.
			modUtilityMain.goOptionsDataManager = value
		End Set
	End Property
	
	'UPGRADE_NOTE: Object goMarketScans may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	Public Property goMarketScans() As IMarketScans
		Get
			' goMarketScans uses the same module-backed pattern as goOptionsDataManager: reads and
			' writes go to modUtilityMain.goMarketScans, and a caught and logged failure makes the
			' getter return Nothing.
			Dim nativeExceptionInfo As String = String.Empty
			Try
				'UPGRADE_WARNING: Couldn't resolve default property of object goMarketScans. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				goMarketScans = modUtilityMain.goMarketScans
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As IMarketScans)
			modUtilityMain.goMarketScans = value
		End Set
	End Property
	
	''' <summary>
	''' goStrategyRunnerManager is shared through modUtilityMain.goStrategyRunnerManager in the same
	''' way, so a value set here is what module code reads, and the reverse.
	''' </summary>
	Public Property goStrategyRunnerManager() As IStrategyRunnerManager
		'UPGRADE_NOTE: Object goStrategyRunnerManager may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				'UPGRADE_WARNING: Couldn't resolve default property of object goStrategyRunnerManager. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				goStrategyRunnerManager = modUtilityMain.goStrategyRunnerManager
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As IStrategyRunnerManager)
			modUtilityMain.goStrategyRunnerManager = value
		End Set
	End Property
	
	'UPGRADE_NOTE: Object goDSSManager may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
	Public Property goDSSManager() As IDSSManager
		Get
			' goDSSManager reads and writes modUtilityMain.goDSSManager. After a logged failure it
			' returns Nothing, so callers must allow for a missing manager.
			Dim nativeExceptionInfo As String = String.Empty
			Try
				'UPGRADE_WARNING: Couldn't resolve default property of object goDSSManager. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				goDSSManager = modUtilityMain.goDSSManager
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As IDSSManager)
			modUtilityMain.goDSSManager = value
		End Set
	End Property
	
	''' <summary>
	''' goOmniScans is also module-backed through modUtilityMain.goOmniScans, and its setter
	''' likewise has no guard or logging.
	''' </summary>
	Public Property goOmniScans() As IOmniScans
		'UPGRADE_NOTE: Object goOmniScans may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				'UPGRADE_WARNING: Couldn't resolve default property of object goOmniScans. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				goOmniScans = modUtilityMain.goOmniScans
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As IOmniScans)
			modUtilityMain.goOmniScans = value
		End Set
	End Property
	
	''' <summary>
	''' From here on, the values are held in fields of this instance rather than in modUtilityMain,
	''' so two CGlobals instances can hold different values. The Boolean getters return False if
	''' their read is caught and logged.
	''' </summary>
	Public Property TraceData() As Boolean
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				TraceData = Me.mbTraceData
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbTraceData = Value
		End Set
	End Property
	
	''' <summary>
	''' BypassDataFilter is a plain stored flag in mbBypassDataFilter; nothing in this class reads
	''' it or combines it with other settings.
	''' </summary>
	Public Property BypassDataFilter() As Boolean
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				BypassDataFilter = mbBypassDataFilter
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbBypassDataFilter = Value
		End Set
	End Property
	
	''' <summary>
	''' DebugStats is a plain stored flag in mbDebugStats. Setting it has no effect on the
	''' statistics properties below or on ResetAnalyzeStats.
	''' </summary>
	Public Property DebugStats() As Boolean
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				DebugStats = mbDebugStats
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbDebugStats = Value
		End Set
	End Property
	
	''' <summary>
	''' NumRunsSignals and TotalTimeSignals form a count-and-total pair that callers update; the
	''' getters report only the last stored value and add nothing themselves. ResetAnalyzeStats
	''' zeroes both together.
	''' </summary>
	Public Property NumRunsSignals() As Integer
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				NumRunsSignals = mnNumRunsSignals
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Integer)
			mnNumRunsSignals = Value
		End Set
	End Property
	
	''' <summary>
	''' Callers write the total here; after a logged failure the getter returns 0.
	''' </summary>
	Public Property TotalTimeSignals() As Double
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				TotalTimeSignals = mdTotalTimeSignals
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Double)
			mdTotalTimeSignals = Value
		End Set
	End Property
	
	''' <summary>
	''' NumRunsPatterns and TotalTimePatterns are a second count-and-total pair, also zeroed
	''' together by ResetAnalyzeStats.
	''' </summary>
	Public Property NumRunsPatterns() As Integer
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				NumRunsPatterns = mnNumRunsPatterns
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Integer)
			mnNumRunsPatterns = Value
		End Set
	End Property
	
	Public Property TotalTimePatterns() As Double
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				TotalTimePatterns = Me.mdTotalTimePatterns
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Double)
			mdTotalTimePatterns = Value
		End Set
	End Property
	
	''' <summary>
	''' NumUpdatesFL and TotalTimeUpdateFL are not touched by ResetAnalyzeStats, so they keep their
	''' values across its resets unless a caller sets them back.
	''' </summary>
	Public Property NumUpdatesFL() As Integer
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				NumUpdatesFL = mnNumUpdatesFL
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Integer)
			mnNumUpdatesFL = Value
		End Set
	End Property
	
	Public Property TotalTimeUpdateFL() As Double
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				TotalTimeUpdateFL = mdTotalTimeUpdateFL
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Double)
			mdTotalTimeUpdateFL = Value
		End Set
	End Property
	
	''' <summary>
	''' NumUpdatesPS and TotalTimeUpdatePS, like the FL pair, survive ResetAnalyzeStats and are
	''' changed only through their setters.
	''' </summary>
	Public Property NumUpdatesPS() As Integer
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				NumUpdatesPS = mnNumUpdatesPS
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Integer)
			mnNumUpdatesPS = Value
		End Set
	End Property
	
	Public Property TotalTimeUpdatePS() As Double
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				TotalTimeUpdatePS = Me.mdTotalTimeUpdatePS
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Double)
			mdTotalTimeUpdatePS = Value
		End Set
	End Property
	
	''' <summary>
	''' NumAnalysis and TotalTimeAnalysis are the third pair that ResetAnalyzeStats clears.
	''' </summary>
	Public Property NumAnalysis() As Integer
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				NumAnalysis = mnNumAnalysis
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Integer)
			mnNumAnalysis = Value
		End Set
	End Property
	
	Public Property TotalTimeAnalysis() As Double
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				TotalTimeAnalysis = mdTotalTimeAnalysis
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Double)
			mdTotalTimeAnalysis = Value
		End Set
	End Property
	
	''' <summary>
	''' Holds a TimeSpan used as a time of day, not an elapsed duration. ResetAnalyzeStats writes it
	''' and compares the clock's time of day against it.
	''' </summary>
	Public Property StatisticsResetTime() As TimeSpan
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				StatisticsResetTime = mTStatisticsResetTime
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As TimeSpan)
			mTStatisticsResetTime = Value
		End Set
	End Property
	
	''' <summary>
	''' Call this repeatedly with a positive interval in minutes to clear the statistics at most
	''' once per interval. An early exit leaves every counter and the reset time unchanged, and
	''' nothing reports whether a reset happened.
	''' </summary>
	Public Sub ResetAnalyzeStats(ByVal nMinutesFrequency As Integer)
		Dim nativeExceptionInfo As String = String.Empty
		
		Try
			
			' Zero or a negative nMinutesFrequency always resets, with no check of the last
			' reset time.
			If nMinutesFrequency > 0 Then
				' DateTime.Now is local time, so the throttle follows the machine's clock and time
				' zone; a clock change can shorten or lengthen the wait.
				Dim dtCurrent As System.DateTime = System.DateTime.Now
				' A reset less than nMinutesFrequency minutes old is skipped. Both values are
				' times of day, so a negative difference after midnight is wrapped by one day.
				Dim dMinutesSince As Double = dtCurrent.TimeOfDay.Subtract(modUtilityMain.goGlobals.StatisticsResetTime).TotalMinutes
				' With a last reset at 23:50 and the clock at 00:05, the subtraction gives -1425
				' minutes, and adding 1440 yields 15. Because only a time of day is kept, longer
				' gaps wrap as well: a reset 25 hours ago counts as 60 minutes.
				If dMinutesSince < 0 Then dMinutesSince += TimeSpan.FromDays(1).TotalMinutes
				' The comparison is strict, so a reset exactly nMinutesFrequency minutes old lets
				' the reset proceed. In the 23:50 example, a frequency of 15 resets and a
				' frequency of 20 exits.
				If dMinutesSince < nMinutesFrequency Then
					Exit Sub
				End If
			End If
			
			' Only the signal, pattern and analysis counts and totals are cleared here; the FL and
			' PS update pairs and all flags keep their values.
			mdTotalTimeSignals = 0
			mnNumRunsSignals = 0
			mdTotalTimePatterns = 0
			mnNumRunsPatterns = 0
			mdTotalTimeAnalysis = 0
			mnNumAnalysis = 0
			' This is stored as a time of day with no date. Setting it after the counters are
			' cleared makes the frequency check on the next call measure from this reset.
			mTStatisticsResetTime = System.DateTime.Now.TimeOfDay
			
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
			' If the read of modUtilityMain.goGlobals above throws and the filter accepts it, the
			' exception is raised before any counter is zeroed, so the sub logs and returns with
			' every statistic and the reset time unchanged.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			
		End Try
	End Sub
	
	'Let user Batch Download OmniViewer historical data
	Public Property BatchDownload() As Boolean
		Get
			' The getter never changes mbBatchDownload; it only filters what the caller sees.
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' If Batch Download is on, make sure the profile is EOD
				If Not modUtilityMain.goProfile Is Nothing Then
					' With an EOD profile loaded this returns the stored flag; with any other
					' profile it reads False. For example, a stored True with a non-EOD profile
					' reads False, and reads True again once an EOD profile is loaded. VB's And
					' does not short-circuit, so IsEODProfile is evaluated even when the flag is
					' False.
					BatchDownload = (mbBatchDownload And modUtilityMain.goProfile.IsEODProfile)
				Else
					' With no profile loaded, the stored flag is returned unfiltered, so a True
					' seen now can turn False after a non-EOD profile is assigned to
					' modUtilityMain.goProfile.
					BatchDownload = mbBatchDownload
				End If
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				' The & operator here builds the same text as the + used in the other handlers,
				' because every operand is a String.
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As Boolean)
			' The raw request is stored, and the profile check happens only on read, so setting
			' True does not mean the getter will return True.
			mbBatchDownload = value
		End Set
	End Property
	
	'Option to Download only FL Symbols
	Public Property DownloadFLSymbolsOnly() As Boolean
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' DownloadFLSymbolsOnly is returned as stored, with no link to BatchDownload or
				' the profile in this class.
				DownloadFLSymbolsOnly = mbDownloadFLSymbolsOnly
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbDownloadFLSymbolsOnly = Value
		End Set
	End Property
	
	Public Property GeometryServer() As Boolean
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' GeometryServer is a plain stored flag; no other member here reads
				' mbGeometryServer.
				GeometryServer = mbGeometryServer
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As Boolean)
			mbGeometryServer = value
		End Set
	End Property
	
	''' <summary>
	''' goLoadSave, goLSNSData and goLSCSVData are three separate INSLoadSave slots kept on this
	''' instance rather than in modUtilityMain, so assigning one never affects the others or other
	''' CGlobals instances.
	''' </summary>
	Public Property goLoadSave() As INSLoadSave
		'UPGRADE_NOTE: Object goLoadSave may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				goLoadSave = Me.moLoadSave
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As INSLoadSave)
			moLoadSave = value
		End Set
	End Property
	
	Public Property goLSNSData() As INSLoadSave
		'UPGRADE_NOTE: Object goLSNSData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' Reads moLSNSData only; a logged failure makes the getter return Nothing.
				goLSNSData = Me.moLSNSData
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As INSLoadSave)
			moLSNSData = value
		End Set
	End Property
	
	Public Property goLSCSVData() As INSLoadSave
		'UPGRADE_NOTE: Object goLSCSVData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' Reads moLSCSVData only; its setter has no guard, so Nothing is accepted.
				goLSCSVData = Me.moLSCSVData
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
		Set(ByVal value As INSLoadSave)
			moLSCSVData = value
		End Set
	End Property
	
	''' <summary>
	''' Each of the read-only properties from here on returns a fixed literal on every call, with no
	''' backing field and no setter. DISPLAY_VER and PRODUCT_DISPLAY_VER return the same literal,
	''' but each has its own copy, so editing one leaves the other unchanged.
	''' </summary>
	Public ReadOnly Property DISPLAY_VER() As String
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				DISPLAY_VER = "2016"
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
	End Property
	Public ReadOnly Property PRODUCT_MAJOR() As String
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' PRODUCT_MAJOR returns a String, not a number, so callers that compare it
				' numerically must convert it first.
				PRODUCT_MAJOR = "22"
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
	End Property
	Public ReadOnly Property PRODUCT_DRIVE() As String
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' PRODUCT_DRIVE returns a drive specifier that already includes the colon, so
				' callers joining it to a path should not add another.
				PRODUCT_DRIVE = "X:"
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
	End Property
	Public ReadOnly Property PRODUCT_VERSION_RELEASE() As String
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' PRODUCT_VERSION_RELEASE is also a String, so a string comparison against another
				' release value orders by characters, not by numeric value.
				PRODUCT_VERSION_RELEASE = "3"
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
	End Property
	Public ReadOnly Property PRODUCT_DISPLAY_VER() As String
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				PRODUCT_DISPLAY_VER = "2016"
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
	End Property
	Public ReadOnly Property REVISION_LETTER() As String
		Get
			Dim nativeExceptionInfo As String = String.Empty
			Try
				' REVISION_LETTER returns a single character typed as String, not Char, so callers
				' compare it with string operators.
				REVISION_LETTER = "I"
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), nativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + nativeExceptionInfo, False)
			End Try
		End Get
	End Property
End Class
