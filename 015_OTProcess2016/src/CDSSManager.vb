' Runs the DSS pass over a profile's symbol lists: each symbol's price data and analysis objects
' are loaded once per list, and then each analyzed period is processed strategy by strategy,
' followed by one combined pass with an empty strategy name. Each pass walks every trade date
' between the earliest and latest order dates. On each date it ranks the entry orders, lets the
' configured market filters keep or remove them, and then recomputes the voted statistics. Only
' the combined pass writes the filtered signals back to the analysis objects and refreshes the
' focus list. Per-symbol state is carried in CSignalData: BuildAndRankEntrySignals writes its
' Rank, and CSignalByRankData.PassedFilters links ApplyMarketFilter to FinalizeMarketFiltering.
' Initialize must run first so the rank and filter singletons hold their definitions, and
' Terminate disposes them.
Imports DrasaDex
Imports OTVotingEngine2016
Imports OTUtility2016
Imports OTIndi2016
Imports OTWeb2016
Imports OTExchangeMgr2016
Imports System.Collections.Specialized
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Exposed to COM with fixed class and interface identifiers; callers reach it through IDSSManager,
''' and all public entry points log exceptions instead of letting filtered native failures escape.
''' </summary>
<ComClass("78706609-E9D1-4B26-B63A-E52E284E6347", "E42F8289-96D3-47CB-81C1-E486E39F6D4F")> _
Public Class CDSSManager
    Implements IDisposable, IDSSManager

    ''' <summary>
    ''' Pairs a market filter definition with the price data of the filter's own symbol for the
    ''' period being processed; DPObj stays Nothing for filters without a symbol, and
    ''' MeetsMarketFilterCondition then evaluates the signal's own data.
    ''' </summary>
    Private Class CMarketFilterObjects
        Public FilterObj As CDSSMarketFilter
        Public DPObj As CNSDPBase

        Public Sub New(oFilter As CDSSMarketFilter, oDP As CNSDPBase)
            FilterObj = oFilter
            DPObj = oDP
        End Sub
    End Class

    ''' <summary>
    ''' Exit order of one symbol on one date, keyed by the same symbol key as CSignalData; it is
    ''' only used to drop symbols from the in-trade dictionaries.
    ''' </summary>
    Private Class COrderData
        Public SymbolKey As String
        Public Order As COrderStrategy

        Public Sub New(sSymbolKey As String, oOrder As COrderStrategy)
            SymbolKey = sSymbolKey
            Order = oOrder
        End Sub
    End Class

    ''' <summary>
    ''' Everything loaded for one symbol during a list run; the data and analyze references and the
    ''' CSymbol stay held until the Finally block in RunAnalysisForList releases them.
    ''' </summary>
    Private Class CDataObjects
        Public SymbolObj As CSymbol
        Public DataObj As CRTData
        Public AnalyzeObj As CAnalyze
        Public AnalyzeSettings As TypeAnalyzeSettings
        Public ProfitDataObj As IProfitData

        Public Sub New(oSymbolObj As CSymbol, oData As CRTData, oAnalyze As CAnalyze, tAnalyzeSettings As TypeAnalyzeSettings)
            SymbolObj = oSymbolObj
            DataObj = oData
            AnalyzeObj = oAnalyze
            AnalyzeSettings = tAnalyzeSettings
        End Sub
    End Class

    ''' <summary>
    ''' One entry-order candidate on a single trade date; once PassedFilters is True, later filters
    ''' skip it and neither RemoveOrder nor FinalizeMarketFiltering will delete its order.
    ''' </summary>
    Private Class CSignalByRankData
        Public SignalData As CSignalData
        Public Order As COrderStrategy
        Public DP As COTDPBase
        Public PassedFilters As Boolean

        Public Sub New(oSignals As CSignalData, oOrder As COrderStrategy, oDP As COTDPBase)
            SignalData = oSignals
            Order = oOrder
            DP = oDP
        End Sub

        ''' <summary>
        ''' Deletes the order from the symbol's voting signals and clears Order only for candidates
        ''' that have not passed a filter, so callers can test Order Is Nothing to see that a
        ''' candidate is gone; accepted candidates are left untouched.
        ''' </summary>
        Public Sub RemoveOrder(oPeriod As CPeriod)
            If Not PassedFilters Then
                SignalData.Signals.RemoveOrder(oPeriod.Periodicity, oPeriod.Compression, Order)
                Order = Nothing
            Else
                oPeriod = oPeriod
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Per-symbol working state for one AnalyzeStrategy call; OriginalStats is the voted summary
    ''' taken before any orders are removed, and Rank is overwritten on every date the symbol has an
    ''' entry, so after the date walk it holds the rank from its last entry date.
    ''' </summary>
    Private Class CSignalData
        Public SymbolKey As String
        Public Signals As CVotingSignals
        Public OriginalStats As TSTATS
        Public DataObjects As CDataObjects
        Public DP As COTDPBase
        Public ProfitData As CProfitData
        Public Rank As Integer

        Public Sub New(sSymbolKey As String,
                       oSignals As CVotingSignals,
                       oOriginalStats As TSTATS,
                       oDataObjects As CDataObjects,
                       oDP As COTDPBase,
                       oProfitData As CProfitData)

            SymbolKey = sSymbolKey
            Signals = oSignals
            OriginalStats = oOriginalStats
            DataObjects = oDataObjects
            DP = oDP
            ProfitData = oProfitData
        End Sub
    End Class

    ''' <summary>
    ''' Orders by fEntrySignalRank from low to high with NaN ranks after all numbers; for example,
    ''' ranks 3, NaN and 1 sort as 1, 3, NaN, and two NaN ranks compare equal.
    ''' </summary>
    Private Class SignalRankComparerAscending
        Implements IComparer(Of CSignalByRankData)

        Public Function Compare(x As CSignalByRankData, y As CSignalByRankData) As Integer Implements IComparer(Of CSignalByRankData).Compare
            If (Not Single.IsNaN(x.Order.fEntrySignalRank) And Single.IsNaN(y.Order.fEntrySignalRank)) OrElse _
                x.Order.fEntrySignalRank < y.Order.fEntrySignalRank Then
                Return -1
            ElseIf (Single.IsNaN(x.Order.fEntrySignalRank) And Not Single.IsNaN(y.Order.fEntrySignalRank)) OrElse _
                x.Order.fEntrySignalRank > y.Order.fEntrySignalRank Then
                Return 1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders by fEntrySignalRank from high to low, again putting NaN ranks last; for example,
    ''' ranks 3, NaN and 1 sort as 3, 1, NaN. List.Sort is not stable, so equal ranks may come out
    ''' in any order.
    ''' </summary>
    Private Class SignalRankComparerDescending
        Implements IComparer(Of CSignalByRankData)

        Public Function Compare(x As CSignalByRankData, y As CSignalByRankData) As Integer Implements IComparer(Of CSignalByRankData).Compare
            If (Single.IsNaN(x.Order.fEntrySignalRank) And Not Single.IsNaN(y.Order.fEntrySignalRank)) OrElse _
                x.Order.fEntrySignalRank < y.Order.fEntrySignalRank Then
                Return 1
            ElseIf (Not Single.IsNaN(x.Order.fEntrySignalRank) And Single.IsNaN(y.Order.fEntrySignalRank)) OrElse _
                x.Order.fEntrySignalRank > y.Order.fEntrySignalRank Then
                Return -1
            Else
                Return 0
            End If
        End Function
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the signal rank and market filter definitions from the DSS subfolders under AppPath;
    ''' RunAnalysisForList exits silently when the profile's rank is not found, so this has to run
    ''' before RunAnalysis.
    ''' </summary>
    Public Sub Initialize() Implements IDSSManager.Initialize
        Dim sNativeInfo As String = String.Empty

        Try
            CDSSSignalRankManager.Instance.Load(AppPath & "\DSS\SignalRanks")
            CDSSMarketFilterManager.Instance.Load(AppPath & "\DSS\MarketBalance")
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Both singletons are disposed inside one Try, so an exception from the first Dispose skips
    ''' the second.
    ''' </summary>
    Public Sub Terminate() Implements IDSSManager.Terminate
        Dim sNativeInfo As String = String.Empty

        Try
            CDSSSignalRankManager.Instance.Dispose()
            CDSSMarketFilterManager.Instance.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' bForce is passed down as the flag that recomputes every order's entry rank value, so a
    ''' forced run requires earlier DSS results to exist; lists are processed one after another
    ''' until the user cancels.
    ''' </summary>
    Public Sub RunAnalysis(bCurrentFLListOnly As Boolean, bForce As Boolean) Implements IDSSManager.RunAnalysis
        Dim sNativeInfo As String = String.Empty

        Try
            Dim saListNames() As String
            Dim sListName As String
            Dim bHasResults As Boolean = False
            Dim oOTSignalWatch As IOTSignalWatch

            If bForce Then
                ' A forced run continues only when the combined results table exists and has at
                ' least one row; a missing table is treated the same as an empty one, and the user
                ' is told to run the regular analysis first.
                If DAOTableExists(goDBResults, "Orders_All Strategies") Then
                    Dim rst As dao.Recordset
                    rst = goDBResults.OpenRecordset("SELECT Count(*) As CNT FROM [Orders_All Strategies]", dao.RecordsetTypeEnum.dbOpenSnapshot)
                    Try
                        bHasResults = CInt(rst.Fields("CNT").Value) <> 0
                    Finally
                        rst.Close()
                    End Try
                End If

                If Not bHasResults Then
                    goMouse.Done()
                    goProcess.ProcessMajor = TL("No DSS results found")
                    MsgBox("No DSS results found. Please run regular analysis including DSS processing and try again", MsgBoxStyle.OkOnly, "No DSS results")
                    Exit Sub
                End If
            End If

            ' An empty list name stands for the current focus list in GetProfileListSymbols, which
            ' is also used when the profile has no saved lists.
            If bCurrentFLListOnly Then
                RunAnalysisForList(String.Empty, bForce)
            Else
                ' The signal watch control is created late-bound by its ProgID only to read the
                ' names of the profile's saved lists.
                oOTSignalWatch = CType(CreateObject("OT2016.CCtrlSignalWatch"), IOTSignalWatch)
                saListNames = oOTSignalWatch.GetProfileLists(goProfile.Name)
                If saListNames Is Nothing OrElse saListNames.Length = 0 Then
                    ' No saved lists -- just run on the default list
                    RunAnalysisForList(String.Empty, bForce)
                Else
                    For Each sListName In saListNames
                        RunAnalysisForList(sListName, bForce)
                        If goProcess.ProcessIsCanceled Then
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads and analyzes every symbol of one list and then releases all references; progress is
    ''' split into 25% for loading, 25% for all named-strategy passes together and 50% for the
    ''' combined passes. For example, with 2 analyzed periods and 4 strategies, each strategy pass
    ''' adds 3.125% and each combined pass adds 25%.
    ''' </summary>
    Private Sub RunAnalysisForList(sList As String, bForce As Boolean)
        Dim atSymbols() As tSymbol
        Dim sKey As String
        Dim nSymbols As Integer
        Dim colDataObjects As Dictionary(Of String, CDataObjects)
        Dim oSS As StringCollection
        Dim oAnalyze As CAnalyze
        Dim oData As CRTData
        Dim oDP As COTDPBase
        Dim oFilter As CDSSMarketFilter
        Dim oMarketFilterData As CMarketFilterObjects
        Dim tSymbol1 As tSymbol
        Dim tSymbol2 As tSymbol
        Dim oSymbolObj As CSymbol = Nothing ' Storing the copy of the symbol as symbol object is required by the CDataObjects object.
        Dim oDataObj As CDataObjects
        Dim tAnalyzeSettings As TypeAnalyzeSettings
        Dim listMarketFilters As List(Of CMarketFilterObjects)
        Dim oDataCopy As CRTData
        Dim nNumAnalyzed As Integer
        Dim dTimeShare As Double
        Dim dTimeShareEntryExit As Double
        Dim dPctDone As Double
        Dim nCount As Integer
        Dim nCount2 As Integer
        Dim oSignalRank As CDSSSignalRank
        Dim oStopwatch As Stopwatch

        oSS = New StringCollection
        oStopwatch = New Stopwatch

        ' Without the profile's configured signal rank nothing is done, and the cursor and process
        ' state are left unchanged because the Try has not been entered yet.
        If Not CDSSSignalRankManager.Instance.TryGetSignalRank(goProfile.DSSSettings.SignalRank, oSignalRank) Then
            Exit Sub
        End If

        ' Create a list of market filters used for filtering the DSS signals.
        ' First get the needed symbols data to access the price data.
        listMarketFilters = New List(Of CMarketFilterObjects)(goProfile.DSSSettings.MarketFilters.Count)
        ' Unknown filter names are skipped; each distinct non-empty filter symbol is collected
        ' once so that its price data gets loaded along with the list symbols.
        For Each tempFilter As String In goProfile.DSSSettings.MarketFilters
            If CDSSMarketFilterManager.Instance.TryGetMarketFilter(tempFilter, oFilter) Then
                listMarketFilters.Add(New CMarketFilterObjects(oFilter, Nothing))
                If oFilter.Symbol <> String.Empty AndAlso Not oSS.Contains(oFilter.Symbol) Then
                    oSS.Add(oFilter.Symbol)
                End If
            End If
        Next

        Try
            goMouse.Busy()

            goProcess.ProcessIsCancelable = True
            goProcess.ProcessIsDone = False
            goProcess.ProcessMajor = TL("%1: Running DSS analysis...", sList)

            ' Fills atSymbols and returns their count; an empty list leaves through the Finally
            ' block, which restores the cursor and marks the process done.
            nSymbols = goProfile.GetProfileListSymbols(sList, atSymbols)
            If nSymbols = 0 Then
                goProcess.ProcessMajor = TL("%1: Run DSS analysis done.", sList)
                Exit Sub
            End If

            goProcess.ProcessMajor = TL("%1: Loading data for DSS analysis...", sList)
            ' Make sure that we have access the needed symbols inside the list because we'll access
            ' their price data.
            For Each sKey In oSS
                ' Filter symbols that resolve are appended after the list symbols by growing the
                ' array one slot at a time, so they go through the same loading and strategy
                ' passes; unresolvable ones are only logged.
                If Not goOTProcessCallback.ResolveSymbolEx(sKey, "", "", enuSymbolType.enuSymbolTypeInvalid, tSymbol1, tSymbol2) Then
                    Log("DSS analysis - " & sKey & " symbol can't be resolved. Check the symbols database!")
                    Continue For
                End If

                ReDim Preserve atSymbols(nSymbols)
                atSymbols(nSymbols) = tSymbol2

                nSymbols += 1
            Next

            ' Load all data for the symbols inside the list.

            ' Key in the dictionary is the symbol key.
            colDataObjects = New Dictionary(Of String, CDataObjects)(nSymbols)
            oStopwatch.Start()
            For nCount = 0 To nSymbols - 1
                If goProcess.ProcessIsCanceled Then
                    Exit For
                End If

                ' A symbol that is both in the list and used by a filter yields the same key and
                ' is loaded only once.
                sKey = CProcessUtils.Key(atSymbols(nCount).sSymbol, atSymbols(nCount).sCountry, atSymbols(nCount).sExchange, atSymbols(nCount).nSymbolType)
                If colDataObjects.ContainsKey(sKey) Then Continue For

                ' Every reference taken from the data and analyze servers must be handed back
                ' through FreeReference; symbols without data are skipped before anything else is
                ' allocated.
                oData = goDataServer.GetReference(atSymbols(nCount).sSymbol, atSymbols(nCount).sCountry,
                                                  atSymbols(nCount).sExchange, atSymbols(nCount).nSymbolType, Nothing)
                If oData Is Nothing Then Continue For

                oSymbolObj = New CSymbol()
                oSymbolObj.SymType = atSymbols(nCount).nSymbolType
                oSymbolObj.SetSymbol(atSymbols(nCount).sSymbol, "CDSSManager.RunAnalysisForList")
                ' If loading the price data throws, the new CSymbol is disposed before the
                ' exception is rethrown to the outer Finally.
                Try
                    oData.LoadData(oSymbolObj.PathName(), oSymbolObj.PathIndex())
                Catch
                    oSymbolObj.Dispose()
                    Throw
                End Try

                oAnalyze = goAnalyzeServer.GetReference(atSymbols(nCount).sSymbol, atSymbols(nCount).sCountry,
                                                        atSymbols(nCount).sExchange, atSymbols(nCount).nSymbolType, Nothing)
                ' When there is no analyze object, the data reference just taken is returned and
                ' the symbol object disposed, so only symbols with all three objects reach
                ' colDataObjects.
                If oAnalyze Is Nothing Then
                    goDataServer.FreeReference(oData, Nothing)
                    oSymbolObj.Dispose()
                    Continue For
                End If

                oAnalyze.GetDataObject()

                oAnalyze.LoadDSSSignalsFromRegularSignals(oData)

                ' The analyze settings are read for the trade period of the analysis's smallest
                ' periodicity and compression, and DSS processing is switched on in the settings
                ' stored with this symbol.
                goProfile.GetAnalyzeSettings(oData.TP(oAnalyze.MinPeriodicity, oAnalyze.MinCompression), oAnalyze.MinPeriodicity, oAnalyze.MinCompression, tAnalyzeSettings)
                tAnalyzeSettings.bDSSEnabled = True

                ' Remove the already computed signals in the core signals here. This is needed because
                ' the user may previously run OTControl without setting the DSS enable flag in the
                ' analyze parameters. Hence, we need to make sure that we don't have the CSignalData class
                ' computing DSS and Trade signals on the old core signals when lauching the signal
                ' watch window.
                goVote.DeleteSymbolOrders(goProfile.Name, atSymbols(nCount).sSymbol, atSymbols(nCount).sCountry, atSymbols(nCount).nSymbolType, False, True)

                ' oDataCopy keeps the last symbol added; in the period loop its data object serves
                ' as the source from which the filter symbols' data is fetched.
                colDataObjects.Add(sKey, New CDataObjects(oSymbolObj, oData, oAnalyze, tAnalyzeSettings))
                ' Don't free the references here. Wait until the analysis run has finished.
                ' The references will be freed in the code below.
                oDataCopy = oData

                ' Loading covers the first quarter of the progress bar; for example, after symbol
                ' 3 of 12 the bar shows 0.25 * 3 / 12 = 6.25%.
                goProcess.ProcessPercent = CSng(0.25 * ((nCount + 1) / nSymbols)) * 100
            Next nCount
            oStopwatch.Stop()

            ' oDataCopy is set exactly when an entry is added, so both tests mean that nothing was
            ' loaded; leaving here runs only the outer Finally, since no references are held.
            If colDataObjects.Count = 0 OrElse oDataCopy Is Nothing Then
                goProcess.ProcessMajor = TL("%1: No symbols found to run DSS analysis", sList)
                Exit Sub
            End If

            Try
                ' Do the signals analysis.
                nNumAnalyzed = 0
                ' The analysis phase starts at the 25% mark left by loading.
                dPctDone = 1 / 4

                ' We will only run through the trade periods instead of all periods.
                Dim sortedListPeriods As New SortedList(goVote.NumPeriods)
                For nCount = 0 To goVote.NumPeriods - 1
                    If goVote.Period(nCount).Analyze Then nNumAnalyzed += 1
                    sortedListPeriods.Add(goVote.Period(nCount), goVote.Period(nCount))
                Next

                ' If no period is flagged for analysis, these shares divide by zero, but they are
                ' never used because the loop below skips every period.
                dTimeShareEntryExit = (1 / 4) * (1 / nNumAnalyzed) * (1 / goVote.NumStrategies)
                dTimeShare = (1 / 2) * (1 / nNumAnalyzed)

                ' Go through the periodicities.
                For nCount = 0 To goVote.NumPeriods - 1
                    If Not goVote.Period(nCount).Analyze Then Continue For

                    goProcess.ProcessMajor = TL("%1: Running DSS analysis for %2...", sList, goVote.Period(nCount).DescriptionTL)

                    ' A period missing from the reference symbol's data is skipped as a whole,
                    ' including its progress share.
                    oDP = oDataCopy.DPObject(goVote.Period(nCount).Periodicity, goVote.Period(nCount).Compression)
                    If oDP Is Nothing Then Continue For

                    ' Fetch all needed FLs for the market filters and adjust the timeframe if necessary.
                    For Each oMarketFilterData In listMarketFilters
                        ' Each filter with its own symbol gets that symbol's data at the current
                        ' period; with a non-zero Timeframe, AdjustTimeFrame may replace it with
                        ' data from another period found in sortedListPeriods.
                        If oMarketFilterData.FilterObj.Symbol <> String.Empty Then
                            oMarketFilterData.DPObj = oDP.GetDPEx(oMarketFilterData.FilterObj.Symbol, "", "", enuSymbolType.enuSymbolTypeInvalid,
                                                                  goVote.Period(nCount).Periodicity, goVote.Period(nCount).Compression)

                            If Not oMarketFilterData.DPObj Is Nothing AndAlso oMarketFilterData.DPObj.NumRec <> 0 AndAlso oMarketFilterData.FilterObj.Timeframe <> 0 Then
                                If Not CStrategyBlockUtils.AdjustTimeFrame(oMarketFilterData.DPObj, sortedListPeriods, oMarketFilterData.FilterObj.Timeframe, goVote.Period(nCount), oMarketFilterData.DPObj) Then

                                End If
                            End If
                        End If
                    Next

                    ' Go through the strategies.
                    For nCount2 = 0 To goVote.NumStrategies - 1
                        If goProcess.ProcessIsCanceled Then
                            goProcess.ProcessMajor = "DSS analysis canceled."
                            Exit Sub
                        End If

                        goProcess.ProcessMajor = TL("%1: Running DSS analysis for %2 - %3...", sList, goVote.Strategy(nCount2), goVote.Period(nCount).DescriptionTL)

                        oStopwatch.Start()
                        ' bForce becomes bCalculateRankValues, so rank values are only recomputed
                        ' on forced runs.
                        AnalyzeStrategy(dPctDone, dTimeShareEntryExit, atSymbols, colDataObjects, goVote.Strategy(nCount2), goVote.Period(nCount), oSignalRank, bForce, listMarketFilters)
                        oStopwatch.Stop()

                        dPctDone += dTimeShareEntryExit
                    Next nCount2

                    If goProcess.ProcessIsCanceled Then
                        Exit For
                    End If

                    goProcess.ProcessMajor = TL("%1: Running DSS analysis for %2 - %3...", sList, "All Strategies", goVote.Period(nCount).DescriptionTL)

                    oStopwatch.Start()

                    ' At this point, just pass in an empty string to run the signal ranking on
                    ' the the currently voted strategy.
                    AnalyzeStrategy(dPctDone, dTimeShare, atSymbols, colDataObjects, String.Empty, goVote.Period(nCount), oSignalRank, bForce, listMarketFilters)
                    dPctDone += dTimeShare

                    oStopwatch.Stop()
                Next nCount

                goOTProcessCallback.frmFocusListDataChanged()

                ' Do not wait when called from OTControl since the process status is shared
                goProcess.DoEvents(False)

                ' Let's free the references here.
                ' Otherwise, we will lose the real-time symbols from the analyze server forever.
            Finally
                ' Runs whether the analysis finished, was canceled or threw, and colDataObjects is
                ' the only record of the held references, so every loaded symbol is disposed and
                ' both server references are freed here.
                For Each oDataObj In colDataObjects.Values
                    oDataObj.SymbolObj.Dispose()
                    goAnalyzeServer.FreeReference(oDataObj.AnalyzeObj, Nothing)
                    goDataServer.FreeReference(oDataObj.DataObj, Nothing)
                Next
            End Try

            goProcess.ProcessMajor = TL("%1: Run DSS analysis done.", sList)
        Finally
            ' Runs on every exit after the outer Try is entered, including the early returns for
            ' an empty list or no loaded symbols.
            goMouse.Done()
            goProcess.ProcessIsDone = True

            If goProcess.ProcessIsCanceled Then
                goProcess.ProcessMajor = "DSS analysis canceled."
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs one strategy (an empty name means the combined vote) for one period in three phases.
    ''' First, per symbol, it collects the signals, the date bounds, the profit data, optional rank
    ''' values and the original voted stats. Second, it walks each trade date, ranking entries and
    ''' letting the market filters keep or remove them. Third, per symbol, it recomputes the voted
    ''' stats with the DSS rank. dTimeShareOffset is the progress position where this call starts.
    ''' </summary>
    Private Sub AnalyzeStrategy(dTimeShareOffset As Double,
                                dTimeShare As Double,
                                atSymbols() As tSymbol,
                                colDataObjects As Dictionary(Of String, CDataObjects),
                                sStrategy As String,
                                oPeriod As CPeriod,
                                oSignalRank As CDSSSignalRank,
                                bCalculateRankValues As Boolean,
                                listMarketFilters As List(Of CMarketFilterObjects))

        Dim bDumpRankFilter As Boolean
        Dim dTimeShareEntries As Double
        Dim dTimeShareEntryDay As Double
        Dim dTimeShareMapSignals As Double
        Dim nCount As Integer
        Dim sKey As String
        Dim oDataObjects As CDataObjects
        Dim oSignalData As CSignalData
        Dim oDP As COTDPBase
        Dim dtMinDate As DateTime = Date.MaxValue
        Dim dtMaxDate As DateTime = Date.MinValue
        Dim dtTempMinDate As DateTime = Date.MaxValue
        Dim dtTempMaxDate As DateTime = Date.MinValue
        Dim oProfitData As CProfitData
        Dim nNumIntradeLongs As Integer
        Dim nNumIntradeShorts As Integer
        Dim dAbsEntrySignalDate As DateTime
        Dim listEntrySignalsLongs As List(Of CSignalByRankData)
        Dim listEntrySignalsShorts As List(Of CSignalByRankData)
        Dim listSelectedEntrySignalsLongs As List(Of CSignalByRankData)
        Dim listSelectedEntrySignalsShorts As List(Of CSignalByRankData)
        Dim dictExitSignalsLongs As Dictionary(Of String, COrderData)
        Dim dictExitSignalsShorts As Dictionary(Of String, COrderData)
        Dim nNumTradeBarsBetween As Integer
        Dim nNumEntryPeriodsAnalyzed As Integer
        Dim lPctDone As Single
        Dim lPctDone2 As Single
        Dim tSTATSOriginal As TSTATS
        Dim nStartRecKey As Integer = 0
        Dim nEndRecKey As Integer = 0
        Dim nStartRecOpt As Integer = 0
        Dim nEndRecOpt As Integer = 0
        Dim dictSignals As Dictionary(Of String, CSignalData)
        Dim oTradePeriod As INSTradePeriodPC
        Dim oVS As CVotingSignals
        Dim oStopwatchOpt As Stopwatch
        Dim nOptRank As Integer
        Dim oTSTATSTemp As TSTATS
        Dim dictLongExitSignals As Dictionary(Of String, COrderStrategy)
        Dim dictShortExitSignals As Dictionary(Of String, COrderStrategy)
        Dim dPrevDate As Date = Date.MinValue
        Dim oCurrentRankData As CSignalByRankData
        Dim oFilter As CMarketFilterObjects

        oStopwatchOpt = New Stopwatch

        nNumIntradeLongs = 0
        nNumIntradeShorts = 0

        ' The combined pass gives half of its share to mapping and saving signals, while a named
        ' pass gives half to the date walk; for example, a combined share of 0.25 splits into
        ' 0.0625, 0.0625 and 0.125.
        If sStrategy = String.Empty Then
            ' Do all signal analysis for computing the entry and exit signals.

            ' Assign 25% of the split-up signal analysis to the initial entry and exit signal generation.
            dTimeShareEntries = dTimeShare / 4

            ' Assign 25% of the split-up signal analysis to the initial entry and exit simulation.
            dTimeShareEntryDay = dTimeShare / 4

            dTimeShareMapSignals = dTimeShare / 2
        Else
            dTimeShareEntries = dTimeShare / 4
            dTimeShareEntryDay = dTimeShare / 2
            dTimeShareMapSignals = dTimeShare / 4
        End If

        ' We don't need case-insensitive comparisons.
        dictSignals = New Dictionary(Of String, CSignalData)

        ' First compute the min/max order dates for all signals.
        For nCount = 0 To atSymbols.Length - 1
            If goProcess.ProcessIsCanceled Then
                Exit Sub
            End If

            sKey = CProcessUtils.Key(atSymbols(nCount).sSymbol, atSymbols(nCount).sCountry, atSymbols(nCount).sExchange, atSymbols(nCount).nSymbolType)

            If Not colDataObjects.TryGetValue(sKey, oDataObjects) Then
                Continue For
            End If

            ' A key already seen, such as a list symbol that is also a filter symbol, is processed
            ' only once.
            If dictSignals.ContainsKey(sKey) Then
                Continue For
            End If

            oVS = oDataObjects.AnalyzeObj.SignalsPCDSS(sStrategy, oPeriod.Periodicity, oPeriod.Compression)
            If oVS Is Nothing Then Continue For

            ' The symbol identity is set on the signals so BuildExitSignals can rebuild the same
            ' key from the signals object alone.
            With oVS
                .SetSymbol(atSymbols(nCount).sSymbol)
                .SetCountry(atSymbols(nCount).sCountry)
                .SetExchange(atSymbols(nCount).sExchange)
                .SetSymbolType(atSymbols(nCount).nSymbolType)
            End With

            oDP = oDataObjects.DataObj.DPObject(oPeriod.Periodicity, oPeriod.Compression)

            If oDP Is Nothing Then Continue For

            ' The per-symbol bounds are reset because GetMinMaxOrderDate only ever widens the
            ' bounds it is given; the overall bounds are then widened from them.
            dtTempMinDate = Date.MaxValue
            dtTempMaxDate = Date.MinValue

            GetMinMaxOrderDate(oDP, oPeriod, oVS, dtTempMinDate, dtTempMaxDate)

            If dtTempMinDate < dtMinDate Then dtMinDate = dtTempMinDate
            If dtTempMaxDate > dtMaxDate Then dtMaxDate = dtTempMaxDate

            ' Compute the main ProfitData object.
            If Not ((oVS.SymbolType = enuSymbolType.enuSymbolTypeForex) Or (oVS.SymbolType = enuSymbolType.enuSymbolTypeTxn) Or (oVS.SymbolType = enuSymbolType.enuSymbolTypeWarrant)) Then
                oProfitData = CProfitData.GetProfitData(oDataObjects.SymbolObj, Nothing)
            Else
                oProfitData = CProfitData.GetProfitData(oDataObjects.SymbolObj, oDP)
            End If

            ' Compute the DSS rank for every signal.
            If bCalculateRankValues Then
                CalculateDSSRankValues(oSignalRank, oPeriod.Periodicity, oPeriod.Compression,
                                       oDP, oDataObjects.SymbolObj, oDataObjects.AnalyzeSettings, oVS)
            End If

            ' Get the voted signal stats because the signals object will be updated when the signals are re-ranked.
            oVS.VotedStatistics(oPeriod.Periodicity, oPeriod.Compression, tSTATSOriginal)

            dictSignals.Add(sKey, New CSignalData(sKey, oVS, tSTATSOriginal, oDataObjects, oDP, oProfitData))
            ' Example: with a 0.0625 entry share, the 5th of 10 symbols moves the bar to offset +
            ' 0.03125.
            goProcess.ProcessPercent = CSng(dTimeShareOffset + dTimeShareEntries * (nCount + 1) / atSymbols.Length) * 100
        Next

        ' No symbol had any orders, so there is no date range to walk, and nothing is recomputed
        ' or saved for this strategy and period.
        If dtMinDate = Date.MaxValue Then
            Exit Sub
        End If

        If dtMaxDate = Date.MinValue Then
            Exit Sub
        End If

        If dtMinDate > dtMaxDate Then
            Exit Sub
        End If

        dTimeShareOffset += dTimeShareEntries

        ' Compute the trading day length.
        oTradePeriod = goTradePeriodMgr.DefaultTP(oPeriod.Periodicity, oPeriod.Compression)

        ' Used only as the progress denominator for the date walk below.
        nNumTradeBarsBetween = oTradePeriod.NumTradeBarsBetween(dtMinDate, dtMaxDate)

        dAbsEntrySignalDate = dtMinDate

        listEntrySignalsLongs = New List(Of CSignalByRankData)(100)
        listEntrySignalsShorts = New List(Of CSignalByRankData)(100)

        listSelectedEntrySignalsLongs = New List(Of CSignalByRankData)(100)
        listSelectedEntrySignalsShorts = New List(Of CSignalByRankData)(100)

        ' With in-trade counting on, these dictionaries hold, by symbol key, the longs and shorts
        ' that were accepted and have not exited yet; every use below is guarded by the same
        ' setting.
        If goProfile.DSSSettings.CountInTradeSignals Then
            ' Keep track of entry signals which have entered live trading.
            ' key is symbol key.
            dictLongExitSignals = New Dictionary(Of String, COrderStrategy)(100)
            dictShortExitSignals = New Dictionary(Of String, COrderStrategy)(100)
        End If

        ' Walks every trade date of the default trade period from the earliest signal entry date
        ' to the latest exit date found above.
        While dAbsEntrySignalDate <= dtMaxDate
            If goProcess.ProcessIsCanceled Then
                Exit Sub
            End If

            ' The selected lists are reused, so they must be emptied before
            ' BuildAndRankEntrySignals appends this date's entries.
            listSelectedEntrySignalsLongs.Clear()
            listSelectedEntrySignalsShorts.Clear()

            ' Fetch the entry signals and rank them.
            BuildAndRankEntrySignals(dAbsEntrySignalDate, oPeriod, True, oSignalRank.SortingOrderLongsAscending, dictSignals, listSelectedEntrySignalsLongs)
            BuildAndRankEntrySignals(dAbsEntrySignalDate, oPeriod, False, oSignalRank.SortingOrderShortsAscending, dictSignals, listSelectedEntrySignalsShorts)

            If goProfile.DSSSettings.CountInTradeSignals Then
                ' Get the exit signals of the current period.
                BuildExitSignals(dAbsEntrySignalDate, oPeriod, False, dictSignals, dictExitSignalsShorts)
                BuildExitSignals(dAbsEntrySignalDate, oPeriod, True, dictSignals, dictExitSignalsLongs)

                ' Remove the exited trades from the list of trades in progress.
                For Each oOrderData As COrderData In dictExitSignalsLongs.Values
                    If dictLongExitSignals.TryGetValue(oOrderData.SymbolKey, Nothing) Then
                        dictLongExitSignals.Remove(oOrderData.SymbolKey)
                    End If
                Next

                For Each oOrderData As COrderData In dictExitSignalsShorts.Values
                    If dictShortExitSignals.TryGetValue(oOrderData.SymbolKey, Nothing) Then
                        dictShortExitSignals.Remove(oOrderData.SymbolKey)
                    End If
                Next
            End If

            If bDumpRankFilter Then
                For Each oSignalRankData As CSignalByRankData In listSelectedEntrySignalsLongs
                Next

                For Each oSignalRankData As CSignalByRankData In listSelectedEntrySignalsShorts
                Next
            End If

            ' Filters are applied in their configured order and each one only considers candidates
            ' that earlier filters neither accepted nor removed. The entries a filter accepts are
            ' added to the in-trade sets, so the next filter's caps count them. For example, with
            ' MaxLongs 3 and one long in trade, a first filter accepting two longs fills every
            ' slot for the filters after it.
            For Each oFilter In listMarketFilters
                If goProfile.DSSSettings.CountInTradeSignals Then
                    nNumIntradeLongs = dictLongExitSignals.Count
                    nNumIntradeShorts = dictShortExitSignals.Count
                End If

                ' Apply the filter and update the selected signals list.
                ApplyMarketFilter(oFilter, oPeriod, dAbsEntrySignalDate, listSelectedEntrySignalsLongs, listSelectedEntrySignalsShorts,
                                  listEntrySignalsLongs, listEntrySignalsShorts, nNumIntradeLongs, nNumIntradeShorts, bDumpRankFilter)

                If goProfile.DSSSettings.CountInTradeSignals Then
                    For Each oCurrentRankData In listEntrySignalsLongs
                        dictLongExitSignals(oCurrentRankData.SignalData.SymbolKey) = oCurrentRankData.Order
                    Next
                    For Each oCurrentRankData In listEntrySignalsShorts
                        dictShortExitSignals(oCurrentRankData.SignalData.SymbolKey) = oCurrentRankData.Order
                    Next
                End If

                ' These lists hold only what the current filter accepted, so they are cleared
                ' before the next filter.
                listEntrySignalsLongs.Clear()
                listEntrySignalsShorts.Clear()
            Next

            ' Candidates that no filter accepted lose their orders here; with no filters
            ' configured, every entry order is kept.
            If listMarketFilters.Count > 0 Then
                FinalizeMarketFiltering(oPeriod, listSelectedEntrySignalsLongs)
                FinalizeMarketFiltering(oPeriod, listSelectedEntrySignalsShorts)
            End If

            dPrevDate = dAbsEntrySignalDate
            dAbsEntrySignalDate = oTradePeriod.NextTradeDate(dAbsEntrySignalDate)
            nNumEntryPeriodsAnalyzed += 1

            lPctDone = CSng(dTimeShareOffset + dTimeShareEntryDay * nNumEntryPeriodsAnalyzed / nNumTradeBarsBetween) * 100

            ' The bar is only updated when the rounded percentage changes; for example, going from
            ' 12.3 to 12.4 rounds to 12 both times and is skipped, while 12.6 rounds to 13 and is
            ' pushed.
            If CInt(lPctDone) <> CInt(lPctDone2) Then
                goProcess.ProcessPercent = lPctDone
                lPctDone2 = lPctDone
            End If
        End While

        dTimeShareOffset += dTimeShareEntryDay

        ' The counter is reused to count symbols for the progress of the final phase.
        nNumEntryPeriodsAnalyzed = 0
        oStopwatchOpt.Start()

        For Each oSignalData In dictSignals.Values
            If goProcess.ProcessIsCanceled Then
                goProcess.ProcessMajor = "DSS analysis canceled."
                Exit Sub
            End If

            ' Unlike the date walk, the recalculation uses each symbol's own trade period.
            oTradePeriod = oSignalData.DP.TradePeriod(oPeriod.Periodicity, oPeriod.Compression)
            ' Call 'CleanupSignals' here.
            ' We also need to call this function to update the rank sort key.
            oSignalData.Signals.CleanupSignals(oPeriod.Periodicity, oPeriod.Compression)

            ' Fills the key and optimization record ranges for this symbol's data and settings,
            ' which bound the voted statistics computed next.
            CStrategyBlockUtils.GetOptimizationIntervals(oSignalData.DP, oSignalData.DataObjects.AnalyzeSettings, nStartRecKey, nEndRecKey, nStartRecOpt, nEndRecOpt)

            ' Compute the voted BT stats here.
            oSignalData.Signals.CalcVotedStatistics(oSignalData.DP,
                                                    oTradePeriod.NumBarsPerYear,
                                                    oSignalData.DataObjects.SymbolObj,
                                                    oSignalData.DP.ProfitData,
                                                    oPeriod.Periodicity, oPeriod.Compression,
                                                    oSignalData.DP.NumRec - 1,
                                                    nStartRecKey, nEndRecKey, nStartRecOpt, nEndRecOpt,
                                                    sStrategy = String.Empty, oSignalData.DataObjects.AnalyzeSettings)

            ' The rank passed to UpdateFL depends on the sig of the stats taken before filtering,
            ' while the DSSRank written below depends on the sig after recalculation; any sig
            ' other than 0 or 8 carries the symbol's last assigned rank.
            If ((oSignalData.OriginalStats.sig <> 0) And (oSignalData.OriginalStats.sig <> 8)) Then
                nOptRank = oSignalData.Rank
            Else
                nOptRank = 0
            End If

            ' The recomputed stats are read back, given the DSS rank and written back, so the rank
            ' is stored alongside the recalculated summary.
            oSignalData.Signals.VotedStatistics(oPeriod.Periodicity, oPeriod.Compression, oTSTATSTemp)

            ' Assign the DSS rank to the voted record.
            If ((oTSTATSTemp.sig <> 0) And (oTSTATSTemp.sig <> 8)) Then
                oTSTATSTemp.DSSRank = oSignalData.Rank
            Else
                oTSTATSTemp.DSSRank = 0
            End If

            ' Here we need to set the DSSRank but keep the original BT summary results.
            oSignalData.Signals.SetVotedStatistics(oPeriod.Periodicity, oPeriod.Compression, oTSTATSTemp)

            ' Important: Save the DSS signals AFTER the CleanupSignals has been called
            '            and the rank value is added to the signal object.
            ' Set the signals object to CAnalyze.

            ' This is only performed for 'All Strategies'.
            If sStrategy = String.Empty Then
                ' The order matters: the signals are stored in the analysis object, then the vote
                ' line is updated with nOptRank, then the signals are saved with DSS enabled, and
                ' only after that are clients notified and the focus list row refreshed.
                oSignalData.DataObjects.AnalyzeObj.SetSignalsDSS(oPeriod.Periodicity, oPeriod.Compression, oSignalData.Signals)

                ' Since we have a ranking value here, we need to update CVoteLine with this value.
                oSignalData.DataObjects.AnalyzeObj.UpdateFL(oSignalData.Signals, oPeriod,
                                                            oSignalData.DP, oTradePeriod, oSignalData.DataObjects.AnalyzeSettings,
                                                            Nothing, New TSTATS, New SortedList(Of String, TSTATS), False, True, nOptRank)

                ' Update the regular signals file with the DSS signals enabled.
                oSignalData.DataObjects.AnalyzeObj.SaveVoteLineSignals(oPeriod.Periodicity, oPeriod.Compression, oSignalData.Signals, True)

                oSignalData.DataObjects.AnalyzeObj.NotifyClientsPCDSS(oPeriod.Periodicity, oPeriod.Compression)

                With oSignalData.DataObjects.DataObj
                    goOTProcessCallback.frmFocusListRefreshRow(.Symbol, .Country, .Exchange, .SymbolType)
                End With

                goProcess.DoEvents(False)
            End If

            nNumEntryPeriodsAnalyzed += 1

            ' Example: with a mapping share of 0.125 and 8 symbols, each symbol adds 1.5625
            ' percentage points.
            goProcess.ProcessPercent = CSng(dTimeShareOffset + dTimeShareMapSignals * nNumEntryPeriodsAnalyzed / dictSignals.Count) * 100
        Next
        oStopwatchOpt.Stop()
    End Sub

    ''' <summary>
    ''' Appends to colSignalsByRank, for each symbol, its entry order in the requested direction
    ''' whose signal entry date equals dDate, then sorts and numbers them. The caller clears the
    ''' list first. For example, descending ranks 0.7, NaN and 0.2 give the symbols ranks 1, 3 and
    ''' 2; the NaN candidate still gets a rank, but ApplyMarketFilter later removes its order.
    ''' </summary>
    Private Sub BuildAndRankEntrySignals(dDate As DateTime, oPeriod As CPeriod, bLongs As Boolean, bSortAcending As Boolean, _
                                         colSignals As Dictionary(Of String, CSignalData), colSignalsByRank As List(Of CSignalByRankData))
        Dim nCount As Integer
        Dim nRank As Integer
        Dim oOrder As COrderStrategy
        Dim oSignalData As CSignalData

        ' Fetch the entry signals and put the entry signals with ranking data in a sortable list.
        For Each oSignalData In colSignals.Values
            If Not GetEntryOrderByDate(oPeriod, oSignalData, dDate, oOrder) Then Continue For
            If oOrder.bLong <> bLongs Then Continue For

            colSignalsByRank.Add(New CSignalByRankData(oSignalData, oOrder, oSignalData.DP))
        Next

        If bSortAcending Then
            ' Sort in the ascending order because the lower the better.
            colSignalsByRank.Sort(New SignalRankComparerAscending)
        Else
            ' Sort in the Descending order because the higher the better.
            colSignalsByRank.Sort(New SignalRankComparerDescending)
        End If

        ' Every collected order already matches dDate, so the ranks run from 1 to Count in sort
        ' order, and trimming in ApplyMarketFilter drops from the end of this order.
        nRank = 1

        ' Assign the ranking.
        For nCount = 0 To colSignalsByRank.Count - 1
            If colSignalsByRank(nCount).Order.dSigEntryDate = dDate Then
                colSignalsByRank(nCount).SignalData.Rank = nRank
                nRank += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the caller's dictionary on each call, holding at most one exit per symbol: the
    ''' first non-end-of-data order whose exit date equals dDate.
    ''' </summary>
    Private Sub BuildExitSignals(dDate As DateTime, oPeriod As CPeriod, bLongs As Boolean, colSignals As Dictionary(Of String, CSignalData),
                                 ByRef colExitSignals As Dictionary(Of String, COrderData))
        Dim oSignalData As CSignalData
        Dim sKey As String
        Dim oOrder As COrderStrategy

        colExitSignals = New Dictionary(Of String, COrderData)

        For Each oSignalData In colSignals.Values
            If Not GetExitOrderByDate(oPeriod, oSignalData, dDate, oOrder) Then Continue For
            If oOrder.bLong <> bLongs Then Continue For

            With oSignalData.Signals
                sKey = CProcessUtils.Key(.Symbol, .Country, .Exchange, .SymbolType)
            End With

            colExitSignals.Add(sKey, New COrderData(sKey, oOrder))
        Next
    End Sub

    ''' <summary>
    ''' Fills each order's fEntrySignalRank from per-bar arrays built by the rank's long and short
    ''' functions, reading the bar at the order's signal entry record. For example, a long order
    ''' with nSigEntryRec 120 takes adRankData1(120). If either function is missing or fails, no
    ''' rank is changed.
    ''' </summary>
    Private Sub CalculateDSSRankValues(oRank As CDSSSignalRank, nPeriodicity As enuPeriodicity, nCompression As Short, oDP As COTDPBase, oSymbol As INSSymbol,
                                       ByRef tSettings As TypeAnalyzeSettings, oSignals As CVotingSignalsBase)
        Dim adRankData1() As Single
        Dim adRankData2() As Single
        Dim nCount As Integer
        Dim nNumOrders As Integer
        Dim aoOrders() As COrderStrategy

        If oDP.NumRec = 0 Then
            Exit Sub
        End If

        ' Use this variable to store the number of orders
        ' in the FL once.
        nNumOrders = oSignals.GetOrders(nPeriodicity, nCompression, aoOrders)
        If nNumOrders = 0 Then Exit Sub

        ' We calculate the ranking values based on the current signal list.
        If oRank.LongsFunctionInstance IsNot Nothing AndAlso oRank.ShortsFunctionInstance IsNot Nothing Then
            If oRank.LongsFunctionInstance.GetEntryFilterData(oDP, New CIndicatorLib, adRankData1, adRankData1, False) Then
                If oRank.ShortsFunctionInstance.GetEntryFilterData(oDP, New CIndicatorLib, adRankData2, adRankData2, False) Then
                    For nCount = 0 To nNumOrders - 1
                        If aoOrders(nCount).bLong Then
                            aoOrders(nCount).fEntrySignalRank = adRankData1(aoOrders(nCount).nSigEntryRec)
                        Else
                            aoOrders(nCount).fEntrySignalRank = adRankData2(aoOrders(nCount).nSigEntryRec)
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Computes the voted stats over the given record range and compares one of them with the
    ''' condition's value: btapr for the APR type, fBTAvgPerTrade for the PPT type and bthr for any
    ''' other type. A positive Comparison tests greater than, a negative one less than, and zero
    ''' equality. For example, Comparison 1 with CompareValue 10 and an APR of 12 sets bTrue. The
    ''' function always returns True; the outcome is in bTrue.
    ''' </summary>
    Private Function EvaluateRankCondition(nPeriodicity As enuPeriodicity, nCompression As Short, oDP As COTDPBase, oSymbol As INSSymbol,
                                           ByRef tSettings As TypeAnalyzeSettings, oSignals As CVotingSignalsBase, nStartRec As Integer,
                                           nEndRec As Integer, oCondition As CDSSSignalRankCondition, ByRef bTrue As Boolean) As Boolean
        Dim fValue As Single
        Dim tVotedStats As TSTATS

        ' Compute the stats at the current bar only.
        ' The CompressSignals flag must be set to false so that we will focus only on the
        ' optimization end rec signals.
        oSignals.CalcVotedStatistics(oDP, oDP.TradePeriodPC.NumBarsPerYear, oSymbol, oDP.ProfitData,
                                     nPeriodicity, nCompression, nEndRec, nStartRec, nEndRec - nStartRec + 1, nEndRec + 1,
                                     0, False, tSettings)

        oSignals.VotedStatistics(nPeriodicity, nCompression, tVotedStats)

        If TypeOf oCondition Is CDSSSignalRankConditionAPR Then
            fValue = tVotedStats.btapr
        ElseIf TypeOf oCondition Is CDSSSignalRankConditionPPT Then
            fValue = tVotedStats.fBTAvgPerTrade
        Else
            fValue = tVotedStats.bthr
        End If

        If oCondition.Comparison > 0 Then
            bTrue = (fValue > oCondition.CompareValue)
        ElseIf oCondition.Comparison < 0 Then
            bTrue = (fValue < oCondition.CompareValue)
        Else
            bTrue = (fValue = oCondition.CompareValue)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Walks the candidates in rank order and skips those that are gone or already accepted. A NaN
    ''' rank removes the order, and a candidate failing the filter condition is left for later
    ''' filters. A candidate that would push the in-trade count plus this filter's accepted entries
    ''' above the cap is removed. The rest are accepted, and then the long share is brought inside
    ''' the limits by dropping the lowest-ranked accepted entries from the over-represented side.
    ''' </summary>
    Private Sub ApplyMarketFilter(oFilter As CMarketFilterObjects, oPeriod As CPeriod, dDate As DateTime,
                                  colLongSignalsByRank As List(Of CSignalByRankData), colShortSignalsByRank As List(Of CSignalByRankData),
                                  longSignals As List(Of CSignalByRankData), shortSignals As List(Of CSignalByRankData),
                                  nNumIntradeLongs As Integer, nNumIntradeShorts As Integer, bDump As Boolean)
        Dim nCount As Integer
        Dim lPosLongs As Double
        Dim oData As CSignalByRankData

        For Each oData In colLongSignalsByRank
            If oData.Order Is Nothing Then
                If bDump Then Continue For
            ElseIf oData.PassedFilters Then
                If bDump Then Continue For
            ElseIf Single.IsNaN(oData.Order.fEntrySignalRank) Then
                oData.RemoveOrder(oPeriod)
            ElseIf Not MeetsMarketFilterCondition(oFilter, oData) Then
                If bDump Then Continue For
            ElseIf nNumIntradeLongs + longSignals.Count + 1 > oFilter.FilterObj.MaxLongs Then
                ' Too many longs in trade.
                oData.RemoveOrder(oPeriod)
            Else
                longSignals.Add(oData)
            End If
        Next

        For Each oData In colShortSignalsByRank
            If oData.Order Is Nothing Then
                If bDump Then Continue For
            ElseIf oData.PassedFilters Then
                If bDump Then Continue For
            ElseIf Single.IsNaN(oData.Order.fEntrySignalRank) Then
                oData.RemoveOrder(oPeriod)
            ElseIf Not MeetsMarketFilterCondition(oFilter, oData) Then
                If bDump Then Continue For
            ElseIf nNumIntradeShorts + shortSignals.Count + 1 > oFilter.FilterObj.MaxShorts Then
                ' Too many shorts in trade.
                oData.RemoveOrder(oPeriod)
                oData.Order = Nothing
            Else
                shortSignals.Add(oData)
            End If
        Next

        ' With nothing accepted, the long share would divide by zero and there is nothing to mark.
        If longSignals.Count = 0 AndAlso shortSignals.Count = 0 Then Exit Sub

        ' The long share is a fraction between 0 and 1 compared directly with the filter limits;
        ' for example, 3 longs and 1 short give 0.75, and with MaxLongsPerc 0.6 two longs are
        ' dropped (0.667, then 0.5).
        lPosLongs = longSignals.Count / (longSignals.Count + shortSignals.Count)

        If lPosLongs < oFilter.FilterObj.MinLongsPerc Then
            ' Too many shorts, cut the lowest ranked ones off.
            nCount = shortSignals.Count

            ' If no longs were accepted, the share stays 0, so with any positive minimum every
            ' accepted short is removed before the loop exits on an empty list.
            Do While lPosLongs < oFilter.FilterObj.MinLongsPerc And nCount >= 0
                nCount -= 1

                If nCount < 0 Then
                    nCount = nCount
                End If

                oData = shortSignals(shortSignals.Count - 1)
                oData.RemoveOrder(oPeriod)

                shortSignals.RemoveAt(shortSignals.Count - 1)

                If shortSignals.Count = 0 Then Exit Do

                lPosLongs = longSignals.Count / (longSignals.Count + shortSignals.Count)
            Loop
        ElseIf lPosLongs > oFilter.FilterObj.MaxLongsPerc Then
            ' Too many longs, cut the lowest ranked ones off.
            nCount = longSignals.Count

            Do While lPosLongs > oFilter.FilterObj.MaxLongsPerc AndAlso nCount >= 0
                nCount -= 1

                If nCount < 0 Then
                    nCount = nCount
                End If

                oData = longSignals(longSignals.Count - 1)
                oData.RemoveOrder(oPeriod)
                oData.Order = Nothing
                longSignals.RemoveAt(longSignals.Count - 1)

                If longSignals.Count = 0 Then Exit Do

                lPosLongs = longSignals.Count / (longSignals.Count + shortSignals.Count)
            Loop
        End If

        ' Mark longs and shorts remaining as passing.
        For Each oData In longSignals
            oData.PassedFilters = True
        Next

        For Each oData In shortSignals
            oData.PassedFilters = True
        Next
    End Sub

    ''' <summary>
    ''' Removes the order of every candidate still holding one that no filter accepted on this date.
    ''' </summary>
    Private Sub FinalizeMarketFiltering(oPeriod As CPeriod, colSignalsByRank As List(Of CSignalByRankData))
        Dim oData As CSignalByRankData

        For Each oData In colSignalsByRank
            If oData.Order Is Nothing Then Continue For

            If Not oData.PassedFilters Then
                oData.RemoveOrder(oPeriod)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the first order whose signal entry date is dDate and which is still open on that
    ''' date. An order whose signal exit is on or before dDate is skipped, unless it is an
    ''' end-of-data order whose exit date equals dDate. For example, an order entering and
    ''' signalling its exit on the same date is skipped.
    ''' </summary>
    Private Function GetEntryOrderByDate(oPeriod As CPeriod, oSignalData As CSignalData, dDate As DateTime, ByRef oOrder As COrderStrategy) As Boolean
        Dim nCount As Integer
        Dim nNumOrders As Integer
        Dim aoOrders() As COrderStrategy
        Dim bEndOfDataOrder As Boolean

        oOrder = Nothing

        nNumOrders = oSignalData.Signals.GetOrders(oPeriod.Periodicity, oPeriod.Compression, aoOrders)

        If nNumOrders = 0 Then Return False

        For nCount = 0 To nNumOrders - 1
            bEndOfDataOrder = IsEndOfDataOrder(aoOrders(nCount))

            If dDate = GetOrderSigEntryDate(aoOrders(nCount)) Then
                ' Check for entry and exit date.
                If bEndOfDataOrder AndAlso dDate = GetOrderExitDate(aoOrders(nCount)) Then
                    ' This is a valid order.
                ElseIf dDate >= GetOrderSigExitDate(aoOrders(nCount)) Then
                    Continue For
                End If

                If bEndOfDataOrder Then
                    dDate = dDate
                End If

                oOrder = aoOrders(nCount)
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' End-of-data orders never count as exits here, so a symbol holding one stays in the in-trade
    ''' sets once accepted.
    ''' </summary>
    Private Function GetExitOrderByDate(oPeriod As CPeriod, oSignalData As CSignalData, dDate As DateTime, ByRef oOrder As COrderStrategy) As Boolean
        Dim nCount As Integer
        Dim nNumOrders As Integer
        Dim aoOrders() As COrderStrategy
        Dim bEndOfDataOrder As Boolean

        oOrder = Nothing

        nNumOrders = oSignalData.Signals.GetOrders(oPeriod.Periodicity, oPeriod.Compression, aoOrders)

        If nNumOrders = 0 Then Return False

        For nCount = 0 To nNumOrders - 1
            bEndOfDataOrder = IsEndOfDataOrder(aoOrders(nCount))

            If Not bEndOfDataOrder AndAlso dDate = GetOrderExitDate(aoOrders(nCount)) Then
                oOrder = aoOrders(nCount)
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Treats an order as end-of-data when nExitExecution is 0 or has every bit of the 496 mask
    ''' set; any other non-zero value makes it a regular exit.
    ''' </summary>
    Private Function IsEndOfDataOrder(oOrder As COrderStrategy) As Boolean
        If oOrder.nExitExecution <> 0 AndAlso (oOrder.nExitExecution And 496) <> 496 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The first trade plan step's date takes precedence over dEntryDate when a trade plan exists.
    ''' </summary>
    Private Function GetOrderEntryDate(oOrder As COrderStrategy) As Date
        If oOrder.aoOrderTradePlan Is Nothing OrElse oOrder.aoOrderTradePlan.Length = 0 Then
            Return oOrder.dEntryDate
        Else
            Return oOrder.aoOrderTradePlan(0).dDate
        End If
    End Function

    ''' <summary>
    ''' The last trade plan step's date takes precedence; without a plan, a dExitDate on or before
    ''' the cutoff literal counts as unset and the signal exit date is used instead.
    ''' </summary>
    Private Function GetOrderExitDate(oOrder As COrderStrategy) As Date
        If oOrder.aoOrderTradePlan Is Nothing OrElse oOrder.aoOrderTradePlan.Length = 0 Then
            If oOrder.dExitDate <= #1/1/1900# Then
                Return oOrder.dSigExitDate
            Else
                Return oOrder.dExitDate
            End If
        Else
            Return oOrder.aoOrderTradePlan(oOrder.aoOrderTradePlan.Length - 1).dDate
        End If
    End Function

    Private Function GetOrderSigEntryDate(oOrder As COrderStrategy) As Date
        Return oOrder.dSigEntryDate
    End Function

    Private Function GetOrderSigExitDate(oOrder As COrderStrategy) As Date
        Return oOrder.dSigExitDate
    End Function

    ''' <summary>
    ''' Only the first order's signal entry date and the last order's exit date of each signal set
    ''' are checked, and child signal sets are searched recursively; the ByRef bounds are only ever
    ''' widened. A set with no orders returns before its children are visited.
    ''' </summary>
    Private Sub GetMinMaxOrderDate(oDP As CNSDPBase, oPeriod As CPeriod, oSignals As CVotingSignalsBase,
                                   ByRef dMinOrderDate As DateTime, ByRef dMaxOrderDate As DateTime)
        Dim dtMinDate As Date
        Dim dtMaxDate As Date
        Dim nCount As Integer
        Dim nNumOrders As Integer
        Dim aoOrders() As COrderStrategy

        nNumOrders = oSignals.GetOrders(oPeriod.Periodicity, oPeriod.Compression, aoOrders)
        If nNumOrders = 0 Then Exit Sub

        dtMinDate = GetOrderSigEntryDate(aoOrders(0))
        If dtMinDate < dMinOrderDate Then dMinOrderDate = dtMinDate

        dtMaxDate = GetOrderExitDate(aoOrders(nNumOrders - 1))
        If dtMaxDate > dMaxOrderDate Then dMaxOrderDate = dtMaxDate

        For nCount = 0 To oSignals.NumChildSignals - 1
            GetMinMaxOrderDate(oDP, oPeriod, oSignals.ChildSignals(nCount), dMinOrderDate, dMaxOrderDate)
        Next
    End Sub

    ''' <summary>
    ''' Evaluates the filter function on the filter symbol's data when present, otherwise on the
    ''' candidate's own data, and reads the value at the order's signal entry date. Empty or missing
    ''' data and a failed function call both fail the condition. A date with no matching record
    ''' passes; for example, a lookup returning -1 yields True. Otherwise any non-zero value passes.
    ''' </summary>
    Private Function MeetsMarketFilterCondition(oFilter As CMarketFilterObjects, oData As CSignalByRankData) As Boolean
        Dim adStrong() As Single
        Dim nRec As Integer
        Dim oDP As CNSDPBase
        Dim oIndiLib As CIndicatorLib = New CIndicatorLib

        If oFilter.DPObj IsNot Nothing Then
            oDP = oFilter.DPObj
        Else
            oDP = oData.DP
        End If

        If oDP Is Nothing OrElse oDP.NumRec = 0 Then
            Return False
        End If

        If Not oFilter.FilterObj.FunctionInstance.GetEntryFilterData(oDP, oIndiLib, adStrong, adStrong, False) Then Return False

        nRec = oDP.FindRecordByDate(GetOrderSigEntryDate(oData.Order))
        If nRec < 0 OrElse nRec >= oDP.NumRec Then Return True

        Return adStrong(nRec) <> 0
    End Function
End Class
