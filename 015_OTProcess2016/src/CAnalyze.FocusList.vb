' Turns a symbol's voted signal statistics into FocusList table rows, group signal statistics and
' pattern statistics, and tells registered listeners when results change. UpdateFL is the main
' path. It reads voted statistics from the best-strategy signals, the child signals and the
' top-level signals. It compares them with the colStats cache so that SetFieldsForSignals only
' rewrites rows that changed. It fills the master strategy query's parameters and runs that query
' once at the end. RunGroupSignalsPC computes group statistics for each enabled non-server
' strategy and then "All Strategies", and hands each result to SetGroupSignalStats.
' UpdatePatternStrengh walks the pattern power levels, uses CheckPatternStatsSymbol to make sure
' rows exist, and copies pattern columns into the FocusList tables through
' UpdateSymbolPatternStats and UpdateSymbolPatternStatsFL.
Option Strict Off
Option Explicit On

Imports DrasaDex.modDelegates
Imports DrasaDex.modLocalize
Imports DrasaDex.modMain
Imports DrasaDex.modStrategy
Imports DrasaDex.modTrade
Imports DrasaDex.modWork
Imports OTPatternEngine2016
Imports OTPatternEngine2016.modPatterns
Imports OTPatternEngine2016.CPatternInfo
Imports OTToolbars2016.modMain
Imports OTUtility2016.modDBUtils
Imports OTUtility2016.modSignals
Imports OTUtility2016.modUtility
Imports OTUtility2016.modUtilityMain

