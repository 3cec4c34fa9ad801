' Keeps one record per vote-line period/compression pair in matPCS, holding the voting signals,
' statistics, setup data and pattern info for the symbol being analyzed, and drives loading,
' saving and lab-mode dumping of those signals. Initialize rebuilds the whole table from goVote's
' periods, reads the back-test dates and finds the shortest analyzed period. PCRecord is the
' lookup every loader goes through, and it reruns Initialize whenever the profile's change stamp
' differs from the snapshot taken at the last rebuild, so a profile edit discards the in-memory
' signals and forces a reload. SaveOrders, CheckAnalyzeStatus and ResetPatternStats treat a
' periodicity of -100 as "every record". The lab-mode routines write one row per trade bar into
' the LabSignalsEx table with SQL on the profile database, and indicator values can then be set on
' those rows by UPDATE.
Option Strict Off
Option Explicit On
Imports ZalneVo
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTExchangeMgr2016
Imports OTPatternEngine2016
Imports OTVotingEngine2016

Partial Public Class CAnalyze
    Implements DrasaDex.IOTDataNotify, DrasaDex.IAnalyze, IDisposable

#Region "Private Methods"
    '
    'Initialize Analyze
    '
    Private Function Initialize() As Boolean

        ' b works as a re-entry guard: a nested call made while a rebuild is running returns True
        ' at once, while a normal run falls through the Try and returns the default False;
        ' PCRecord relies on this to tell the two cases apart.
        If b Then Return True

        Try
            ' The flag is raised inside the Try so that the Finally always lowers it, even when a
            ' step below throws.
            b = True

            ' On a rebuild, storage held by the previous table is released before matPCS is
            ' reallocated below.
            If mbInitialized Then
                NotifyFreeStorage()
            End If

            mbInitialized = True

            'BackTestDate (When analysis is running, this is the start date).
            mdBackTestDate = goAnalyzeServer.GetDateField("BTRunDate", msSymbol, New DateTime(1998, 1, 1))
            ' A run date later than the current clock is treated as invalid and reset to the same
            ' default used when the field is absent.
            If mdBackTestDate > Now() Then
                mdBackTestDate = New DateTime(1998, 1, 1)
            End If
            ' The updated back-test date starts equal to the stored run date on every rebuild.
            mdUpdatedBackTest = mdBackTestDate

            mdDateBTEnd = goAnalyzeServer.GetDateField("BTEnd", msSymbol, New DateTime(1998, 1, 1))
            If mdDateBTEnd > Now() Then
                mdDateBTEnd = New DateTime(1998, 1, 1)
            End If


            mnMinPeriodicity = enuPeriodicity.enuPeriodAll  ' above every period: DrasaDex numbers shorter periods lower (ticks 0, minutes 1, daily 2)
            ' 999 sits above any real compression, so the first analyzed period always replaces
            ' the starting pair.
            mnMinCompression = 999

            ' ReDim without Preserve resets every element to its default, so each record's
            ' oSignals and oPatternInfo become Nothing and must be loaded again; with zero periods
            ' the array is empty.
            ReDim matPCS(goVote.NumPeriods - 1)
            mnPCCount = 0

            ' A record is made for every period, analyzed or not, and it is keyed by the period's
            ' own periodicity and compression rather than by the base values used for the minimum.
            For i As Integer = 0 To goVote.NumPeriods - 1
                Dim nPeriodicity As enuPeriodicity
                Dim nCompression As Short
                Dim oPeriod As CPeriod = goVote.Period(i)
                If oPeriod.Analyze Then
                    ' Only a time-based period that is not calculated contributes its own
                    ' periodicity; calculated or non-time-based periods contribute the base they
                    ' are built from.
                    If oPeriod.TimeBased And Not oPeriod.Calculated Then
                        nPeriodicity = oPeriod.Periodicity
                        nCompression = oPeriod.Compression
                    Else
                        nPeriodicity = oPeriod.BasePeriodicity
                        nCompression = oPeriod.BaseCompression
                        If nPeriodicity = enuPeriodicity.enuPeriodInvalid Then
                            nPeriodicity = enuPeriodicity.enuPeriodDaily
                            nCompression = 1
                        End If
                    End If
                    ' This second fallback also covers a time-based period whose own periodicity
                    ' is invalid, so the minimum never receives enuPeriodInvalid.
                    If nPeriodicity = enuPeriodicity.enuPeriodInvalid Then
                        nPeriodicity = enuPeriodicity.enuPeriodDaily
                        nCompression = 1
                    End If

                    ' Shorter periodicity wins outright, and ties are broken by the smaller or
                    ' equal compression; e.g. daily 5 followed by minute 15 gives minute 15, and a
                    ' later minute 5 then replaces it.
                    If nPeriodicity < mnMinPeriodicity Or (nPeriodicity = mnMinPeriodicity And nCompression <= mnMinCompression) Then
                        mnMinPeriodicity = nPeriodicity
                        mnMinCompression = nCompression
                    End If

                End If
                With matPCS(mnPCCount)
                    .nPeriodicity = oPeriod.Periodicity
                    .nCompression = oPeriod.Compression
                    .colStats = New SortedList(Of String, TSTATS)
                    .colSetupData = New SortedList(Of String, CSetupData)(3)
                    .colDynamicTrendData = New SortedList(Of String, CDynamicTrendData)(0)
                    ' adv = -1 marks statistics that have not been filled yet.
                    .stats.adv = -1
                End With
                mnPCCount = mnPCCount + 1
            Next

            ' This snapshot is what PCRecord compares against to detect a later profile change.
            mdUpdatedData = goProfile.ChangedData

        Finally
            b = False
        End Try
    End Function

    '
    'Returns The Relative Index Of The Period/Compression Combination In The VoteLine. Returns
    '-1 If Not Found. If bForceCreate Is True, Then create the record.
    '
    Private Function PCRecord(ByVal nPeriodicity As enuPeriodicity, _
                              ByVal nCompression As Short, _
                              ByVal bForceCreate As Boolean) As Integer
        Dim Index As Integer
        Dim oVoteLine As CPeriod = Nothing

        ' A changed profile triggers a rebuild. -2 means the rebuild hit an Initialize that was
        ' already running, and the table is left as that call builds it.
        If goProfile.ChangedData <> mdUpdatedData Then
            If Initialize() Then
                Return -2
            Else
                mdUpdatedData = goProfile.ChangedData
            End If
        End If
        ' A pair that is not on the vote line yields -1 even if a record for it exists.
        oVoteLine = goVote.Period(nPeriodicity, nCompression)
        If oVoteLine Is Nothing Then
            Return -1
        End If

        ' Linear search; records are matched on both periodicity and compression, and the first
        ' match is returned.
        For Index = 0 To mnPCCount - 1
            If nPeriodicity = matPCS(Index).nPeriodicity And nCompression = matPCS(Index).nCompression Then Return Index
        Next

        ' With bForceCreate False a missing record is reported as -1, so callers treating any
        ' negative result as failure cannot distinguish -1 from -2.
        If Not bForceCreate Then Return -1


        ' The array grows by exactly one slot when full; e.g. with 3 records and UBound 2 it
        ' becomes 0..3 and the new record goes to index 3.
        If mnPCCount > UBound(matPCS) Then
            ReDim Preserve matPCS(mnPCCount)
        End If
        Index = mnPCCount
        mnPCCount = mnPCCount + 1


        With matPCS(Index)
            .nPeriodicity = nPeriodicity
            .nCompression = nCompression
            .colStats = New SortedList(Of String, TSTATS)
            .colSetupData = New SortedList(Of String, CSetupData)(3)
            .colDynamicTrendData = New SortedList(Of String, CDynamicTrendData)(0)
            .stats.adv = -1
        End With
        Return Index

    End Function
