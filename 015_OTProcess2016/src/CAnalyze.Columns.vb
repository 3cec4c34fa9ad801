' Computes per-symbol analysis columns (indicator values, setup strings, dynamic trend strings and
' DSS ranks), writes them into the profile database's focus list tables and then asks the focus
' list window to refresh. CalculateSetupAndDynamicTrendColumns drives the setup and trend work. It
' picks one timeframe's bar series and builds a setup string and a trend string for the combined
' view and for each non-server strategy. Each string goes to an Update routine that stores it
' through SetSetupData or SetDynamicTrendData and, when asked, in the database. The string
' builders walk every period from goVote and fetch the matching series from moData. Setup, trend
' and DSS rows are matched on msSymbol, msCountry, msExchange and mnSymbolType, while indicator
' rows are matched on the passed data object's own identity.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
#End Region

Partial Public Class CAnalyze
    Implements IOTDataNotify, IAnalyze, IDisposable

    ''' <summary>
    ''' Writes one indicator value into a named column of a named table, for the row whose Symbol,
    ''' Country, ExchangeName and Type match oDP; a NaN value is written as Null instead of a
    ''' number.
    ''' </summary>
    Private Sub UpdateIndicatorColumns(ByVal oDP As CNSDPBase, _
                                       ByVal sTable As String, _
                                       ByVal sField As String, _
                                       ByVal fValue As Single)
        Dim sSQL As String

        sSQL = "UPDATE [" & sTable & "] SET [" & sField & "] = "

        If Single.IsNaN(fValue) Then
            sSQL &= "Null"
        Else
            sSQL &= NumericToUS(fValue)
        End If

        ' Row identity comes from the data object, not from the msSymbol/msCountry fields used by
        ' the other update routines, so the row written depends on which series was passed in.
        sSQL &= String.Format(" WHERE [Symbol]='{0}' AND [Country]='{1}' AND [ExchangeName]='{2}' AND [Type]={3}", _
                              SQLFixup(oDP.Symbol), _
                              SQLFixup(oDP.Country), _
                              SQLFixup(oDP.Exchange), _
                              CInt(oDP.SymbolType))
        goGlobals.gdbProfile.Execute(sSQL)
    End Sub

    ''' <summary>
    ''' Builds an indicator from the column's stored settings, runs it over oDP and returns, through
    ''' fValue, the value at one bar. It returns False and leaves fValue unusable when the settings
    ''' cannot be read, the column is disabled, the indicator cannot be created or authorised, the
    ''' run fails, the bar is out of range or the value is NaN, infinite or Single.MinValue.
    ''' </summary>
    Private Function CalculateIndicatorColumn(ByVal oDP As CNSDPBase, _
                                              ByVal sSettings As String, _
                                              ByRef fValue As Single, _
                                              ByVal sColNameWithNOPrefix As String, _
                                              ByVal oTP As INSTradePeriodPC, _
                                              ByVal tSettings As TypeAnalyzeSettings) _
                                              As Boolean
        Dim sSymbol As String
        Dim fSetup() As Single
        Dim fProfitCount() As Single
        Dim eIndicType() As enuParamType
        Dim oParams() As Single
        Dim sVariableNames() As String
        Dim nRefreshMinutes As Integer
        Dim bEnabled As Boolean
        Dim oIndicator As CIndicatorBase
        Dim bCompactResult As Boolean
        Dim bCompactFlag As Boolean
        Dim sLibraryIdentifier As String
        Dim sClassIdentifier As String
        Dim sLabel As String
        Dim sOriginalSymbol As String
        Dim fValues() As Single
        Dim sStatuses() As String

        '  Break out the indicator settings from the indicator column
        If CProfile.ReadIndicatorColumnSettings(sSettings, _
                                                bEnabled, _
                                                sLibraryIdentifier, _
                                                sClassIdentifier, _
                                                sLabel, _
                                                nRefreshMinutes, _
                                                sStatuses, _
                                                eIndicType, _
                                                oParams, _
                                                sVariableNames, _
                                                bCompactResult) = False Then

            Return False

        End If

        '  Make sure we have an enabled column
        If bEnabled = False Then
            Return False
        End If

        ' The library object from CVotingEngineLib is wrapped by CProfile into a configured
        ' indicator, using the refresh minutes, parameter types, values and variable names just
        ' read from the settings string.
        oIndicator = CProfile.CreateIndicatorObject(CVotingEngineLib.CreateIndicatorObject(sLibraryIdentifier), _
                                                    nRefreshMinutes, _
                                                    eIndicType, _
                                                    oParams, _
                                                    sVariableNames)
        If oIndicator Is Nothing Then Return False
        ' A nonzero LibraryID must be authorised by goSecurity. Otherwise the indicator is
        ' disposed before returning, so no unauthorised instance survives this call.
        If oIndicator.LibraryID <> 0 AndAlso goSecurity.AuthorizedSystem(oIndicator.LibraryID) = False Then
            oIndicator.Dispose()
            Return False
        End If

        ' The symbol is captured before AdjustDP runs, so the lab dump below receives the data
        ' object's symbol as it was on entry.
        sOriginalSymbol = oDP.Symbol
        oIndicator.SetSymbol(sLabel)

        If goGlobals.Mode = enuMode.LAB_MODE Then
            'LabMode
            sSymbol = oDP.Symbol & CType(oDP.Periodicity, Integer).ToString.PadLeft(3, "0"c) & "_" & oDP.Compression.ToString.PadLeft(3, "0"c) & CStr(oIndicator.GetHashCode)
            If moIndicatorColObjects.ContainsKey(sSymbol) = False Then
                oIndicator.AdjustDP(oDP)
                ' When the run fails in lab mode, zero-filled arrays sized to the bar count are
                ' used and nothing is cached, so later bars still read a value of 0 instead of
                ' failing.
                If oIndicator.GetEntryFilterData(oDP, _
                                                 New OTIndi2016.CIndicatorLib, _
                                                 fSetup, _
                                                 fProfitCount, _
                                                 bCompactFlag) = False Then

                    ReDim fSetup(oDP.NumRec - 1)
                    ReDim fProfitCount(oDP.NumRec - 1)
                    fValues = IIf(bCompactResult = True, fProfitCount, fSetup)

                Else
                    ' IIf returns Object, so the chosen array is assigned through late binding;
                    ' only successful runs are stored in moIndicatorColObjects.
                    fValues = IIf(bCompactResult = True, fProfitCount, fSetup)
                    moIndicatorColObjects.Add(sSymbol, fValues)
                End If
            Else
                ' On a cache hit both fSetup and fProfitCount point at the cached array, so the
                ' bCompactResult choice below reads the same data either way.
                oIndicator.AdjustDP(oDP)
                fValues = moIndicatorColObjects(sSymbol)
                fSetup = fValues
                fProfitCount = fValues
            End If
            DumpLabIndicatorColumns(sColNameWithNOPrefix, sOriginalSymbol, oDP, fValues, tSettings, oTP)
        Else
            oIndicator.AdjustDP(oDP)
            ' Outside lab mode, a failed run ends the call and the indicator is disposed first, so
            ' each exit path releases it.
            If oIndicator.GetEntryFilterData(oDP, _
                                              New OTIndi2016.CIndicatorLib, _
                                              fSetup, _
                                              fProfitCount, _
                                              bCompactFlag) = False Then
                oIndicator.Dispose()
                Return False
            End If
        End If
        oIndicator.Dispose()


        Dim nLen As Integer
        ' Lab mode reads the bar at mdMarketDate and rejects a date that is not found or falls
        ' past the end; live mode always reads the last bar.
        If goGlobals.Mode = enuMode.LAB_MODE Then
            nLen = oDP.FindRecordByDate(mdMarketDate)
            If nLen < 0 Or nLen >= oDP.NumRec Then Return False
        Else
            nLen = oDP.NumRec - 1
        End If
        If bCompactResult = True Then
            If fProfitCount Is Nothing Then Return False
            fValue = fProfitCount(nLen)
        Else
            If fSetup Is Nothing Then Return False
            fValue = fSetup(nLen)
        End If

        ' Single.MinValue is rejected along with NaN and infinities, so a column is only reported
        ' as calculated when it holds a finite value other than that one.
        If Single.IsNaN(fValue) OrElse Single.IsInfinity(fValue) OrElse fValue = Single.MinValue Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Recomputes the setup and dynamic trend strings for one periodicity and compression. It first
    ''' does the combined view (empty strategy name) and then each strategy that goVote does not
    ''' mark as a server strategy. It returns False only when there is no data object or no bars,
    ''' and True otherwise, whatever the inner calls report.
    ''' </summary>
    Private Function CalculateSetupAndDynamicTrendColumns(ByVal oData As CRTData, _
                           ByVal nPeriodicity As enuPeriodicity, _
                           ByVal nCompression As Short, _
                           ByVal bSaveInDatabase As Boolean) As Boolean
        Dim dSaveDate As Date
        Dim oDP As COTDPBase
        Dim nStrategyIndex As Integer

        If oData Is Nothing Then
            Return False
        End If

        oDP = oData.DPObject(nPeriodicity, nCompression)
        If oDP Is Nothing Then
            Return False
        End If
        If oDP.NumRec = 0 Then
            Return False
        End If

        '  Calculate and save the setup
        dSaveDate = TIIf(goGlobals.LabModeBegin, _
                         goGlobals.LabMarketDate, _
                         Date.MinValue)

        CalculateSetupColumn(oDP, "", nPeriodicity, nCompression, bSaveInDatabase, dSaveDate)
        ' Setup strings for all strategies are finished before any trend string is built, so UI
        ' refresh callbacks for setups fire first.
        For nStrategyIndex = 0 To goVote.NumStrategies - 1
            If goVote.IsServerStrategy(goVote.Strategy(nStrategyIndex)) = True Then Continue For

            CalculateSetupColumn(oDP, goVote.Strategy(nStrategyIndex), nPeriodicity, nCompression, bSaveInDatabase, dSaveDate)
        Next nStrategyIndex

        '  Calculate and save dynamic trend
        CalculateDynamicTrendColumn(oDP, "", nPeriodicity, nCompression, bSaveInDatabase, dSaveDate)
        For nStrategyIndex = 0 To goVote.NumStrategies - 1
            If goVote.IsServerStrategy(goVote.Strategy(nStrategyIndex)) = True Then Continue For

            CalculateDynamicTrendColumn(oDP, goVote.Strategy(nStrategyIndex), nPeriodicity, nCompression, bSaveInDatabase, dSaveDate)
        Next nStrategyIndex

        Return True

    End Function

    ''' <summary>
    ''' Looks up the setup assigned to this strategy and timeframe, builds its column string at
    ''' dDate and hands it to UpdateSetupData; it always returns True, even when the setup is
    ''' missing and the string is empty.
    ''' </summary>
    Private Function CalculateSetupColumn(ByVal oDP As COTDPBase, _
                                          ByVal sStrategy As String, _
                                          ByVal nPeriodicity As enuPeriodicity, _
                                          ByVal nCompression As Short, _
                                          ByVal bSaveInDatabase As Boolean, _
                                          ByVal dDate As Date) As Boolean
        Dim sSetup As String
        Dim sSetupData As String

        sSetup = GetSetupForSignal(sStrategy, _
                                   nPeriodicity, _
                                   nCompression)
        sSetupData = CalculateSetupColumn(oDP, dDate, sSetup)
        UpdateSetupData(sSetupData, sStrategy, nPeriodicity, nCompression, bSaveInDatabase)
        Return True

    End Function

    ''' <summary>
    ''' Does nothing unless SetSetupData returns True. Otherwise it optionally saves to the database
    ''' and then notifies the focus list, refreshing the row when the profile is in single-symbol
    ''' mode.
    ''' </summary>
    Private Sub UpdateSetupData(ByVal sSetupData As String, ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bSaveInDatabase As Boolean)
        If SetSetupData(sStrategy, nPeriodicity, nCompression, sSetupData) Then
            If bSaveInDatabase = True Then
                ' An empty strategy is written under the name "All Strategies". When the strategy
                ' equals goVote.BestStrategy (compared case-insensitively), the same data is also
                ' written with an empty name, which reaches the plain FocusList table as well when
                ' the timeframe is the main one.
                UpdateProfileSetupData(TIIf(sStrategy.Length > 0, sStrategy, "All Strategies"), nPeriodicity, nCompression, sSetupData, False)
                If String.Compare(sStrategy, goVote.BestStrategy, True) = 0 Then
                    UpdateProfileSetupData("", nPeriodicity, nCompression, sSetupData, False)
                End If
                ' With DSS processing on, a copy goes to the "-DSS" variant of the strategy's
                ' table; the best-strategy mirror above has no DSS copy.
                If goProfile.ProcessDSS = True Then
                    UpdateProfileSetupData(TIIf(sStrategy.Length > 0, sStrategy, "All Strategies"), nPeriodicity, nCompression, sSetupData, True)
                End If
            End If
            goOTProcessCallback.frmFocusListDataChangedSetup()
            If goProfile.ProfileMode = enuProfileMode.enuSingleSymbol Then
                goOTProcessCallback.frmFocusListRefreshRow(msSymbol, msCountry, msExchange, mnSymbolType)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the Setup column of one focus list table for the current symbol. The table name is
    ''' built as FocusList_&lt;strategy&gt;_&lt;periodicity&gt;_&lt;compression&gt;, with "-DSS"
    ''' appended for DSS. For example, strategy "Trend", periodicity 2 and compression 5 gives
    ''' "FocusList_Trend_2_5".
    ''' </summary>
    Private Sub UpdateProfileSetupData(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sSetupData As String, ByVal bDSS As Boolean)
        Dim sSQL As String
        Dim sTableName As String

        If sStrategy.Length > 0 Then
            sTableName = "FocusList_" & sStrategy & "_" & CType(nPeriodicity, Integer) & "_" & CType(nCompression, Integer)
        Else
            sTableName = "FocusList_All Strategies_" & CType(nPeriodicity, Integer) & "_" & CType(nCompression, Integer)
        End If
        If bDSS = True Then
            sTableName = sTableName & "-DSS"
        End If
        sSQL = String.Format("UPDATE [{0}] SET [Setup] = '{1}' WHERE [Symbol]='{2}' AND [Country]='{3}' AND [ExchangeName]='{4}' AND [Type]={5}", _
                             sTableName, _
                             SQLFixup(sSetupData), _
                             SQLFixup(msSymbol), _
                             SQLFixup(msCountry), _
                             SQLFixup(msExchange), _
                             NumericToUS(CInt(mnSymbolType)))
        ' dbFailOnError makes DAO raise an error if the update fails, and that error propagates to
        ' the caller.
        goGlobals.gdbProfile.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)
        ' Only an empty strategy name on the main periodicity and compression also updates the
        ' plain FocusList table. UpdateSetupData passes "All Strategies" instead of an empty name
        ' on its first call, so in practice this runs only for the best-strategy mirror.
        If sStrategy = String.Empty AndAlso nPeriodicity = goGlobals.MainPeriodicity AndAlso nCompression = goGlobals.MainCompression Then
            sSQL = String.Format("UPDATE [{0}] SET [Setup] = '{1}' WHERE [Symbol]='{2}' AND [Country]='{3}' AND [ExchangeName]='{4}' AND [Type]={5}", _
                                 "FocusList", _
                                 SQLFixup(sSetupData), _
                                 SQLFixup(msSymbol), _
                                 SQLFixup(msCountry), _
                                 SQLFixup(msExchange), _
                                 NumericToUS(CInt(mnSymbolType)))
            goGlobals.gdbProfile.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)
        End If
    End Sub

    ''' <summary>
    ''' Builds the trend string for goDynamicTrendManager's default trend and stores it in the
    ''' normal target and, when DSS processing is on, in the DSS target. It returns False only when
    ''' no default trend is set.
    ''' </summary>
    Private Function CalculateDynamicTrendColumn(ByVal oDP As COTDPBase, _
                                                 ByVal sStrategy As String, _
                                                 ByVal nPeriodicity As enuPeriodicity, _
                                                 ByVal nCompression As Short, _
                                                 ByVal bSaveInDatabase As Boolean, _
                                                 ByVal dDate As Date) As Boolean
        Dim sTrend As String
        Dim sTrendData As String

        sTrend = goDynamicTrendManager.DefaultTrend
        If sTrend.Length = 0 Then Return False
        sTrendData = CalculateDynamicTrendColumn(oDP, dDate, sTrend)
        UpdateDynamicTrendData(sTrendData, sStrategy, nPeriodicity, nCompression, bSaveInDatabase, False)
        If goProfile.ProcessDSS = True Then
            UpdateDynamicTrendData(sTrendData, sStrategy, nPeriodicity, nCompression, bSaveInDatabase, True)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Same flow as UpdateSetupData for trend data. The bDSS flag picks the stored query's target
    ''' rather than a table-name suffix, and the best-strategy mirror is written to the same DSS or
    ''' non-DSS target.
    ''' </summary>
    Private Sub UpdateDynamicTrendData(ByVal sTrendData As String, ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bSaveInDatabase As Boolean, ByVal bDSS As Boolean)
        If SetDynamicTrendData(nPeriodicity, nCompression, sTrendData) = True Then
            If bSaveInDatabase = True Then
                UpdateProfileDynamicTrendData(sStrategy, nPeriodicity, nCompression, sTrendData, bDSS)
                If String.Compare(sStrategy, goVote.BestStrategy, True) = 0 Then
                    UpdateProfileDynamicTrendData("", nPeriodicity, nCompression, sTrendData, bDSS)
                End If
            End If
            goOTProcessCallback.frmFocusListDataChangedSetup()
            If goProfile.ProfileMode = enuProfileMode.enuSingleSymbol Then
                goOTProcessCallback.frmFocusListRefreshRow(msSymbol, msCountry, msExchange, mnSymbolType)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the stored update query for the trend column using named parameters rather than
    ''' building SQL text.
    ''' </summary>
    Private Sub UpdateProfileDynamicTrendData(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTrendData As String, ByVal bDSS As Boolean)
        Dim oQuery As dao.QueryDef

        oQuery = goProfile.Get_UpdateDynamicTrendQuery(sStrategy, nPeriodicity, nCompression, bDSS)
        ' Whole ":"-separated entries are dropped from the end until the string is at most 255
        ' characters. For example, a 300-character string whose last colon is at index 280 becomes
        ' 280 characters and is trimmed again. A long string with no colon is left as it is.
        Do While sTrendData.Length > 255
            If sTrendData.LastIndexOf(":") >= 0 Then
                sTrendData = Left(sTrendData, sTrendData.LastIndexOf(":"))
            Else
                Exit Do
            End If
        Loop
        oQuery.Parameters("parProfitView").Value = sTrendData
        oQuery.Parameters("parSYMBOL").Value = msSymbol
        oQuery.Parameters("parCOUNTRY").Value = msCountry
        oQuery.Parameters("parEXCHANGE").Value = msExchange
        oQuery.Parameters("parSYMBOLTYPE").Value = mnSymbolType
        oQuery.Execute()

    End Sub

    ''' <summary>
    ''' Public entry point that writes a DSS rank for the current symbol to the strategy's row and,
    ''' when the strategy is the best one, to the combined row, then refreshes the focus list.
    ''' </summary>
    Public Sub UpdateDSSStatsData(ByVal nDSSRank As Integer, _
                                  ByVal sStrategy As String, _
                                  ByVal nPeriodicity As enuPeriodicity, _
                                  ByVal nCompression As Short) Implements IAnalyze.UpdateDSSStatsData
        Dim sExStack As String = String.Empty

        Try

            UpdateProfileDSSStatsData(sStrategy, nPeriodicity, nCompression, nDSSRank)
            If String.Compare(sStrategy, goVote.BestStrategy, True) = 0 Then
                UpdateProfileDSSStatsData("", nPeriodicity, nCompression, nDSSRank)
            End If
            goOTProcessCallback.frmFocusListDataChangedSetup()
            If goProfile.ProfileMode = enuProfileMode.enuSingleSymbol Then
                goOTProcessCallback.frmFocusListRefreshRow(msSymbol, msCountry, msExchange, mnSymbolType)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExStack, False)
        End Try

    End Sub

    Private Sub UpdateProfileDSSStatsData(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nDSSRank As Integer)
        Dim oQuery As dao.QueryDef

        oQuery = goProfile.Get_UpdateDSSStatsQuery(sStrategy, nPeriodicity, nCompression)
        ' A rank of 0 is stored as database Null, so 0 cannot be saved as a real rank.
        oQuery.Parameters("parDSSRank").Value = IIf(nDSSRank = 0, DBNull.Value, nDSSRank)
        oQuery.Parameters("parSYMBOL").Value = msSymbol
        oQuery.Parameters("parCOUNTRY").Value = msCountry
        oQuery.Parameters("parEXCHANGE").Value = msExchange
        oQuery.Parameters("parSYMBOLTYPE").Value = mnSymbolType
        oQuery.Execute()

    End Sub

    ''' <summary>
    ''' Builds the trend string for one named trend across every goVote period. The result is the
    ''' main sort value, the trend name and then one "timeframeCode/split/sort" entry per period,
    ''' all joined by ":". An empty string is returned when the trend is unknown or no period had
    ''' usable data.
    ''' </summary>
    Private Function CalculateDynamicTrendColumn(ByVal oDP As COTDPBase, ByVal dDate As Date, ByVal sTrend As String) As String
        Dim aoPeriods() As CPeriod
        Dim aTrendData As List(Of Integer)
        Dim i As Integer
        Dim fBarIsSplit As Single
        Dim nColorCode As Integer
        Dim nColorImp As Integer
        Dim oDPBar As COTDPBase
        Dim oPeriod As CPeriod
        Dim oSDP As CNSDPBase
        Dim oStratManTrend As IDynamicTrend
        Dim oDPSeg As CNSDPBase
        Dim sSortData As String
        Dim sSegmentSortData As String
        Dim sSplitData As String
        Dim sMainSortData As String
        Dim sTrendData As String


        '  Get the appropriate trend
        If sTrend = "" OrElse _
           goDynamicTrendManager.TryGetTrend(sTrend, oStratManTrend) = False Then
            Return ""
        End If

        '  Build out the trend data
        sTrendData = ""
        aTrendData = New List(Of Integer)(4)
        ReDim aoPeriods(goVote.NumPeriods - 1)
        For i = 0 To aoPeriods.Length - 1
            aoPeriods(i) = goVote.Period(i)
        Next i
        ' For each period, the current series is reused when its periodicity and compression
        ' match; otherwise the matching series is taken from moData.
        For i = 0 To aoPeriods.Length - 1

            '  Get the data
            oPeriod = aoPeriods(i)

            '  Get the right objects
            If oDP.Periodicity = oPeriod.Periodicity And oDP.Compression = oPeriod.Compression Then
                oDPBar = oDP
            Else
                oDPBar = moData.DPObject(oPeriod.Periodicity, oPeriod.Compression)
            End If
            ' The trend can ask for a different symbol and for separate main and segment
            ' timeframes, so two series are resolved per period; both must exist and the segment
            ' series needs at least two bars.
            oSDP = GetDTSymbolAndTimeframe(oDPBar, oStratManTrend.UseSymbol, oStratManTrend.Symbol, oStratManTrend.Timeframe, i, aoPeriods)
            oDPSeg = GetDTSymbolAndTimeframe(oDPBar, oStratManTrend.UseSymbol, oStratManTrend.Symbol, oStratManTrend.SegmentTimeframe, i, aoPeriods)
            sSortData = ""
            sSplitData = ""
            If Not oSDP Is Nothing AndAlso Not oDPSeg Is Nothing AndAlso oSDP.NumRec > 0 AndAlso oDPSeg.NumRec > 1 Then
                If oStratManTrend.GetColors(oSDP, oDPSeg, sSortData, fBarIsSplit) = True Then
                    sSegmentSortData = nColorImp.ToString
                    sSplitData = CInt(fBarIsSplit).ToString
                    ' The split flag is left-padded with zeros to SegmentsToSortOn digits. For
                    ' example, a split value of 1 with 3 segments becomes "001".
                    Do While sSplitData.Length <> oStratManTrend.SegmentsToSortOn
                        sSplitData = "0" & sSplitData
                    Loop
                    ' The main sort value is taken from the period whose resolved series is on the
                    ' main periodicity and compression.
                    If oSDP.Periodicity = goGlobals.MainPeriodicity AndAlso oSDP.Compression = goGlobals.MainCompression Then
                        sMainSortData = sSplitData
                    End If
                End If

                '  Add the next entry.
                sTrendData = sTrendData & goDynamicTrendManager.CodeTimeframe(oPeriod.Periodicity, oPeriod.Compression) & "/" & sSplitData & "/" & sSortData & ":"
                aTrendData.Add(nColorCode)

            End If
        Next i

        '  Make sure we have data
        If sTrendData.Length > 0 Then
            ' If no period matched the main timeframe, the leading sort value defaults to "0".
            If sMainSortData Is Nothing OrElse sMainSortData.Length = 0 Then
                sMainSortData = "0"
            End If
            ' Remove drops the trailing ":" left by the last entry.
            sTrendData = sMainSortData & ":" & sTrend & ":" & sTrendData.Remove(sTrendData.Length - 1)
        End If
        Return sTrendData

    End Function

    ''' <summary>
    ''' Resolves which symbol and timeframe a trend reads. With no symbol and timeframe 0 it returns
    ''' oDP unchanged. Timeframes up to 3, including negative ones, are offsets into the period
    ''' list. Values 4 to 9 map to fixed periods from 5 minutes up to weekly.
    ''' </summary>
    Private Function GetDTSymbolAndTimeframe(ByVal oDP As CNSDPBase, _
                                             ByVal bSymbol As Boolean, _
                                             ByVal sSymbol As String, _
                                             ByVal nTimeframe As Integer, _
                                             ByVal nPeriodIndex As Integer, _
                                             ByVal aoPeriods() As CPeriod) As CNSDPBase
        Dim oPeriod As CPeriod
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short

        '  Get the data
        If sSymbol = "" AndAlso nTimeframe = 0 Then
            Return oDP
        End If

        ' The trend's own symbol is used only when bSymbol is set and the symbol is non-empty;
        ' otherwise oDP's symbol is kept.
        sSymbol = IIf(bSymbol AndAlso sSymbol.Length > 0, sSymbol, oDP.Symbol)

        If nTimeframe = 0 Then
            nPeriodicity = oDP.Periodicity
            nCompression = oDP.Compression
        Else
            ' Offset example: with period index 1 and timeframe 2 the period at index 3 is used;
            ' if the list has only three periods, Nothing is returned, and the caller skips that
            ' period.
            If nTimeframe <= 3 Then

                '  Setup or filter are intra period values
                If nPeriodIndex + nTimeframe < 0 Or _
                   nPeriodIndex + nTimeframe >= aoPeriods.Length Then

                    Return Nothing

                End If
                oPeriod = aoPeriods(nPeriodIndex + nTimeframe)

            Else

                Select Case nTimeframe
                    Case 4
                        oPeriod = New CPeriod(enuPeriodicity.enuPeriodMinutes, 5)
                    Case 5
                        oPeriod = New CPeriod(enuPeriodicity.enuPeriodMinutes, 15)
                    Case 6
                        oPeriod = New CPeriod(enuPeriodicity.enuPeriodMinutes, 30)
                    Case 7
                        oPeriod = New CPeriod(enuPeriodicity.enuPeriodMinutes, 60)
                    Case 8
                        oPeriod = New CPeriod(enuPeriodicity.enuPeriodDaily, 1)
                    Case 9
                        oPeriod = New CPeriod(enuPeriodicity.enuPeriodWeekly, 1)

                End Select

            End If

            '  Pull out the periodicity and compression
            nPeriodicity = oPeriod.Periodicity
            nCompression = oPeriod.Compression

        End If

        '  Return the value back from the desired timeframe
        Return oDP.GetDPEx(sSymbol, , , , nPeriodicity, nCompression)

    End Function

    ''' <summary>
    ''' Builds the setup string for one named setup at dDate. Columns are written in order and
    ''' separated by ":"; each one is "ordinal/timeframeCode/sortValue/colorIndex/ruleTriggered".
    ''' The result is prefixed by a sort key and the setup name. An unknown setup gives an empty
    ''' string.
    ''' </summary>
    Private Function CalculateSetupColumn(ByVal oDP As COTDPBase, ByVal dDate As Date, sSetup As String) As String
        Dim aoPeriods() As CPeriod
        Dim colDaysBack As List(Of Integer)
        Dim i As Integer
        Dim nRuleTriggered As Integer
        Dim nColorIndex As Integer
        Dim oDPBar As COTDPBase
        Dim oPeriod As CPeriod
        Dim oSetup As IEasySetup
        Dim sRuleTrigComputed As String
        Dim sColorIndex As String
        Dim sSortData As String
        Dim sSortValue As String
        Dim sSortTot As String
        Dim sSetups As String

        If sSetup = "" OrElse _
           goEasySetupManager.TryGetSetup(sSetup, oSetup) = False Then
            Return ""
        End If

        sSetups = ""

        colDaysBack = New List(Of Integer)(oSetup.Columns.Count)

        ReDim aoPeriods(goVote.NumPeriods - 1)
        For i = 0 To aoPeriods.Length - 1
            aoPeriods(i) = goVote.Period(i)
        Next i

        For Each oColumn As IEasySetupColumn In oSetup.Columns
            ' A column whose timeframe is not below the period count adds an empty ":" slot, which
            ' keeps column positions aligned.
            If oColumn.Timeframe < aoPeriods.Length Then
                ' A negative timeframe means the column spans every period, so its per-period
                ' entries are joined with "|" inside a single ":" field.
                If oColumn.Timeframe < 0 Then
                    sSortData = ""
                    For i = 0 To aoPeriods.Length - 1
                        oPeriod = aoPeriods(i)
                        If oDP.Periodicity = oPeriod.Periodicity And oDP.Compression = oPeriod.Compression Then
                            oDPBar = oDP
                        Else
                            oDPBar = moData.DPObject(oPeriod.Periodicity, oPeriod.Compression)
                        End If
                        If GetEasyColorPC(oDPBar, oColumn, dDate, nColorIndex, nRuleTriggered) = True Then
                            sRuleTrigComputed = nRuleTriggered.ToString
                            sColorIndex = nColorIndex.ToString
                            ' The sort value is 10 minus the rule number; for example, rule 2
                            ' gives "8". A failed lookup uses sort value "5" and rule 5, with
                            ' empty color and rule fields.
                            sSortValue = (10 - nRuleTriggered).ToString
                        Else
                            sSortValue = "5"
                            sColorIndex = ""
                            sRuleTrigComputed = ""
                            nRuleTriggered = 5
                        End If
                        sSortData = sSortData & CType(oColumn.Ordinal, String) & "/" & goEasySetupManager.CodeTimeframe(oPeriod.Periodicity, oPeriod.Compression) & "/" & sSortValue & "/" & sColorIndex & "/" & sRuleTrigComputed & "|"
                        ' Only the main timeframe's result feeds the sort total and the list
                        ' handed to BuildSuperSortString, so spanning columns add exactly one sort
                        ' digit.
                        If oPeriod.Periodicity = goGlobals.MainPeriodicity AndAlso oPeriod.Compression = goGlobals.MainCompression Then
                            sSortTot &= sSortValue
                            colDaysBack.Add(nRuleTriggered)
                        End If
                    Next i
                    sSetups &= sSortData.Remove(sSortData.Length - 1) & ":"
                Else
                    oPeriod = aoPeriods(oColumn.Timeframe)
                    If oDP.Periodicity = oPeriod.Periodicity And oDP.Compression = oPeriod.Compression Then
                        oDPBar = oDP
                    Else
                        oDPBar = moData.DPObject(oPeriod.Periodicity, oPeriod.Compression)
                    End If
                    If GetEasyColorPC(oDPBar, oColumn, dDate, nColorIndex, nRuleTriggered) = True Then
                        sRuleTrigComputed = nRuleTriggered.ToString
                        sColorIndex = nColorIndex.ToString
                        sSortValue = (10 - nRuleTriggered).ToString
                    Else
                        sSortValue = "5"
                        sColorIndex = ""
                        sRuleTrigComputed = ""
                        nRuleTriggered = 5
                    End If
                    sSetups &= oColumn.Ordinal & "/" & goEasySetupManager.CodeTimeframe(oPeriod.Periodicity, oPeriod.Compression) & "/" & sSortValue & "/" & sColorIndex & "/" & sRuleTrigComputed & ":"
                    sSortTot &= sSortValue
                    colDaysBack.Add(nRuleTriggered)
                End If
            Else
                sSetups &= ":"
            End If
        Next oColumn

        If sSetups.Length > 0 Then
            ' The final sort key puts the BuildSuperSortString digits first, then the concatenated
            ' per-column sort values.
            sSortTot = BuildSuperSortString(colDaysBack.ToArray) & sSortTot
            sSetups = sSortTot & ":" & sSetup & ":" & sSetups.Remove(sSetups.Length - 1)
        End If
        Return sSetups

    End Function
    ''' <summary>
    ''' Maps each value to a digit: below 5 gives "3", exactly 5 gives "2", above 5 gives "1". Each
    ''' element except the last contributes its digit twice. For example, [3, 5, 7] gives "33" +
    ''' "22" + "1" = "33221"; an empty array gives "".
    ''' </summary>
    Private Function BuildSuperSortString(ByVal anColors() As Integer) As String
        Dim sSortString As String
        Dim i As Integer

        sSortString = ""
        If anColors.Length = 0 Then Return ""
        For i = 0 To anColors.Length - 1
            sSortString = sSortString & TIIf(anColors(i) < 5, "3", TIIf(anColors(i) = 5, "2", "1"))
            If i + 1 < anColors.Length Then
                sSortString = sSortString & TIIf(anColors(i) < 5, "3", TIIf(anColors(i) = 5, "2", "1"))
            End If
        Next i
        Return sSortString

    End Function

    ''' <summary>
    ''' Picks the bar for dDate, or the last bar when dDate is Date.MinValue. It returns False when
    ''' there is no series or the date is not found, and otherwise returns the column's GetColor
    ''' result, passing both ByRef outputs straight through in the same order.
    ''' </summary>
    Private Function GetEasyColorPC(ByVal oDP As COTDPBase, ByVal oColumn As IEasySetupColumn, ByVal dDate As Date, ByRef nRuleTriggered As Integer, ByRef nColorIndex As Integer) As Boolean
        Dim L As Integer
        Dim blnRetVal As Boolean

        If oDP Is Nothing Then
            Return False
        End If

        If dDate <> Date.MinValue Then
            L = oDP.FindRecordByDate(dDate)
            If L < 0 OrElse L > oDP.NumRec - 1 Then
                Return False
            End If
        Else
            L = oDP.NumRec - 1
        End If
        blnRetVal = oColumn.GetColor(oDP, L, nRuleTriggered, nColorIndex)
        Return blnRetVal

    End Function

End Class