Partial Public Class CAnalyze
    Implements DrasaDex.IOTDataNotify
    Implements DrasaDex.IAnalyze
    Implements System.IDisposable


    ''' <summary>
    ''' Returns the setup name to use for the voted signal of a timeframe. The result is empty when
    ''' no setups are configured or the timeframe has no PCRecord entry. When there are no signals,
    ''' or the vote is neutral or names no strategy, the result falls back to the default setup if
    ''' UseDefaultSetupWhenNoSignal is set, otherwise empty. Otherwise the setup comes from
    ''' GetSetupForStrategy.
    ''' </summary>
    Private Function GetSetupForSignal(ByVal sStrategy As String, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short) As String

        Dim nIndex As Integer
        Dim oSignals As DrasaDex.INSVotingSignals
        Dim tStats As DrasaDex.TSTATS
        Dim sSetup As String

        GetSetupForSignal = ""

        If goEasySetupManager.Setups.Count = 0 Then Exit Function 'If app isn't setting up Setups... Then don't do follow the signal 

        ' A negative index means there is no record for this periodicity and compression, so the
        ' empty result set above is returned.
        nIndex = PCRecord(nPeriodicity, nCompression, False)
        If nIndex < 0 Then Exit Function

        ' The fallback is stored as the result before the With block, so every early Exit Function
        ' below returns it rather than an empty string.
        sSetup = TIIf(goEasySetupManager.UseDefaultSetupWhenNoSignal, goEasySetupManager.DefaultSetup, "")
        GetSetupForSignal = sSetup

        With matPCS(nIndex)

            If .oSignals Is Nothing Then Exit Function
            ' An empty strategy name means the vote across all signals is used; a named strategy
            ' narrows it to that strategy's signals, which may be Nothing.
            If sStrategy.Length = 0 Then
                oSignals = .oSignals
            Else
                oSignals = .oSignals.GetSignals(sStrategy)
            End If

            If oSignals Is Nothing Then Exit Function

            Call oSignals.VotedStatistics(nPeriodicity, nCompression, tStats)

            If tStats.SigType = enuSignalType.sigNeutral Or tStats.sStrategy = "" Then Exit Function

            ' The caller's strategy wins when given; otherwise the strategy that won the vote is
            ' used. For example, with sStrategy "" and tStats.sStrategy "S", the setup of strategy
            ' S is returned.
            GetSetupForSignal = GetSetupForStrategy(TIIf(sStrategy.Length <> 0, sStrategy, tStats.sStrategy))

        End With

    End Function

    ''' <summary>
    ''' Looks up the strategy by unique id. An unknown strategy, or one with a blank Setup, yields
    ''' the manager's default setup, so callers always get the default rather than an empty name
    ''' from this path.
    ''' </summary>
    Private Function GetSetupForStrategy(ByVal sStrategy As String) As String

        Dim oStrategy As DrasaDex.CStrategyBlockBase

        oStrategy = goVote.GetStrategyByUniqueId(sStrategy)
        If oStrategy Is Nothing Then Return goEasySetupManager.DefaultSetup
        If oStrategy.Setup <> "" Then
            Return oStrategy.Setup
        Else
            Return goEasySetupManager.DefaultSetup
        End If

    End Function


    ''' <summary>
    ''' Maps an RGB colour to a sort rank, where 1 (blue dominant) is the favourite. Two-channel
    ''' ties are tested before single dominant channels. For example &amp;HFF00FF gives R=255, G=0,
    ''' B=255, so B=R and R&gt;G gives 2; &amp;H0000FF gives B dominant and 1; &amp;HFF8000 gives R
    ''' dominant and 8.
    ''' </summary>
    Private Function GetColorSortValueEx(ByVal nColor As Integer) As Integer

        Dim nR As Integer
        Dim nG As Integer
        Dim nB As Integer

        Dim nSort As Integer

        'remove alpha if contained in color
        nColor = nColor And &HFFFFFF

        ' The layout read is &HRRGGBB: red is the high byte, green the middle byte and blue the
        ' low byte.
        nR = (nColor \ &H10000) Mod 256
        nG = (nColor \ &H100) Mod 256
        nB = (nColor \ &H1) Mod 256

        ' Stays 5 when no rule matches, for example when all three channels are equal (black, any
        ' grey, white).
        nSort = 5 'white

        If nB = nR And nR > nG Then
            nSort = 2
        ElseIf nB = nG And nG > nR Then
            nSort = 3
        ElseIf nG = nR And nR > nB Then
            nSort = 4
        ElseIf nB > nR And nB > nG Then
            nSort = 1  'highest priority (fav) - blue
        ElseIf nG > nB And nG > nR Then
            nSort = 9
        ElseIf nR > nB And nR > nG Then
            nSort = 8
        End If

        GetColorSortValueEx = nSort
    End Function

    Private Sub RunGroupSignalsPC(ByVal oPeriod As OTUtility2016.CPeriod, ByVal oSignals As DrasaDex.INSVotingSignals)

        '''<summary>
        '''    Recalculates the Group Stast for economic asset 
        '''</summary>
        '''<param name="oPeriod"></param>
        '''<param name="oSignals"></param>
        '''<remarks></remarks>

        Dim tSettings As DrasaDex.TypeGroupTraderSettings
        Dim oDP As DrasaDex.COTDPBase
        Dim nCnt As Integer
        Dim nIndex As Integer
        Dim tStats As DrasaDex.TSTATS

        ' Group statistics need a data source, a data object for this period with at least one
        ' record, and a PCRecord slot; without any of these nothing is computed.
        If moData Is Nothing Then Exit Sub

        oDP = CType(moData.DPObject(oPeriod.Periodicity, oPeriod.Compression), DrasaDex.COTDPBase)
        If oDP Is Nothing Then Exit Sub

        'Exit If we don't have data... 
        If oDP.NumRec = 0 Then Exit Sub

        nIndex = PCRecord(oPeriod.Periodicity, oPeriod.Compression, False)
        If nIndex < 0 Then Exit Sub

        With moData

            ' ETF symbols and other symbols load separate group trader settings;
            ' bRunStrategiesOnGroupSymbols from these settings decides below how the results are
            ' stored.
            If moData.IsETFSymbol = True Then
                goProfile.LoadGroupTraderSettings(True, tSettings)
            Else
                goProfile.LoadGroupTraderSettings(False, tSettings)
            End If


            ' Server strategies and strategies not enabled for this periodicity and compression
            ' are skipped; each remaining strategy gets its own group statistics pass.
            For nCnt = 0 To goVote.NumStrategies - 1
                If goVote.IsServerStrategy(goVote.Strategy(nCnt)) = False Then
                    If goVote.IsTimeFrameEnabledForStrategy(goVote.Strategy(nCnt), oPeriod.Periodicity, oPeriod.Compression) Then
                        goProcess.ProcessMajor = TL("%1: Calculating %2 Group's Statistics for %3...", msSymbol, oPeriod.DescriptionTL, goVote.Strategy(nCnt))
                        Call goOTProcessCallback.CalculateGroupStatisticsPC(msSymbol, msCountry, msExchange, mnSymbolType, .SymbolClass, .RelativeSymbol, oPeriod.Periodicity, oPeriod.Compression, goVote.Strategy(nCnt), False, tSettings, tStats)
                        ' When strategies also run on group symbols, the flag passed is False, so
                        ' only the group fields are merged into the existing statistics; otherwise
                        ' the strategy's vote line is replaced by a single group signal.
                        Call SetGroupSignalStats(oSignals, oPeriod, goVote.Strategy(nCnt), oDP.NumRec, Not tSettings.bRunStrategiesOnGroupSymbols, tStats)
                        ' Yields to pending events between strategies, since each group
                        ' calculation can take time.
                        Call goProcess.DoEvents(True)
                    End If
                End If
            Next

            goProcess.ProcessMajor = TL("%1: Calculating %2 Group's Statistics for %3...", msSymbol, oPeriod.DescriptionTL, "All Strategies")

            ' The combined pass runs after the per-strategy loop and reuses the same tStats
            ' variable, under the "All Strategies" key that SetGroupSignalStats maps to the
            ' top-level signals.
            Call goOTProcessCallback.CalculateGroupStatisticsPC(msSymbol, msCountry, msExchange, mnSymbolType, .SymbolClass, .RelativeSymbol, oPeriod.Periodicity, oPeriod.Compression, "All Strategies", False, tSettings, tStats)
            Call SetGroupSignalStats(oSignals, oPeriod, "All Strategies", oDP.NumRec, Not tSettings.bRunStrategiesOnGroupSymbols, tStats)

        End With

    End Sub

    Private Sub SetGroupSignalStats(ByVal oSignals As DrasaDex.INSVotingSignals, _
                                    ByVal oPeriod As OTUtility2016.CPeriod, _
                                    ByVal sStrategy As String, _
                                    ByVal nNumRecs As Integer, _
                                    ByVal bSetVoteLineSignals As Boolean, _
                                    ByRef groupStats As DrasaDex.TSTATS)

        '''<summary>
        '''    Updates Super's Vote Line for the lGSig and fGSigCount variables
        ''' Only puts a single signal up to hold group's statistics
        '''</summary>
        '''<param name="oSignals"></param>
        '''<param name="oPeriod"></param>
        '''<param name="sStrategy"></param>
        '''<param name="nNumRecs"></param>
        '''<param name="bSetVoteLineSignals"></param>
        '''<param name="groupStats"></param>
        '''<remarks></remarks>

        Dim nVoteSignalCount() As Short
        Dim nNSigIndecies() As Integer
        Dim nTimeFrame() As Short
        Dim nNSigs() As Integer

        Dim nSigCnt As Integer
        Dim nSignalCount As Integer
        Dim tParentStats As DrasaDex.TSTATS
        Dim oStrategySignals As DrasaDex.INSVotingSignals
        Dim bAllInd As Boolean

        ' An empty name or "All Strategies", in any letter case, targets the top-level signals
        ' object itself; any other name selects that strategy's child signals, and Nothing ends
        ' the call.
        If sStrategy = "" Or StrComp(sStrategy, "All Strategies", CompareMethod.Text) = 0 Then
            oStrategySignals = oSignals
            bAllInd = True
        Else
            oStrategySignals = oSignals.GetSignals(sStrategy)
        End If
        If oStrategySignals Is Nothing Then Exit Sub

        If bSetVoteLineSignals = True Then

            ' For the combined case, every child's vote line is cleared, so only the single group
            ' signal set below remains on the top-level object.
            If bAllInd = True Then
                For nSigCnt = 0 To oStrategySignals.NumChildSignals - 1
                    'clear any vote line for the group's symbol
                    Call oStrategySignals.ChildSignals(nSigCnt).SetVoteLine(0, 0, 0, 0, Nothing, Nothing, Nothing, Nothing)
                Next
            Else
                'clear any vote line for the group's symbol
                Call oStrategySignals.SetVoteLine(0, 0, 0, 0, Nothing, Nothing, Nothing, Nothing)
            End If

            ' A single signal is built only for a non-zero group signal with at least one record.
            ' For example, with nNumRecs = 250 the signal list holds lGSig, its bar position is
            ' 249 (the last bar), and nTimeFrame has 250 zero entries.
            If groupStats.lGSig <> 0 And nNumRecs > 0 Then

                ReDim nNSigs(0)
                ReDim nVoteSignalCount(0)
                ReDim nTimeFrame(nNumRecs - 1)

                nNSigs(0) = groupStats.lGSig
                nVoteSignalCount(0) = nNumRecs - 1

                nTimeFrame(nNumRecs - 1) = 0

                nSignalCount = 1

            Else

                ' With no group signal, the count is zero and the arrays stay Nothing, which
                ' matches the arguments used when clearing the vote line above.
                nSignalCount = 0

            End If

            Call oStrategySignals.SetVoteLine(oPeriod.Periodicity, oPeriod.Compression, nNumRecs, _
                               nSignalCount, nNSigs, nVoteSignalCount, nNSigIndecies, nTimeFrame)

            ' In this branch the group statistics replace the stored voted statistics wholesale.
            Call oStrategySignals.SetVotedStatistics(oPeriod.Periodicity, oPeriod.Compression, groupStats)

        Else

            'save the daily statistics
            Call oStrategySignals.VotedStatistics(oPeriod.Periodicity, oPeriod.Compression, tParentStats)
            ' Only lGSig and fGSigCount are copied, so the strategy's own statistics stay intact
            ' and simply carry the group signal alongside them.
            tParentStats.lGSig = groupStats.lGSig
            tParentStats.fGSigCount = groupStats.fGSigCount
            Call oStrategySignals.SetVotedStatistics(oPeriod.Periodicity, oPeriod.Compression, tParentStats)

        End If

    End Sub

    ''' <summary>
    ''' Writes the current signal statistics for one timeframe into the FocusList tables. colStats
    ''' caches the last written TSTATS per child UniqueId and under "All Strategies", so unchanged
    ''' entries are not rewritten. tStrategyStats is updated by reference with the last
    ''' best-strategy statistics written. Only the main timeframe writes the main row and gets a
    ''' master strategy query.
    ''' </summary>
    Friend Sub UpdateFL(ByVal oSignals As DrasaDex.INSVotingSignals, _
                        ByVal oPeriod As OTUtility2016.CPeriod, _
                        ByVal oDP As DrasaDex.COTDPBase, _
                        ByVal oTP As DrasaDex.INSTradePeriodPC, _
                        ByRef tSettings As DrasaDex.TypeAnalyzeSettings, _
                        ByVal oPatternInfo As OTPatternEngine2016.CPatternInfo, _
                        ByRef tStrategyStats As DrasaDex.TSTATS, _
                        ByVal colStats As SortedList(Of String, DrasaDex.TSTATS), _
                        ByVal bGroupStats As Boolean, ByVal bDSS As Boolean, ByVal nDSSRankRegularFL As Integer)

        Dim bValChanged As Boolean
        Dim bStatKey As Boolean
        Dim colChildSigStats As SortedList(Of String, DrasaDex.TSTATS)
        Dim nSigCnt As Integer
        Dim oChildSignals As DrasaDex.INSVotingSignals
        Dim oParentSignals As DrasaDex.INSVotingSignals
        Dim sStrategy As String
        Dim tStats As DrasaDex.TSTATS
        Dim tSetupStats As DrasaDex.TSTATS
        Dim bSaveDailySetup As Boolean
        Dim qdMasterStrategy As dao.QueryDef
        Dim oMasterStrategyQuery As dao.QueryDef
        Dim tStatsOld As DrasaDex.TSTATS
        Dim bHaveOldKey As Boolean
        Dim bDailySetupEnabled As Boolean

        'put new data into table...
        colChildSigStats = New SortedList(Of String, DrasaDex.TSTATS)

        ' The best strategy's signals supply the main FocusList row; this can be Nothing when that
        ' strategy has no signals here.
        oParentSignals = oSignals.GetSignals(goVote.BestStrategy)

        ' Other timeframes leave oMasterStrategyQuery as Nothing, so the per-strategy parameter
        ' writes and the final Execute are skipped for them.
        If oDP.Periodicity = goGlobals.MainPeriodicity And oDP.Compression = goGlobals.MainCompression Then
            If oParentSignals Is Nothing = False Then
                oParentSignals.VotedStatistics(oPeriod.Periodicity, oPeriod.Compression, tStats)
                'update if stuff changed...
                If Not EqualStatsFL(tStats, tStrategyStats) Then
                    ' The row is written only when this pass's DSS mode matches the profile's
                    ' view; a DSS pass for a non-DSS view updates the DSS statistics data instead.
                    If goProfile.FLUsesDSSView = bDSS Then _
                        Call SetFieldsForSignals("", oPeriod.Periodicity, oPeriod.Compression, bDSS, False, bGroupStats, tStats, Nothing, oPatternInfo)
                    If bDSS And goProfile.FLUsesDSSView = False Then
                        Call UpdateDSSStatsData(nDSSRankRegularFL, "", oPeriod.Periodicity, oPeriod.Compression)
                    End If
                    tStrategyStats = tStats
                End If
            Else
                If goStrategyRunnerManager.IsServerStrategy(goVote.BestStrategy) = False Then
                    ' tSetupStats is never filled, so a default-valued TSTATS is written for the
                    ' main row when the best strategy has no signals.
                    Call SetFieldsForSignals("", oPeriod.Periodicity, oPeriod.Compression, bDSS, False, bGroupStats, tSetupStats, Nothing, oPatternInfo)
                End If
            End If
            oMasterStrategyQuery = goProfile.Get_MasterStrategyQuery(oPeriod.Periodicity, oPeriod.Compression, oSignals, bDSS)
        End If

        'add any single signals not using a strategy in the set up...
        For nSigCnt = 0 To oSignals.NumChildSignals - 1
            oChildSignals = oSignals.ChildSignals(nSigCnt)

            oChildSignals.VotedStatistics(oPeriod.Periodicity, oPeriod.Compression, tStats)

            ' A child counts as changed when it is new to the cache or its statistics differ
            ' according to EqualStatsFL.
            bHaveOldKey = colStats.ContainsKey(oChildSignals.UniqueId)
            If bHaveOldKey = True Then
                tStatsOld = colStats.Item(oChildSignals.UniqueId)
                bStatKey = Not EqualStatsFL(tStats, tStatsOld)
            Else
                bStatKey = True
            End If

            If bStatKey = True Then
                ' colChildSigStats collects only changed children, and the strategy loop below
                ' uses it to decide which rows to rewrite.
                colChildSigStats.Add(oChildSignals.UniqueId, tStats)
                If bHaveOldKey = True Then
                    ' The old entry is removed first because SortedList.Add throws on a duplicate
                    ' key.
                    colStats.Remove(oChildSignals.UniqueId)
                End If
                colStats.Add(oChildSignals.UniqueId, tStats)
            End If

            If goProfile.EnableDataForReports = True Then
                ' bDSSEnabled is temporarily set to this pass's DSS mode for SaveOrders and
                ' restored afterwards, so the caller's ByRef settings come back unchanged.
                bDailySetupEnabled = tSettings.bDSSEnabled
                tSettings.bDSSEnabled = bDSS
                oChildSignals.SaveOrders(oDP, goProfile.Name, oPeriod.Periodicity, oPeriod.Compression, tSettings)
                tSettings.bDSSEnabled = bDailySetupEnabled
            End If

            'summary signals (for lab moe)
            DumpLabSignals(Me, oDP, oTP, oChildSignals, tSettings, oChildSignals.UniqueId, oPeriod.Periodicity, oPeriod.Compression, oPatternInfo)
        Next

        ' Each non-server strategy falls into one of four cases. Changed statistics are rewritten.
        ' Unchanged but cached statistics only feed the master query parameter. Unseen strategies
        ' get default statistics. Strategies disabled for this timeframe get default statistics
        ' with no query or pattern info.
        For nSigCnt = 0 To goVote.NumStrategies - 1
            sStrategy = goVote.Strategy(nSigCnt)

            If goVote.IsServerStrategy(sStrategy) = False Then

                If goVote.IsTimeFrameEnabledForStrategy(sStrategy, oPeriod.Periodicity, oPeriod.Compression) = True Then

                    ' The cache keys are child UniqueIds looked up by strategy name, so a
                    ' strategy's statistics are found only when a child signal's UniqueId equals
                    ' that name.
                    If colChildSigStats.ContainsKey(sStrategy) = True Then
                        tStats = colChildSigStats.Item(sStrategy)
                        Call SetFieldsForSignals(sStrategy, oPeriod.Periodicity, oPeriod.Compression, bDSS, False, bGroupStats, tStats, oMasterStrategyQuery, oPatternInfo)
                        If bDSS = True Then
                            Call UpdateDSSStatsData(nDSSRankRegularFL, sStrategy, oPeriod.Periodicity, oPeriod.Compression)
                        End If
                    ElseIf colStats.ContainsKey(sStrategy) = True Then
                        If (oMasterStrategyQuery Is Nothing) = False Then
                            tStats = colStats.Item(sStrategy)
                            ' Unchanged strategies still need their "par" plus strategy name
                            ' parameter set, because the master query runs once for all strategies
                            ' at the end.
                            oMasterStrategyQuery.Parameters("par" & sStrategy).Value = MaskSignal(tStats.sig, tStats.DaysInSig)
                        End If
                    Else
                        Call SetFieldsForSignals(sStrategy, oPeriod.Periodicity, oPeriod.Compression, bDSS, False, bGroupStats, tSetupStats, oMasterStrategyQuery, oPatternInfo)
                    End If
                Else
                    Call SetFieldsForSignals(sStrategy, oPeriod.Periodicity, oPeriod.Compression, bDSS, False, bGroupStats, tSetupStats, Nothing, Nothing)
                End If
            End If
        Next

        ' The top-level signals hold the combined vote; they are compared against the cached "All
        ' Strategies" entry in the same way as the children.
        Call oSignals.VotedStatistics(oPeriod.Periodicity, oPeriod.Compression, tStats)

        'Why do I have equalStats() down in here as well and not just earlier... before the call this was just checking to see if it was different?
        bHaveOldKey = colStats.ContainsKey("All Strategies")
        If bHaveOldKey = True Then
            tStatsOld = colStats.Item("All Strategies")
            bStatKey = Not EqualStatsFL(tStats, tStatsOld)
        Else
            bStatKey = True
        End If

        If bStatKey = True Then

            Call SetFieldsForSignals("All Strategies", oPeriod.Periodicity, oPeriod.Compression, bDSS, False, bGroupStats, tStats, Nothing, oPatternInfo)
            If bDSS = True Then
                Call UpdateDSSStatsData(nDSSRankRegularFL, "All Strategies", oPeriod.Periodicity, oPeriod.Compression)
            End If
            If bHaveOldKey = True Then
                colStats.Remove("All Strategies")
            End If
            colStats.Add("All Strategies", tStats)

        End If

        ' Same temporary DSS swap as for the children, this time saving orders for the top-level
        ' signals.
        If goProfile.EnableDataForReports = True Then
            bDailySetupEnabled = tSettings.bDSSEnabled
            tSettings.bDSSEnabled = bDSS
            oSignals.SaveOrders(oDP, goProfile.Name, oPeriod.Periodicity, oPeriod.Compression, tSettings)
            tSettings.bDSSEnabled = bDailySetupEnabled
        End If

        'save order for security
        DumpLabSignals(Me, oDP, oTP, oSignals, tSettings, "", oPeriod.Periodicity, oPeriod.Compression, oPatternInfo)

        ' The query runs once, after every strategy parameter has been filled in the loop above,
        ' with the symbol identity parameters added last.
        If oMasterStrategyQuery Is Nothing = False Then

            'add in script variables before run
            qdMasterStrategy = oMasterStrategyQuery
            qdMasterStrategy.Parameters("parSYMBOL").Value = msSymbol
            qdMasterStrategy.Parameters("parCOUNTRY").Value = msCountry
            qdMasterStrategy.Parameters("parEXCHANGE").Value = msExchange
            qdMasterStrategy.Parameters("parSYMBOLTYPE").Value = mnSymbolType

            qdMasterStrategy.Execute()

        End If

        ' Records when the signals were last written, using the application clock.
        mdUpdatedSignals = goGlobals.OT_Now

    End Sub

    ''' <summary>
    ''' Pattern lab work runs only in lab dump mode; the selected toolbar pattern power decides
    ''' which statistics table feeds the FocusList copy.
    ''' </summary>
    Private Sub UpdatePSLab(ByVal oDP As DrasaDex.COTDPBase, ByVal dStartDate As Date, ByVal oTP As DrasaDex.INSTradePeriodPC, ByVal bDSS As Boolean)

        'no work here if not required
        If (goGlobals.LabmodeDump = False) Then Exit Sub

        Dim nStrength As DrasaDex.enuPatternPower

        nStrength = goToolBars.TB.PatternPower

        'used for the pattern screen using pattern lab files...
        Call modPatterns.UpdatePSStats(oDP, dStartDate, oTP)

        'used to display on the focus screen...
        'small performance here... don't run if the patternstats file is disabled for reports....
        'we still may need to run in this function but do so a day at time when we are closing out the day
        If goGlobals.LabShowPatterns = True Then Call UpdateSymbolPatternStats(oDP, nStrength)

    End Sub

    Private Sub UpdateSymbolPatternStats(ByVal oDP As DrasaDex.IOTDP, ByVal nStrength As DrasaDex.enuPatternPower)

        Dim dStartDate As Date
        Dim sFLTable As String
        Dim sTable As String

        ' The table name carries CStr of the enum value, so each power level reads its own
        ' PatternStats table.
        sTable = "PatternStats" & CStr(nStrength)

        goProcess.ProcessMajor = TL("Updating FocusList Table with Patterns")

        ' A start date is computed only at lab start with patterns shown and a power between Off
        ' (exclusive) and Power5; otherwise dStartDate keeps its default Date value.
        If goGlobals.LabModeBegin And goGlobals.LabShowPatterns And nStrength <= DrasaDex.enuPatternPower.enuPatternPower5 And nStrength > DrasaDex.enuPatternPower.enuPatternPowerOff Then
            dStartDate = goTradePeriodMgr.MakeTradeDate(oDP.Country, oDP.Exchange, goGlobals.OT_Now, oDP.Period.BasePeriodicity, oDP.Period.BaseCompression)
        End If

        'have  to run on the super - signals the hand off in the program to the children... thus, they are done, or we've raced ahead and done the child...
        If oDP.Periodicity = goGlobals.MainPeriodicity And _
         oDP.Compression = goGlobals.MainCompression Then

            ' The plain "FocusList" table is updated only on the main timeframe.
            Call UpdateSymbolPatternStatsFL(oDP, "FocusList", sTable, dStartDate, nStrength)

        End If

        Dim nStrat As Integer
        For nStrat = 0 To goVote.NumStrategies - 1
            If goVote.IsServerStrategy(goVote.Strategy(nStrat)) = False Then
                ' Per-strategy table names join strategy, periodicity and compression; for example
                ' strategy S with periodicity value 1 and compression 5 gives "FocusList_S_1_5". A
                ' "-DSS" twin is updated when DSS processing is on.
                sFLTable = "FocusList_" & goVote.Strategy(nStrat) & "_" & CStr(oDP.Periodicity) & "_" & CStr(oDP.Compression)
                Call UpdateSymbolPatternStatsFL(oDP, sFLTable, sTable, dStartDate, nStrength)
                If goProfile.ProcessDSS = True Then Call UpdateSymbolPatternStatsFL(oDP, sFLTable & "-DSS", sTable, dStartDate, nStrength)
            End If
        Next

        ' The combined table follows the same naming pattern with "All Strategies" as the strategy
        ' part.
        sFLTable = "FocusList_All Strategies_" & CStr(oDP.Periodicity) & "_" & CStr(oDP.Compression)

        Call UpdateSymbolPatternStatsFL(oDP, sFLTable, sTable, dStartDate, nStrength)

        If goProfile.ProcessDSS = True Then Call UpdateSymbolPatternStatsFL(oDP, sFLTable & "-DSS", sTable, dStartDate, nStrength)

        goProcess.ProcessMajor = TL("Done Updating FocusList Table with Patterns")
    End Sub


    ''' <summary>
    ''' Copies the pattern columns PName, PAT, STR, PD and Pbars from a PatternStats table into a
    ''' FocusList table with a Jet UPDATE with INNER JOIN. The join matches symbol, country, type
    ''' and exchange; the FocusList columns are named Type and ExchangeName where the stats table
    ''' uses SymbolType and Exchange.
    ''' </summary>
    Private Sub UpdateSymbolPatternStatsFL(ByVal oDP As DrasaDex.IOTDP, ByVal sFLTable As String, ByVal sStatsTable As String, ByVal dDate As Date, ByVal nStr As DrasaDex.enuPatternPower)

        Dim sSQL As String

        ' Brackets are needed because table names contain spaces ("All Strategies") and hyphens
        ' ("-DSS").
        sFLTable = "[" & SQLFixup(sFLTable) & "]"
        sStatsTable = "[" & SQLFixup(sStatsTable) & "]"

        sSQL = "UPDATE " & sFLTable & " Inner Join " & sStatsTable & " ON " & sFLTable & ".[Symbol] = " & sStatsTable & ".[Symbol] AND " & sFLTable & ".[Country] = " & sStatsTable & ".[Country] AND " & sFLTable & ".[Type] = " & sStatsTable & ".[SymbolType] AND " & sFLTable & ".[ExchangeName] = " & sStatsTable & ".[Exchange]" & _
          " SET " & sFLTable & ".[PName] = " & sStatsTable & ".[PName], " & sFLTable & ".[PAT] = " & sStatsTable & ".[PAT], " & sFLTable & ".[STR] = " & sStatsTable & ".[STR], " & sFLTable & ".[PD] = " & sStatsTable & ".[PD]"

        sSQL = sSQL & ", " & sFLTable & ".[Pbars] = " & sStatsTable & ".[Pbars] "

        ' The WHERE clause limits the copy to this symbol's stats row for this periodicity and
        ' compression.
        sSQL = sSQL & _
               "Where " & sStatsTable & ".[Symbol] = '" & SQLFixup(oDP.Symbol) & "' AND " & sStatsTable & ".[Country] = '" & SQLFixup(oDP.Country) & "' AND " & sStatsTable & ".[Exchange] = '" & SQLFixup(oDP.Exchange) & "' AND " & sStatsTable & ".[SymbolType] = " & CStr(oDP.SymbolType) & " AND " & sStatsTable & ".[Periodicity] = " & CStr(oDP.Periodicity) & " AND " & sStatsTable & ".[Compression] = " & CStr(oDP.Compression)
        If goGlobals.LabModeBegin And goGlobals.LabModePatternStats And nStr <= DrasaDex.enuPatternPower.enuPatternPower5 And nStr > DrasaDex.enuPatternPower.enuPatternPowerOff Then
            ' In lab pattern-stats mode, rows are also matched on date, written as a #...# Jet
            ' date literal in US format.
            sSQL = sSQL & " AND " & sStatsTable & ".[Date] = #" & DateFormatToUS(dDate) & "#"
        End If

        ' dbFailOnError makes DAO raise an error and roll back the update if any row fails,
        ' instead of silently partly applying it.
        goGlobals.gdbProfile.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)

    End Sub

    ''' <summary>
    ''' Refreshes pattern statistics at every power level from Power1 through Power5. Because the
    ''' body runs at least once, the function returns True. The FocusList copy happens at the level
    ''' that matches the toolbar power. CheckPatternStatsSymbol runs once, before the first level,
    ''' so the stats rows exist before they are updated.
    ''' </summary>
    Private Function UpdatePatternStrengh(ByVal oDP As DrasaDex.COTDPBase, ByVal oCurPatternInfo As OTPatternEngine2016.CPatternInfo, ByVal oPrevPatternInfo As OTPatternEngine2016.CPatternInfo) As Boolean

        'we used to take the pattern power in the level 1 and apply them to 2 3... all the way through. It was speed but diluted strong patterns... roll it back here, pop through them all with no 'selection' makes for faster and more accurate pattern look up.

        Dim bFirstSymbol As Boolean
        Dim bProcessedPattern As Boolean
        Dim nStr As DrasaDex.enuPatternPower

        Dim nProcStr As DrasaDex.enuPatternPower

        nStr = goToolBars.TB.PatternPower

        'have to add to the pattern database to keep pattern stable over time
        nProcStr = DrasaDex.enuPatternPower.enuPatternPower1

        ' Do...Loop While runs the body before testing, so Power1 is always processed even if
        ' Power5 were not above it.
        Do
            If bFirstSymbol = False Then
                Call CheckPatternStatsSymbol(oDP)
                bFirstSymbol = True
            End If

            Call modPatterns.UpdatePatternStats(oDP, oCurPatternInfo, nProcStr)

            ' Only the selected power is copied into the FocusList tables; the other levels are
            ' updated but not displayed.
            If nProcStr = nStr Then
                Call UpdateSymbolPatternStats(oDP, nStr)
                bProcessedPattern = True
            End If

            'save last pattern...
            UpdatePatternStrengh = True

            nProcStr = nProcStr + 1

        Loop While nProcStr <= DrasaDex.enuPatternPower.enuPatternPower5

        ' Covers a selected power the loop did not visit, other than Off, so the FocusList still
        ' gets a copy at that power.
        If bProcessedPattern = False And nStr <> DrasaDex.enuPatternPower.enuPatternPowerOff Then
            If bFirstSymbol = False Then
                Call CheckPatternStatsSymbol(oDP)
            End If

            Call UpdateSymbolPatternStats(oDP, nStr)
            UpdatePatternStrengh = True
        End If

    End Function

    ''' <summary>
    ''' Makes sure each PatternStats table from PowerOff through Power5 has a row for this symbol,
    ''' periodicity and compression. A missing row is inserted with strength Off, no direction and
    ''' zero bars, so the UPDATE joins elsewhere find a row to match.
    ''' </summary>
    Private Sub CheckPatternStatsSymbol(ByVal oDP As DrasaDex.IOTDP)

        Dim nStr As DrasaDex.enuPatternPower
        Dim rsPatternStats As dao.Recordset
        Dim sSQL As String

        'put in new symbol into tables if need be...
        nStr = DrasaDex.enuPatternPower.enuPatternPowerOff
        Do
            sSQL = "SELECT * From [" & SQLFixup("PatternStats" & CStr(nStr)) & "] Where [Symbol] = '" & SQLFixup(oDP.Symbol) & "' AND " & _
                   "      [Country] = '" & SQLFixup(oDP.Country) & "' AND " & _
                   "      [Exchange] = '" & SQLFixup(oDP.Exchange) & "' AND " & _
                   "      [SymbolType] = " & CStr(oDP.SymbolType) & " AND " & _
                   "      [Periodicity] = " & CStr(oDP.Periodicity) & " AND " & _
                   "      [Compression] = " & CStr(oDP.Compression)

            rsPatternStats = goGlobals.gdbProfile.OpenRecordset(sSQL)
            ' EOF on a fresh recordset means no matching row exists yet.
            If rsPatternStats.EOF = True Then
                rsPatternStats.AddNew()
                rsPatternStats.Fields("Symbol").Value = SQLFixup(oDP.Symbol)
                rsPatternStats.Fields("Country").Value = SQLFixup(oDP.Country)
                rsPatternStats.Fields("Exchange").Value = SQLFixup(oDP.Exchange)
                rsPatternStats.Fields("SymbolType").Value = oDP.SymbolType
                rsPatternStats.Fields("Periodicity").Value = oDP.Periodicity
                rsPatternStats.Fields("Compression").Value = oDP.Compression

                rsPatternStats.Fields("STR").Value = DrasaDex.enuPatternPower.enuPatternPowerOff
                rsPatternStats.Fields("PD").Value = DrasaDex.enuPatternDirection.enuNone
                rsPatternStats.Fields("Pbars").Value = 0

                rsPatternStats.Update(dao.UpdateCriteriaEnum.dbUpdateRegular, False)
            End If
            ' Each recordset is closed before the next table is opened in the following iteration.
            rsPatternStats.Close()
            nStr = nStr + 1
        Loop While nStr <= DrasaDex.enuPatternPower.enuPatternPower5


    End Sub

    ''' <summary>
    ''' Tells every registered listener that trades changed. When called from a worker thread, it
    ''' re-invokes itself on the thread of gfrmThreadSynch; Invoke waits until that call finishes,
    ''' and that call sees InvokeRequired as False and does the loop. Nothing entries in mcolNotify
    ''' are skipped.
    ''' </summary>
    Friend Sub NotifyChange()
        Dim oNotify As DrasaDex.IOTAnalyzeNotify
        Dim bInvokeRequired As Boolean

        bInvokeRequired = gfrmThreadSynch.InvokeRequired

        If bInvokeRequired Then

            gfrmThreadSynch.Invoke(New DelegateThreadSynchSub(AddressOf NotifyChange))

        Else

            For Each oNotify In mcolNotify
                If oNotify Is Nothing = False Then
                    Call oNotify.NotifyChange(Me, DrasaDex.IOTAnalyzeNotify.enuAnalysisChangedType.actTrades, 0, 0)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Same marshalling and listener loop as NotifyChange, but raises NotifyChangeDSS for DSS
    ''' results.
    ''' </summary>
    Friend Sub NotifyChangeDSS()

        Dim oNotify As DrasaDex.IOTAnalyzeNotify
        Dim bInvokeRequired As Boolean

        bInvokeRequired = gfrmThreadSynch.InvokeRequired

        If bInvokeRequired Then

            gfrmThreadSynch.Invoke(New DelegateThreadSynchSub(AddressOf NotifyChangeDSS))

        Else

            For Each oNotify In mcolNotify
                If oNotify Is Nothing = False Then
                    Call oNotify.NotifyChangeDSS(Me, DrasaDex.IOTAnalyzeNotify.enuAnalysisChangedType.actTrades, 0, 0)
                End If
            Next

        End If

    End Sub

End Class