#End Region

#Region "Save Orders After Analysis"

    ''' <summary>
    ''' Saves the orders of the matching records' signals and of each of their child signals,
    ''' through the data processor for that record's own period. Records without signals, or without
    ''' a data processor, are skipped.
    ''' </summary>
    Public Sub SaveOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings) Implements IAnalyze.SaveOrders
        Dim sMemDump As String = String.Empty

        Try

            goProcess.ProcessMajor = TL("%1: Saving order's data...", msSymbol)
            For Index As Integer = 0 To Me.mnPCCount - 1
                ' -100 selects every record; otherwise both periodicity and compression must
                ' match.
                If nPeriodicity = -100 Or (matPCS(Index).nPeriodicity = nPeriodicity And matPCS(Index).nCompression = nCompression) Then
                    If Not matPCS(Index).oSignals Is Nothing Then
                        Dim oDP As COTDPBase = moData.DPObject(matPCS(Index).nPeriodicity, matPCS(Index).nCompression)
                        If Not oDP Is Nothing Then
                            matPCS(Index).oSignals.SaveOrders(oDP, goProfile.Name, matPCS(Index).nPeriodicity, matPCS(Index).nCompression, tSettings)
                            Dim Index3 As Integer
                            For Index3 = 0 To matPCS(Index).oSignals.NumChildSignals - 1
                                Dim oSignals2 As INSVotingSignals = matPCS(Index).oSignals.ChildSignals(Index3)
                                oSignals2.SaveOrders(oDP, goProfile.Name, matPCS(Index).nPeriodicity, matPCS(Index).nCompression, tSettings)
                            Next
                        End If
                    End If
                End If
            Next

            ' Clears the progress text set at the start once all matching records have been saved.
            goProcess.ProcessMajor = TL("")
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMemDump)
            'If this block is reached, then it means that a structured exception was issued, fail out with an error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMemDump, False)
        End Try
    End Sub
#End Region

#Region "Analysis Status"

    Private Function EqualStatsFL(ByRef tStats1 As TSTATS, ByRef tStats2 As TSTATS) As Boolean
        Return False
    End Function

    '
    'Compares the final pattern of two pattern info objects for the given strength.
    '
    Private Function EqualPatternsFL(ByVal oPatternInfo1 As CPatternInfo, ByVal oPatternInfo2 As CPatternInfo, ByVal nStrength As enuPatternPower) As Boolean
        ' Two missing objects count as equal and one missing object as unequal; both tests are
        ' simple null checks, so evaluating them together with Or and And touches no member of a
        ' null object.
        If oPatternInfo1 Is Nothing Or oPatternInfo2 Is Nothing Then
            Return oPatternInfo1 Is Nothing And oPatternInfo2 Is Nothing
        ElseIf oPatternInfo1.FinalStrength(nStrength) = oPatternInfo2.FinalStrength(nStrength) Then
            If oPatternInfo1.FinalPattern(nStrength) = oPatternInfo2.FinalPattern(nStrength) AndAlso _
               oPatternInfo1.FinalShortName(nStrength) = oPatternInfo2.FinalShortName(nStrength) AndAlso _
               oPatternInfo1.FinalDirection(nStrength) = oPatternInfo2.FinalDirection(nStrength) Then
                Return True
            End If
        End If
        Return False
    End Function

    '
    'Queues a new analysis for each period whose prior bar has completed.
    '
    Public Sub CheckAnalyzeStatus(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Dim sMemDump As String = String.Empty

        Try
            ' Without a data object no completion can be checked, so nothing is queued.
            If moData Is Nothing Then Exit Sub

            For Index As Integer = 0 To mnPCCount - 1
                If nPeriodicity = -100 Or (matPCS(Index).nPeriodicity = nPeriodicity And matPCS(Index).nCompression = nCompression) Then
                    If Not matPCS(Index).oSignals Is Nothing Then
                        ' Only records that already hold signals are considered. The completion
                        ' stats are set only after the analysis is queued, and only for periods
                        ' that reported a pending completion.
                        If moData.MustNotifyPriorBarCompletion(-1, matPCS(Index).nPeriodicity, matPCS(Index).nCompression) Then
                            goOTProcessCallback.QueueAnalysis(Me, matPCS(Index).nPeriodicity, matPCS(Index).nCompression)
                            moData.SetPriorBarCompletionStats(-1, matPCS(Index).nPeriodicity, matPCS(Index).nCompression)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMemDump)
            'If this block is reached, then it means that a structured exception was issued, fail out with an error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMemDump, False)
        End Try
    End Sub

    '
    'Clears the pattern info of the matching periods.
    '
    Public Sub ResetPatternStats(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Dim sMemDump As String = String.Empty

        Try
            If moData Is Nothing Then Exit Sub

            For Index As Integer = 0 To mnPCCount - 1
                ' Dropping oPatternInfo leaves the record's signals and statistics untouched; -100
                ' clears the pattern info of every record.
                If nPeriodicity = -100 Or (matPCS(Index).nPeriodicity = nPeriodicity And matPCS(Index).nCompression = nCompression) Then
                    matPCS(Index).oPatternInfo = Nothing
                End If
            Next
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMemDump)
            'If this block is reached, then it means that a structured exception was issued, fail out with an error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMemDump, False)
        End Try
    End Sub

#End Region

#Region "Load Signals"
    '
    'Determines whether or not previously calculated signals exist in memory. This is used in
    'conjunction with LoadSignals to determine if signals should or should not be crunched
    'again. If the signals are in-memory from the last crunch, then they don't have to be
    'loaded from disk.
    '
    Public Function SignalsExists() As Boolean
        Dim sMemDump As String = String.Empty

        Try

            Dim nIndex As Integer
            Dim nPC As Integer
            Dim oPeriod As CPeriod

            ' Only analyzed periods are checked, so a profile with no analyzed periods reports
            ' True.
            For nIndex = 0 To goVote.NumPeriods - 1
                oPeriod = goVote.Period(nIndex)
                If oPeriod.Analyze Then
                    ' Lookup without creation; if the profile changed, PCRecord rebuilds the table
                    ' first, which empties every oSignals, so the function then returns False and
                    ' the signals get loaded again.
                    nPC = PCRecord(oPeriod.Periodicity, oPeriod.Compression, False)
                    If nPC < 0 Then Return False
                    If matPCS(nPC).oSignals Is Nothing Then Return False
                End If
            Next

            Return True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMemDump)
            'If this block is reached, then it means that a structured exception was issued, fail out with an error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMemDump, False)
        End Try
    End Function

    '
    'Preloads The Voting Signals, optionally checking for up-to-date signals
    'bFromServer Indicates Whether The Voting Signals Are Being Loaded By The Analysis Server.
    '
    Public Function LoadSignals( _
                                ByVal oData As IOTRTData, _
                                ByVal bCheckOutdated As Boolean, _
                                ByVal bFromServer As Boolean, _
                                ByVal bDSS As Boolean _
                                ) As Boolean _
                            Implements DrasaDex.IAnalyze.LoadSignals

        Dim sMemDump As String = String.Empty

        Try
            Dim nIndex As Integer
            Dim nPC As Integer
            Dim oPeriod As CPeriod
            ' IIf evaluates both manager calls before choosing one, so each call runs regardless
            ' of bDSS.
            Dim oConditionMgr As CConditionManager = CType(IIf(bDSS, goConditionsMgrDSS(), goConditionsMgr()), CConditionManager)

            ' One voting result for this symbol is fetched up front and shared by every vote line
            ' loaded below.
            Dim oResult As CVotingResultBase = goVote.GetResult(msSymbol, msCountry, msExchange, mnSymbolType, bDSS)

            For nIndex = 0 To goVote.NumPeriods - 1
                oPeriod = goVote.Period(nIndex)
                If oPeriod.Analyze Then
                    nPC = PCRecord(oPeriod.Periodicity, oPeriod.Compression, False)
                    If nPC < 0 Then Return False
                    ' Loading stops at the first period that fails, so earlier periods stay loaded
                    ' while later ones are left untouched.
                    If Not LoadVoteLine(nPC, oData, oResult, oConditionMgr, bCheckOutdated, bFromServer, 0, bDSS) Then Return False
                End If
            Next

            Return True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMemDump)
            'If this block is reached, then it means that a structured exception was issued, fail out with an error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMemDump, False)
        End Try
    End Function

    '
    'Loads the DSS signals from the regular voting results and condition manager.
    '
    Friend Function LoadDSSSignalsFromRegularSignals(ByVal oData As CRTData) As Boolean

        Dim nIndex As Integer
        Dim nPC As Integer
        Dim oPeriod As CPeriod

        ' The regular (non-DSS) result and the regular condition manager are the source here,
        ' while the True passed to LoadVoteLine marks the vote lines as DSS; there is no Try, so
        ' errors reach the caller.
        Dim oResult As CVotingResultBase = goVote.GetResult(msSymbol, msCountry, msExchange, mnSymbolType, False)

        For nIndex = 0 To goVote.NumPeriods - 1
            oPeriod = goVote.Period(nIndex)
            If oPeriod.Analyze Then
                nPC = PCRecord(oPeriod.Periodicity, oPeriod.Compression, False)
                If nPC < 0 Then Return False
                If Not LoadVoteLine(nPC, oData, oResult, goConditionsMgr(), False, False, 0, True) Then Return False
            End If
        Next

        Return True
    End Function

#End Region

#Region "Labmode Signal Storage"

    '
    'Conversion of single to integer. If value passed is outside span of an integer, use the min or
    'max respectively.
    '
    Private Function ConvertSingleToInteger(ByVal fValue As Single) As Integer
        ' Values within the Int32 span go through CInt, which rounds halves to even (2.5 gives 2).
        ' Larger values such as 3.0E10 clamp to Int32.MaxValue, and NaN fails both comparisons and
        ' lands on Int32.MinValue.
        If fValue >= Int32.MinValue And fValue <= Int32.MaxValue Then
            Return CInt(fValue)
        ElseIf fValue > Int32.MaxValue Then
            Return Int32.MaxValue
        Else
            Return Int32.MinValue
        End If
    End Function

    '
    'If a indicator is being dumped - then dump that indicators columns as well
    '
    Private Sub DumpLabIndicatorColumns(ByVal sColName As String, ByVal sSymbol As String, ByVal oDP As COTDPBase, ByVal afLong() As Single, ByVal tSettings As TypeAnalyzeSettings, ByVal oTP As INSTradePeriodPC)
        Dim oTable As dao.TableDef
        Dim dCurDate As DateTime
        Dim dPrevDate As DateTime
        Dim dEndDate As DateTime
        Dim fCurValue As Single
        Dim nCurIndex As Integer
        Dim nRealIndex As Integer
        Dim bTimeBased As Boolean
        Dim sSQL As String

        'Try and detect if a column exists.
        oTable = goGlobals.gdbProfile.TableDefs("LabSignalsEx")
        ' The indicator column is added to LabSignalsEx on first use as a Single field, so
        ' repeated dumps reuse the same column.
        If Not DAOFieldExists(oTable, sColName) Then
            DAOCreateField(goGlobals.gdbProfile, "LabSignalsEx", sColName, dao.DataTypeEnum.dbSingle, False, Nothing)
        End If

        ' Floating backtests cover the backtest end date up to the lab data end date.
        ' Otherwise the range runs from the lab start date to the lab data end date.
        If tSettings.bFloatingBacktest Then
            dCurDate = tSettings.dBTEndDate
            dEndDate = goGlobals.LabModeEndDataDate
        Else
            dCurDate = goGlobals.LabModeStartDate
            dEndDate = goGlobals.LabModeEndDataDate
        End If

        ' Whether the period is time-based decides both which bars are written and how the loop
        ' below ends.
        bTimeBased = CPeriod.IsTimeBased(oDP.Periodicity)

        ' dPrevDate starts at DateTime's default, whose Second is 0, so for a non-time-based
        ' period the first bar is written only when its date has a nonzero seconds part.
        While dCurDate < dEndDate
            nRealIndex = oDP.FindRecordByDate(dCurDate)
            If nRealIndex >= 0 Then
                ' afLong is indexed by the record index found in oDP, so it must be at least as
                ' long as the highest index found in the date range.
                If bTimeBased Or dCurDate.Second > dPrevDate.Second Then
                    nCurIndex = nRealIndex
                    fCurValue = afLong(nRealIndex)

                    ' The WHERE clause has no Strategy term, so every strategy's row for this bar
                    ' receives the value; rows that do not already exist are not created. Text
                    ' values are escaped with SQLFixup and dates use Jet's #...# delimiters.
                    sSQL = "UPDATE [LabSignalsEx] SET " & sColName & " = " & NumericToUS(fCurValue) & " WHERE " & _
                        "Symbol = '" & SQLFixup(sSymbol) & "' AND " & _
                        "Country = '" & SQLFixup(oDP.Country) & "' AND " & _
                        "ExchangeName ='" & SQLFixup(oDP.Exchange) & "' AND " & _
                        "Type = " & CStr(oDP.SymbolType) & " AND " & _
                        "[Date] = #" & DateFormatToUS(dCurDate) & "# AND " & _
                        "Periodicity = " & CStr(oDP.Periodicity) & " AND " & _
                        "Compression =" & CStr(oDP.Compression)

                    ' dbFailOnError makes a failing update raise an error instead of being skipped
                    ' silently.
                    goGlobals.gdbProfile.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)
                End If
            End If

            dPrevDate = dCurDate
            ' For non-time-based periods, the loop stops when NextTradeDate returns the same date,
            ' which would otherwise repeat forever.
            dCurDate = oTP.NextTradeDate(dCurDate)
            If Not bTimeBased Then
                If dCurDate = dPrevDate Then Exit While
            End If
        End While
    End Sub

    '
    'When Labmode dumping is on, writes the signal statistics, prices and setup of each bar
    'to the LabSignalsEx table.
    '
    '   oSignals:           Signals Object
    '   oDP:                Processing Object
    '   oPatternInfo:       Pattern Info Object for the period/compression being analyzed

    Private Sub DumpLabSignals(ByVal oAnalyze As CAnalyze, ByVal oDP As COTDPBase, ByVal oTP As INSTradePeriodPC, ByVal oSignals As INSVotingSignals, ByRef tSettings As TypeAnalyzeSettings, ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oPatternInfo As CPatternInfo)
        ' Does nothing unless lab-mode dumping is switched on; an empty strategy is shown as All
        ' Strategies in the progress text.
        If Not goGlobals.LabmodeDump Then Exit Sub
        goProcess.ProcessMajor = TL("%1: Saving Labmode signals: %2", oAnalyze.Symbol, IIf(Len(sStrategy) = 0, "All Strategies", sStrategy))
        Dim oDPData As IOTDP
        Dim oDPModel As IOTDP
        Dim dCurDate As DateTime
        Dim dEndDate As DateTime
        Dim dPrevDate As DateTime
        Dim sSignalDate As String
        Dim fOpenValue As Single
        Dim fHighValue As Single
        Dim fLowValue As Single
        Dim fCloseValue As Single
        Dim fPrevCloseValue As Single
        Dim fVolumeValue As Single
        Dim nCurIndex As Integer
        Dim nRealIndex As Integer
        Dim nSignal As Integer
        Dim nRealIndex2 As Integer
        Dim sSQL As String
        Dim sSetupData As String
        Dim bTimeBased As Boolean
        Dim StatsExt As TSTATS
        Dim strategy As String
        Dim SigType As Integer

        oDPData = oDP

        ' Existing rows for this symbol, period and strategy are removed first, so a rerun
        ' replaces the rows instead of adding duplicates.
        sSQL = "DELETE FROM LabSignalsEx WHERE " & _
            "Symbol='" & SQLFixup(oAnalyze.Symbol) & "' AND " & _
            "Country='" & SQLFixup(oAnalyze.Country) & "' AND " & _
            "ExchangeName='" & SQLFixup(oAnalyze.Exchange) & "' AND " & _
            "Type=" & CStr(oAnalyze.SymbolType) & " AND " & _
            "Periodicity=" & CStr(nPeriodicity) & " AND " & _
            "Compression=" & CStr(nCompression) & " AND " & _
            "Strategy='" & SQLFixup(sStrategy) & "'"

        goGlobals.gdbProfile.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)

        dEndDate = goGlobals.LabModeEndDataDate
        If tSettings.bFloatingBacktest Then
            dCurDate = tSettings.dBTEndDate
        Else
            dCurDate = goGlobals.LabModeStartDate
        End If

        ' Prices come from the daily processor at compression 1 whenever the analyzed period is
        ' not daily; if that processor is missing, every price column is written as 0.
        If nPeriodicity <> enuPeriodicity.enuPeriodDaily Then oDPModel = moData.DPObject(enuPeriodicity.enuPeriodDaily, 1) Else oDPModel = oDP

        bTimeBased = CPeriod.IsTimeBased(oDP.Periodicity)

        While dCurDate < dEndDate
            nRealIndex = oDP.FindRecordByDate(dCurDate)
            If nRealIndex >= 0 Then
                If bTimeBased Or dCurDate.Second > dPrevDate.Second Then

                    nCurIndex = nRealIndex
                    ' Prices are reset per bar so a date missing from the price source writes
                    ' zeros rather than the previous bar's values.
                    fPrevCloseValue = 0
                    fOpenValue = 0
                    fHighValue = 0
                    fLowValue = 0
                    fCloseValue = 0
                    fVolumeValue = 0
                    If Not oDPModel Is Nothing Then
                        nRealIndex2 = oDPModel.FindRecordByDate(dCurDate)
                        If nRealIndex2 >= 0 Then
                            ' The first price record has no predecessor, so its PrevClose stays 0.
                            If nRealIndex2 > 0 Then
                                fPrevCloseValue = oDPModel.Close(nRealIndex2 - 1)
                            End If
                            fOpenValue = oDPModel.Open(nRealIndex2)
                            fHighValue = oDPModel.High(nRealIndex2)
                            fLowValue = oDPModel.Low(nRealIndex2)
                            fCloseValue = oDPModel.Close(nRealIndex2)
                            fVolumeValue = oDPModel.Volume(nRealIndex2)
                        End If
                    End If

                    ' StatsExt is filled by reference with the signal state as of this bar's date.
                    oSignals.SignalStatistics(oDP, nPeriodicity, nCompression, dCurDate, False, StatsExt)
                    nSignal = MaskSignal(StatsExt.sig, StatsExt.DaysInSig)
                    ' Only active signals carry a strategy name: the requested strategy if one was
                    ' given, otherwise the one reported in the stats. Neutral and under-performer
                    ' bars get an empty name.
                    If nSignal <> enuSignal.OTNeutral And nSignal <> enuSignal.OTUnderPerformer Then
                        If sStrategy.Length > 0 Then
                            strategy = sStrategy
                        Else
                            strategy = StatsExt.sStrategy
                        End If
                    Else
                        strategy = ""
                    End If
                    SigType = StatsExt.SigType

                    ' The setup column is built from the resolved strategy's setup, while
                    ' UpdateSetupData files it under the requested strategy name.
                    sSetupData = CalculateSetupColumn(oDP, dCurDate, GetSetupForStrategy(strategy))
                    UpdateSetupData(sSetupData, sStrategy, nPeriodicity, nCompression, True)

                    If bTimeBased Then
                        sSignalDate = DateFormatToUS(dCurDate)
                    Else
                        sSignalDate = DateFormatToUS(dCurDate)
                    End If

                    ' Strategy holds the requested strategy (possibly empty) and StrategySignal
                    ' holds the resolved one. ATR is read at the oDP record index, while the
                    ' prices use the daily source's index for the same date.
                    sSQL = "INSERT INTO LabSignalsEx " & _
                        "(Symbol, Country, ExchangeName, Type, [Date], Periodicity, Compression, Strategy, Signal, SigType, Adv, Bars, StrategySignal, Open, High, Low, Close, Volume, PrevClose, ATR, Setup) " & _
                        "VALUES ('" & _
                        SQLFixup(oAnalyze.Symbol) & "', '" & _
                        SQLFixup(oAnalyze.Country) & "', '" & _
                        SQLFixup(oAnalyze.Exchange) & "', " & _
                        CStr(oAnalyze.SymbolType) & ", #" & _
                        sSignalDate & "#, " & _
                        CStr(nPeriodicity) & ", " & _
                        CStr(nCompression) & ", '" & _
                        SQLFixup(sStrategy) & "', " & _
                        CStr(nSignal) & ", " & _
                        CStr(SigType) & ", " & _
                        CStr(StatsExt.adv) & ", " & _
                        CStr(StatsExt.DaysInSig) & ", '" & _
                        SQLFixup(strategy) & "', " & _
                        NumericToUS(fOpenValue) & ", " & _
                        NumericToUS(fHighValue) & ", " & _
                        NumericToUS(fLowValue) & ", " & _
                        NumericToUS(fCloseValue) & ", " & _
                        NumericToUS(fVolumeValue) & ", " & _
                        NumericToUS(fPrevCloseValue) & ", " & _
                        NumericToUS(oDPData.ATR(nRealIndex)) & ", '" & SQLFixup(sSetupData) & "')"


                    goGlobals.gdbProfile.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)

                End If
            End If

            dPrevDate = dCurDate
            ' Advances through the trade calendar of oTP, with the same stop on a non-advancing
            ' date as in DumpLabIndicatorColumns.
            dCurDate = oTP.NextTradeDate(dCurDate)
            If Not bTimeBased Then
                If dCurDate = dPrevDate Then Exit While
            End If
        End While 'dCurDate < dEndDate

    End Sub

#End Region

End Class
