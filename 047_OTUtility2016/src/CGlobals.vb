' Holds application-wide settings and flags for COM clients. Most members are properties whose
' getter returns a private backing field and whose setter stores the value unchanged. Every getter
' and public function wraps its body in a Try whose Catch runs only when
' modOTError.FilterNativeException accepts the exception; it then logs through
' modOTError.LogError, and the member returns its type's default. Three read-only properties
' return fixed list identifiers, and three functions map a data-source name, by case-insensitive
' prefix, to a format letter, a folder name or a numeric ID. TradeViewFeature is the one getter
' that blocks: it waits up to 30 seconds on goCheckEntitlementsFinished before reading its field.
Option Strict Off
Option Explicit On

Imports SWLiveControl
Imports System.Runtime.InteropServices
Imports DrasaDex

<ComClass("ACB272CD-D711-4766-AA50-FB4E96B9AEC8", "4B94CF5A-E314-46F0-80F8-5A7F4594A2AD")>
Partial Public Class CGlobals

    ''' <summary>
    ''' The backing fields are read directly by the matching property getters and written by the
    ''' setters with no range or membership checks. Because VB initializes class fields, each starts
    ''' as False, 0, Nothing or the zero Date until a setter runs.
    ''' </summary>
    Private mnMode As DrasaDex.enuMode
    Private mnLimitBarsDaily As Integer
    Private mbLabModeBegin As Boolean
    Private mbEazyViewEnabled As Boolean
    Private mbSetupColumnPresent As Boolean
    Private mbLeadingIndiColumnPresent As Boolean
    Private mbAllSessions As Boolean
    Private mdGameMarketDate As Date
    Private mdLabMarketDate As Date
    Private mbServerGameMode As Boolean
    Private mbGameModeShowSymbols As Boolean
    Private mbGameModeShowGroups As Boolean
    Private msConfigDatabase As String
    Private mbGroupTrader As Boolean
    Private moIni As CIni
    Private mdbProfile As dao.Database
    Private mdbConfig As dao.Database
    Private mdbSymbols As dao.Database
    Private msSymbolDir As String
    Private mbExitStarted As Boolean
    Private mnGraphMode As DrasaDex.enuPCDGraphMode
    Private msChartTemplate As String
    Private moSeasonality As DrasaDex.ISeasonalityModuleBase
    Private moMoneyZone As DrasaDex.IMoneyZoneModuleBase
    Private mcolProfiles As SortedList
    Private moPairTrader As DrasaDex.IPairTraderModuleBase
    Private mbLabShowPatterns As Boolean
    Private mbLabmodeDump As Boolean
    Private mdLabModeStartDate As Date
    Private mdLabModeEndDataDate As Date
    Private mbLabModePatternStats As Boolean
    Private mbOmniScans As Boolean
    Private mbOnDemand As Boolean
    Private mnMainPeriodicity As DrasaDex.enuPeriodicity
    Private mnMainCompression As Short
    Private mbGeometryServer As Boolean
    Private mbBatchDownload As Boolean
    Private mbDownloadFLSymbolsOnly As Boolean
    Private moLoadSave As DrasaDex.INSLoadSave
    Private moLSNSData As DrasaDex.INSLoadSave
    Private moLSCSVData As DrasaDex.INSLoadSave
    Private mbTraceData As Boolean
    Private mbBypassDataFilter As Boolean
    Private mnChartSpeed As DrasaDex.enuChartSpeed
    Private mbDebugStats As Boolean
    Private mnNumRunsSignals As Integer
    Private mdTotalTimeSignals As Double
    Private mnNumRunsPatterns As Integer
    Private mdTotalTimePatterns As Double
    Private mnNumUpdatesFL As Integer
    Private mdTotalTimeUpdateFL As Double
    Private mnNumUpdatesPS As Integer
    Private mdTotalTimeUpdatePS As Double
    Private mnNumAnalysis As Integer
    Private mdTotalTimeAnalysis As Double
    Private mTStatisticsResetTime As TimeSpan
    Private mbSWLiveInstalled As Boolean
    Private msSWLivePath As String
    Private moUtility As CUtility
    Private mnBadTicksFilter As DrasaDex.enuBadTicksFilter
    Private mbOmniDataSplitsAdjustment As Boolean
    Private mbOmniDataDividendsAdjustment As Boolean
    Private mbOmniDataDistributionsAdjustment As Boolean
    Private mnOptionChainUpdateInterval As Integer
    Private mbOptionChainStayOnTop As Boolean
    Private mbOptionChainLockSymbol As Boolean
    Private mnModelingDataUpdate As DrasaDex.enuModelingDataUpdate
    Private mnRenkoCalculationPrice As DrasaDex.enuNTBCalcPrice
    Private mnPFCalculationPrice As DrasaDex.enuNTBCalcPrice
    Private mnRangeBarCalculationPrice As DrasaDex.enuNTBCalcPrice
    Private mbRealTimeDataFeed As Boolean
    Private mbOmniDataFeedSelected As Boolean
    Private mnOmniScanFilterTradingDays As Integer
    Private mbOmniVestPublisher As Boolean
    Private mbTradeViewFeature As Boolean
    Private mbTradeViewPublishTrades As Boolean
    Private mbNirvanaInternal As Boolean
    Private mbShowOmniVestAccounts As Boolean
    Private mbSyncMarketScansLists As Boolean
    Private mbUser1MinBarsForTickData As Boolean
    Private mbAnalysisOnFormingBarsInterval_Intraday As Boolean
    Private mbAnalysisOnFormingBarsInterval_Daily As Boolean
    Private mbAnalysisPriorBarCompletionSeconds As Boolean
    Private mbDontSendOrdersPositionsToOmniVest As Boolean
    Private mbEnableServerSignals As Boolean
    Private mbShowServerVoteLineInCharts As Boolean
    Private mcolSymbolToDisplaySymbol As Dictionary(Of String, String)
    Private mcolDisplaySymbolToSymbol As Dictionary(Of String, String)
    Private mcolGroupToDisplayGroup As Dictionary(Of String, String)
    Private mcolDisplayGroupToGroup As Dictionary(Of String, String)
    Private mbEntitledForOptions As Boolean
    Private mbEntitledForOmniDataDelayed As Boolean
    Private mbEntitledForStrategyUpload As Boolean
    Private msNirvanaId As String
    Private msNirvanaPassword As String
    Private mbOmniLanguageEnabled As Boolean
    Private mbOmniDataDelayedMode As Boolean
    Private mbDrawingChart As Boolean
    Private mdEarningsPostDate As Date
    Private mbDownloadPremiumSubscriptions As Boolean
    Private mbDownloadCurrentFundamentals As Boolean
    Private mbDownloadHistoricalFundamentals As Boolean
    Private mbDownloadOptionsModelingData As Boolean
    Private mbRunAnalysisRegardlessOfNewTick As Boolean
    ''' <summary>
    ''' Typed as the IWin32Window interface, so it can hold any object that exposes a window Handle,
    ''' not only a Form.
    ''' </summary>
    Private moDotNetMainWindow As System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' The list identifiers are strings, not numbers: "1" here, "0" for static symbols and "2" for
    ''' positions. Callers must compare them as text, so "01" or " 1" will not match.
    ''' </summary>
    Public ReadOnly Property ALL_ANALYZED_LIST_ID() As String
          Get
            ' Passed to the exception filter and appended to the logged stack trace, so whatever
            ' native details it holds after the filter reach the log.
            Dim sNativeErrorInfo As String = String.Empty

              Try
                  ALL_ANALYZED_LIST_ID = "1"

              Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                  ' This runs only when FilterNativeException returned True. VB evaluates the When
                  ' clause before the stack unwinds, which is why Marshal.GetExceptionPointers can
                  ' still reach the faulting context there. If the filter returns False, the
                  ' exception passes on to the caller. After logging, the property's return value
                  ' was never assigned, so it returns Nothing.
                  modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
              End Try
          End Get
    End Property

    Public ReadOnly Property STATIC_SYMBOLS_LIST_ID() As String
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          STATIC_SYMBOLS_LIST_ID = "0"

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          ' Same filtered logging as the other getters. Because the constant is assigned on the
          ' first line of the Try, a caught exception leaves the result as Nothing rather than
          ' "0".
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
    End Property

    Public ReadOnly Property POSITIONS_LIST_ID() As String
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                POSITIONS_LIST_ID = "2"

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
    End Property


    ''' <summary>
    ''' VB does not check that an enum value is a defined member. A value cast from any integer is
    ''' therefore stored and later returned as-is.
    ''' </summary>
    Public Property Mode() As DrasaDex.enuMode
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          Mode = mnMode

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
      Set(ByVal Value As DrasaDex.enuMode)
        ' The setter has no Try block. It only assigns the field, and callers see the new value on
        ' the next get.
        mnMode = Value
      End Set
    End Property

    ''' <summary>
    ''' A plain flag with no side effects. Setting it does not touch TradeViewFeature or
    ''' TradeViewPublishTrades, which are stored separately.
    ''' </summary>
    Public Property OmniVestPublisher() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                OmniVestPublisher = mbOmniVestPublisher

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOmniVestPublisher = Value
        End Set
    End Property

    ''' <summary>
    ''' The one getter here that can block the calling thread. Reading it from a UI thread before
    ''' entitlements are checked can freeze that thread for up to 30 seconds.
    ''' </summary>
    Public Property TradeViewFeature() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                ' WaitOne(30000) waits at most 30000 ms, which is 30 seconds, for
                ' goCheckEntitlementsFinished to be signaled. It returns False on timeout and True
                ' as soon as the handle is signaled.
                If Not goCheckEntitlementsFinished.WaitOne(30000) Then
                    ' A timeout is only logged. Execution continues to the next line, so the
                    ' caller still gets the field's current value, which may not reflect the
                    ' entitlement check yet.
                    Log("TradeViewFeature: Wait for Check entitlements to finish timeout.")
                End If
                TradeViewFeature = mbTradeViewFeature

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' The setter neither waits on nor signals goCheckEntitlementsFinished. A value written
            ' before the check finishes is returned by the next get once the wait ends or times
            ' out.
            mbTradeViewFeature = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from TradeViewFeature. This getter does not wait on the entitlement
    ''' handle, so it can return a value while TradeViewFeature is still blocking.
    ''' </summary>
    Public Property TradeViewPublishTrades() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                TradeViewPublishTrades = mbTradeViewPublishTrades

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbTradeViewPublishTrades = Value
        End Set
    End Property

    Public Property NirvanaInternal() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                NirvanaInternal = mbNirvanaInternal

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbNirvanaInternal = Value
        End Set
    End Property

    ''' <summary>
    ''' RealTimeDataFeed and OmniDataFeedSelected are independent flags. Setting one never updates
    ''' the other, so code that needs both must set both.
    ''' </summary>
    Public Property RealTimeDataFeed() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                RealTimeDataFeed = mbRealTimeDataFeed

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbRealTimeDataFeed = Value
        End Set
    End Property

    Public Property OmniDataFeedSelected() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                OmniDataFeedSelected = mbOmniDataFeedSelected

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOmniDataFeedSelected = Value
        End Set
    End Property

    ''' <summary>
    ''' OmniDataDelayedMode is kept separate from mbEntitledForOmniDataDelayed. Setting this flag
    ''' does not check or change that entitlement field.
    ''' </summary>
    Public Property OmniDataDelayedMode() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                OmniDataDelayedMode = mbOmniDataDelayedMode

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOmniDataDelayedMode = Value
        End Set
    End Property

    Public Property OmniLanguageEnabled() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                OmniLanguageEnabled = mbOmniLanguageEnabled

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOmniLanguageEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps a data-source name to a one-letter code by testing prefixes in a fixed order and
    ''' returning on the first match. For example, "OmniData" gives "B", "Metastock 7" gives "M" and
    ''' "csv files" gives "V". Matching uses the current culture and ignores case.
    ''' </summary>
    Public Function GetDataSourceFormat(ByVal sDataSource As String) As String
        Dim sNativeErrorInfo As String = String.Empty

        Try
            ' A Nothing argument makes StartsWith throw NullReferenceException. Whether it is
            ' logged or passes to the caller depends on the filter; if it is logged, the function
            ' returns Nothing.
            If sDataSource.StartsWith("omni", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceFormat = "B"
            ElseIf sDataSource.StartsWith("Metastock", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceFormat = "M"
            ElseIf sDataSource.StartsWith("AIQ", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceFormat = "A"
            ElseIf sDataSource.StartsWith("Worden", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceFormat = "W"
            ElseIf sDataSource.StartsWith("CSI", StringComparison.CurrentCultureIgnoreCase) Then
                ' "CSI" and "CSV" share their first two letters, so the third letter decides the
                ' result. "CSI Data" gives "C" and "csv" gives "V"; a bare "CS" matches neither
                ' and falls through to "".
                GetDataSourceFormat = "C"
            ElseIf sDataSource.StartsWith("CSV", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceFormat = "V"
            Else
                ' An unrecognized name returns an empty string, which is distinct from the Nothing
                ' returned after a caught exception. Callers that test with String.IsNullOrEmpty
                ' treat both cases alike.
                GetDataSourceFormat = ""
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Recognizes only four of the six prefixes that GetDataSourceFormat knows. "Metastock" and
    ''' "CSI" names get "" here even though they have format letters. For example, "Worden TC2000"
    ''' gives "TC2000 V4" and "aiq" gives "AIQ 32".
    ''' </summary>
    Public Function GetDataSourcePath(ByVal sDataSource As String) As String
        Dim sNativeErrorInfo As String = String.Empty

        Try
            ' Only the prefix is tested, so any name beginning with "omni" in any case maps to
            ' "OMNIDATA" whatever follows. For example, "OmniData Delayed" also gives "OMNIDATA".
            If sDataSource.StartsWith("omni", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourcePath = "OMNIDATA"
            ElseIf sDataSource.StartsWith("AIQ", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourcePath = "AIQ 32"
            ElseIf sDataSource.StartsWith("Worden", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourcePath = "TC2000 V4"
            ElseIf sDataSource.StartsWith("CSV", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourcePath = "CSV"
            Else
                GetDataSourcePath = ""
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same four prefixes and order as GetDataSourcePath, so the two functions agree on
    ''' which sources are known. For example, "Worden" gives 1001 and "Metastock" gives 0.
    ''' </summary>
    Public Function GetDataSourceID(ByVal sDataSource As String) As Integer
        Dim sNativeErrorInfo As String = String.Empty

        Try
            If sDataSource.StartsWith("omni", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceID = 1010
            ElseIf sDataSource.StartsWith("AIQ", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceID = 1002
            ElseIf sDataSource.StartsWith("Worden", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceID = 1001
            ElseIf sDataSource.StartsWith("CSV", StringComparison.CurrentCultureIgnoreCase) Then
                GetDataSourceID = 1003
            Else
                ' Zero marks an unknown source. A caught exception also leaves the Integer result
                ' at its default of 0, so callers cannot tell the two cases apart.
                GetDataSourceID = 0
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The setter accepts any Integer, including zero and negative values. No clamping or
    ''' validation happens here.
    ''' </summary>
    Public Property LimitBarsDaily() As Integer
        Get
            Dim sNativeErrorInfo As String = String.Empty

            Try
                LimitBarsDaily = mnLimitBarsDaily

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            mnLimitBarsDaily = Value
        End Set
    End Property

    ''' <summary>
    ''' Like Mode, this stores any enuChartSpeed value without checking that it is a defined member.
    ''' </summary>
    Public Property ChartSpeed() As DrasaDex.enuChartSpeed
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          ChartSpeed = mnChartSpeed

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
      Set(ByVal Value As DrasaDex.enuChartSpeed)
        mnChartSpeed = Value
      End Set
    End Property

    ''' <summary>
    ''' A plain flag. Setting it does not change mdLabModeStartDate, mdLabModeEndDataDate or any
    ''' other lab-mode field.
    ''' </summary>
    Public Property LabModeBegin() As Boolean
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          LabModeBegin = mbLabModeBegin

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
      Set(ByVal Value As Boolean)
        mbLabModeBegin = Value
      End Set
    End Property

    Public Property EazyViewEnabled() As Boolean
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          EazyViewEnabled = mbEazyViewEnabled

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
      Set(ByVal Value As Boolean)
        mbEazyViewEnabled = Value
      End Set
    End Property

    ''' <summary>
    ''' SetupColumnPresent and LeadingIndicatorColumnPresent are independent flags. Setting one
    ''' never changes the other.
    ''' </summary>
    Public Property SetupColumnPresent() As Boolean
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          SetupColumnPresent = mbSetupColumnPresent

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
      Set(ByVal Value As Boolean)
        mbSetupColumnPresent = Value
      End Set
    End Property

    ''' <summary>
    ''' Backed by mbLeadingIndiColumnPresent, whose name is shortened from the property's. Search
    ''' for that field name when tracing writes.
    ''' </summary>
    Public Property LeadingIndicatorColumnPresent() As Boolean
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          LeadingIndicatorColumnPresent = mbLeadingIndiColumnPresent

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
      Set(ByVal Value As Boolean)
        mbLeadingIndiColumnPresent = Value
      End Set
    End Property

    Public Property AllSessions() As Boolean
      Get
        Dim sNativeErrorInfo As String = String.Empty


        Try
          AllSessions = mbAllSessions

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
          modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
        End Try
      End Get
      Set(ByVal Value As Boolean)
        mbAllSessions = Value
      End Set
    End Property

    ''' <summary>
    ''' Backed by mbOmniDataSplitsAdjustment, which is plural while the property name is singular.
    ''' Search for the field name when tracing writes.
    ''' </summary>
    Public Property OmniDataSplitAdjustment() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty


            Try
                OmniDataSplitAdjustment = mbOmniDataSplitsAdjustment

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOmniDataSplitsAdjustment = Value
        End Set
    End Property


    ''' <summary>
    ''' Split, dividend and distribution adjustments are three independent booleans. Turning one on
    ''' does not enable the others, and each stays False until its setter runs.
    ''' </summary>
    Public Property OmniDataDividendsAdjustment() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty


            Try
                OmniDataDividendsAdjustment = mbOmniDataDividendsAdjustment

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOmniDataDividendsAdjustment = Value
        End Set
    End Property


    ''' <summary>
    ''' The last of the three adjustment flags. Like its siblings, its getter logs through the same
    ''' native-exception filter and returns False if the Catch runs.
    ''' </summary>
    Public Property OmniDataDistributionsAdjustment() As Boolean
        Get
            Dim sNativeErrorInfo As String = String.Empty


            Try
                OmniDataDistributionsAdjustment = mbOmniDataDistributionsAdjustment

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrorInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOmniDataDistributionsAdjustment = Value
        End Set
    End Property

End Class
