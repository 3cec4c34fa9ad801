Option Explicit On

Imports DrasaDex
Imports OTPatternEngine2016
Imports OTUtility2016
Imports OTVotingEngine2016

' CAnalyze's state: the symbol it analyzes, its data object, and one record a periodicity/compression of the vote line.
Partial Public Class CAnalyze

    ' The analysis of one periodicity and compression.
    Private Structure TypePCS
        ''' <summary>
        ''' FindPCIndex matches a record on both nPeriodicity and nCompression together, so this
        ''' pair is the record's key.
        ''' </summary>
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim stats As TSTATS
        ''' <summary>
        ''' Holds the last-bar statistics of each enabled strategy's own signal set, keyed by
        ''' strategy name, while stats holds the figures for the combined set that follows the best
        ''' strategy.
        ''' </summary>
        Dim colStats As SortedList(Of String, TSTATS)
        Dim colSetupData As SortedList(Of String, CSetupData)
        Dim colDynamicTrendData As SortedList(Of String, CDynamicTrendData)
        ''' <summary>
        ''' RunSignalsPC fills oSignals or oSignalsDSS depending on its DSS flag. LoadVoteLine fills
        ''' one of the three slots, and the DSS flag wins over the server flag.
        ''' </summary>
        Dim oSignals As INSVotingSignals
        Dim oSignalsDSS As INSVotingSignals
        Dim oSignalsServer As INSVotingSignals
        Dim nCurrentSignal As Integer
        Dim nPreviousSignal As Integer
        Dim lOffset As Integer
        Dim dForwardTestStart As Date
        Dim dForwardTestEnd As Date
        Dim oPatternInfo As CPatternInfo
        Dim aoPatternsInfo() As CPatternInfo
    End Structure

    ''' <summary>
    ''' The parameterless constructor sizes this array to one element. Only the first mnPCCount
    ''' entries are scanned by FindPCIndex and ResetOffset.
    ''' </summary>
    Private matPCS() As TypePCS
    Private mnPCCount As Integer
    ''' <summary>
    ''' These two fields pick the series whose settings RunSignals reads from the profile.
    ''' </summary>
    Private mnMinPeriodicity As enuPeriodicity
    Private mnMinCompression As Short

    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    Private mnSymbolType As enuSymbolType
    Private moData As CRTData
    Private moSymbol As INSSymbol
    ''' <summary>
    ''' Every entry is cast to IOTAnalyzeNotify when enumerated, and entries that are Nothing are
    ''' skipped.
    ''' </summary>
    Private mcolNotify As New Collection
    Private moIndicatorColObjects As New Dictionary(Of String, Single())

    Private mdBackTestDate As Date
    Private mdUpdatedBackTest As Date
    Private mdDateBTEnd As Date
    Private mdMarketDate As Date
    Private mdUpdatedData As Date
    Private mdUpdatedSignals As Date
    Private mbInitialized As Boolean
    ''' <summary>
    ''' RunSignals clears this only after every analyzed period has run without an exception.
    ''' </summary>
    Private mbBacktestOutOfDate As Boolean
    ' Initialize's re-entry flag
    Private b As Boolean

    Public Sub New()
        ReDim matPCS(0)
        moSymbol = New CSymbol
    End Sub

    Public Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        ' The chained constructor runs first so that matPCS and moSymbol exist before Initialize
        ' uses them.
        Me.New()
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        Initialize()
    End Sub

    ' The analysis: each analyzed period's strategies run over the symbol's bars (from the offset ResetOffset set).
    Private Sub RunSignals(ByVal bForceOptimize As Boolean, ByVal nTrainingPass As enuNeuralNetworkPass, ByVal bCalcGroupStats As Boolean)
        Dim tSettings As TypeAnalyzeSettings
        ' moData must already be assigned here, because TP is called on it before any period is
        ' checked.
        goProfile.GetAnalyzeSettings(moData.TP(mnMinPeriodicity, mnMinCompression), mnMinPeriodicity, mnMinCompression, tSettings)
        GetSymbolEnabledStrategies(tSettings)
        tSettings.dLastOptimized = mdUpdatedBackTest
        tSettings.dBTRunDate = goGlobals.OT_Now()
        ' moSymbol is bound to this symbol only during the loop. The Finally block rebinds it to
        ' empty values with type -1, even when a period throws.
        moSymbol.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, "CAnalyze.RunSignals")
        Try
            For i As Integer = 0 To goVote.NumPeriods - 1
                Dim oPeriod As CPeriod = goVote.Period(i)
                If oPeriod.Analyze Then
                    RunSignalsPC(oPeriod, tSettings, bForceOptimize, bCalcGroupStats, False)
                    NotifyClientsPC(oPeriod.Periodicity, oPeriod.Compression)
                End If
            Next
            mbBacktestOutOfDate = False
        Finally
            moSymbol.Initialize("", "", "", -1, "CAnalyze.RunSignals")
            goProcess.ProcessMajor = ""
        End Try
    End Sub

    ' One period: the voted signals of each strategy enabled on it (the parent set follows the best strategy), their
    ' statistics as of the last bar, kept in the period's record, saved with the vote line and written to the focus list.
    Private Sub RunSignalsPC(ByVal oPeriod As CPeriod, ByRef tSettings As TypeAnalyzeSettings, ByVal bForceOptimize As Boolean, ByVal bCalcGroupStats As Boolean, ByVal bDSS As Boolean)
        ' A negative index means there is no record for this period, and the period is then
        ' skipped without touching any state.
        Dim nPC As Integer = PCRecord(oPeriod.Periodicity, oPeriod.Compression, True)
        If nPC < 0 OrElse moData Is Nothing Then Exit Sub
        Dim oDP As COTDPBase = moData.DPObject(oPeriod.Periodicity, oPeriod.Compression)
        If oDP Is Nothing OrElse oDP.NumRec = 0 Then Exit Sub
        goProcess.ProcessMajor = TL("%1: Running signals...", msSymbol)

        ' This parent set collects the best strategy's signals and gets every strategy's set as a
        ' child. Its database follows the DSS flag.
        Dim oSignals As New CVotingSignals With {.Name = "All Strategies", .Symbol = msSymbol, .SymbolType = mnSymbolType, .Database = If(bDSS, goDBResultsDSS, goDBResults)}
        Dim tStats As TSTATS
        Dim colStats As New SortedList(Of String, TSTATS)
        For n As Integer = 0 To goVote.NumStrategies - 1
            Dim sStrategy As String = goVote.Strategy(n)
            If Not goVote.IsTimeFrameEnabledForStrategy(sStrategy, oPeriod.Periodicity, oPeriod.Compression) Then Continue For
            Dim oVoted As CSignalsBase = goVote.GetSignals(sStrategy, oDP, New OTIndi2016.CIndicatorLib)
            If oVoted Is Nothing Then Continue For
            Dim oChild As New CVotingSignals With {.Name = sStrategy, .Symbol = msSymbol, .SymbolType = mnSymbolType, .Database = If(bDSS, goDBResultsDSS, goDBResults)}
            ' If the best strategy is not loaded, the strategy at index 0 stands in for it. That
            ' happens only when strategy 0 passes both checks above; otherwise no set is best and
            ' tStats keeps its default value.
            Dim bBest As Boolean = StrComp(sStrategy, goVote.BestStrategy, CompareMethod.Text) = 0 OrElse (n = 0 AndAlso Not goVote.StrategyLoaded(goVote.BestStrategy))
            For i As Integer = 0 To oVoted.NumSignals - 1
                oChild.AddVotedSignal(oPeriod.Periodicity, oPeriod.Compression, oVoted.Signal(i).nSignal, oVoted.Signal(i).nRec)
                If bBest Then oSignals.AddVotedSignal(oPeriod.Periodicity, oPeriod.Compression, oVoted.Signal(i).nSignal, oVoted.Signal(i).nRec)
            Next
            oChild.AddSignalOrders(oDP, oPeriod.Periodicity, oPeriod.Compression)
            If bBest Then oSignals.AddSignalOrders(oDP, oPeriod.Periodicity, oPeriod.Compression)
            ' Assigning by key means that a repeated strategy name overwrites the earlier entry.
            colStats(sStrategy) = SetLastBarStats(oChild, oDP, oPeriod, sStrategy)
            If bBest Then tStats = SetLastBarStats(oSignals, oDP, oPeriod, sStrategy)
            ' Every child is attached, the best strategy's own set included, after its orders and
            ' statistics are computed.
            oSignals.AddChild(oChild)
        Next

        With matPCS(nPC)
            If bDSS Then .oSignalsDSS = oSignals Else .oSignals = oSignals
            .stats = tStats
            .colStats = colStats
            ' The offset returns to the first bar, matching ResetOffset.
            .lOffset = 0
        End With
        SaveVoteLineSignals(oPeriod.Periodicity, oPeriod.Compression, oSignals, bDSS)
        ' The record's pattern info is passed in as it stands. tStats may still be default when no
        ' strategy counted as best.
        UpdateFL(oSignals, oPeriod, oDP, moData.TP(oPeriod.Periodicity, oPeriod.Compression), tSettings, matPCS(nPC).oPatternInfo, tStats, colStats, bCalcGroupStats, bDSS, 0)
    End Sub

    Private Function SetLastBarStats(ByVal oSignals As CVotingSignalsBase, ByVal oDP As COTDPBase, ByVal oPeriod As CPeriod, ByVal sStrategy As String) As TSTATS
        Dim tStats As TSTATS
        ' Statistics are taken as of the last bar's date. NumRec is at least 1 here because
        ' RunSignalsPC exits on an empty series before calling this.
        oSignals.SignalStatistics(oDP, oPeriod.Periodicity, oPeriod.Compression, oDP.Date(oDP.NumRec - 1), False, tStats)
        tStats.sStrategy = sStrategy
        ' The backtest begin date is the first bar's date, e.g. a series of 250 bars gives the
        ' date at index 0, with the statistics taken at index 249.
        tStats.dBTBeginDate = oDP.Date(0)
        oSignals.SetVotedStatistics(oPeriod.Periodicity, oPeriod.Compression, tStats)
        Return tStats
    End Function

    ' The next run starts at each period's first bar again.
    Private Sub ResetOffset()
        ' Records at or beyond mnPCCount are left untouched.
        For i As Integer = 0 To mnPCCount - 1
            matPCS(i).lOffset = 0
        Next
    End Sub

    ' Option symbols carry their option data with the bars (CNSDPBase.OptionData); the data server refreshes them.
    Private Sub UpdateOptionsData()
    End Sub

    Friend Sub NotifyClientsPC(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        ' Each client gets an actTrades change for this one periodicity and compression.
        ' RunSignals calls this right after each analyzed period finishes.
        For Each oNotify As IOTAnalyzeNotify In mcolNotify
            If oNotify IsNot Nothing Then oNotify.NotifyChange(Me, IOTAnalyzeNotify.enuAnalysisChangedType.actTrades, nPeriodicity, nCompression)
        Next
    End Sub

    ''' <summary>
    ''' The DSS counterpart sends the same actTrades change through NotifyChangeDSS instead.
    ''' </summary>
    Friend Sub NotifyClientsPCDSS(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        For Each oNotify As IOTAnalyzeNotify In mcolNotify
            If oNotify IsNot Nothing Then oNotify.NotifyChangeDSS(Me, IOTAnalyzeNotify.enuAnalysisChangedType.actTrades, nPeriodicity, nCompression)
        Next
    End Sub

End Class
