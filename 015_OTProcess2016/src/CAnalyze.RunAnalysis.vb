' Keeps per-symbol analysis state and drives its recalculation. That state includes setup strings
' stored per strategy inside periodicity/compression records, backtest and forward-test dates, a
' collection of notification clients and a data object borrowed from the shared data server.
' Record-based members call PCRecord(periodicity, compression, False); a negative index returns a
' default, otherwise the matPCS entry is read. GetDataObject must run before NeedToTest,
' RunAnalysis or RunAnalysisAsNeeded do any work, since each of them leaves at once while moData
' is Nothing. Most members wrap their body in an exception filter that captures native exception
' details into sNativeStack and logs them through LogError; a getter that takes that path ends
' without a Return and so yields its type's default value.
Imports DrasaDex
Imports OTUtility2016
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class CAnalyze
    Implements IOTDataNotify
    Implements IAnalyze
    Implements IDisposable

    ''' <summary>
    ''' False comes back both when no record exists for the periodicity/compression pair and when
    ''' the strategy has no setup entry, so a False result does not separate "clean" from "never
    ''' stored". The setter, by contrast, creates the entry on demand.
    ''' </summary>
    Public Property DirtySetup(sStrategy As String, nPeriodicity As enuPeriodicity, nCompression As Short) As Boolean Implements IAnalyze.DirtySetup
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Dim nPCIdx As Integer
                Dim oSetupData As CSetupData

                nPCIdx = PCRecord(nPeriodicity, nCompression, False)
                If nPCIdx < 0 Then Return False

                If Not matPCS(nPCIdx).colSetupData.TryGetValue(sStrategy, oSetupData) Then Return False

                Return oSetupData.Dirty
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(value As Boolean)
            Dim nPCIdx As Integer
            Dim oSetupData As CSetupData

            ' The setter has no Try block, so errors from PCRecord or the dictionary reach the
            ' caller; with no matching record it silently does nothing.
            nPCIdx = PCRecord(nPeriodicity, nCompression, False)
            If nPCIdx < 0 Then Return
            If Not matPCS(nPCIdx).colSetupData.TryGetValue(sStrategy, oSetupData) Then
                ' A new entry is created with only the strategy name, so flagging Dirty on an
                ' unknown strategy leaves its Data at whatever CSetupData starts with.
                oSetupData = New CSetupData(sStrategy)
                matPCS(nPCIdx).colSetupData.Add(sStrategy, oSetupData)
            End If
            oSetupData.Dirty = value
        End Set
    End Property

    Public ReadOnly Property SetupData(sStrategy As String, nPeriodicity As enuPeriodicity, nCompression As Short) As String Implements IAnalyze.SetupData
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Dim nPCIdx As Integer
                Dim oSetupData As CSetupData

                nPCIdx = PCRecord(nPeriodicity, nCompression, False)
                ' An empty string is returned when either the record or the strategy entry is
                ' missing, the same value a stored empty setup would give.
                If nPCIdx < 0 Then Return ""

                If Not matPCS(nPCIdx).colSetupData.TryGetValue(sStrategy, oSetupData) Then Return ""

                Return oSetupData.Data
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ' returns T if Setup data has changed
    Public Function SetSetupData(sStrategy As String, nPeriodicity As enuPeriodicity, nCompression As Short, sSetupData As String) As Boolean
        ' Dirty is overwritten on every call rather than accumulated. With stored "A", passing "A"
        ' returns False and also clears a Dirty flag set earlier, while passing "B" returns True.
        ' A missing strategy entry is created first, so the comparison runs against the new
        ' entry's initial Data.
        Dim sNativeStack As String = String.Empty
        Try
            Dim nPCIdx As Integer
            Dim oSetupData As CSetupData

            nPCIdx = PCRecord(nPeriodicity, nCompression, False)
            If nPCIdx < 0 Then Return False

            If Not matPCS(nPCIdx).colSetupData.TryGetValue(sStrategy, oSetupData) Then
                oSetupData = New CSetupData(sStrategy)
                matPCS(nPCIdx).colSetupData.Add(sStrategy, oSetupData)
            End If

            ' The comparison must happen before Data is replaced; swapping these two lines would
            ' always compare the new string with itself and leave Dirty False.
            oSetupData.Dirty = (oSetupData.Data <> sSetupData)
            oSetupData.Data = sSetupData

            Return oSetupData.Dirty
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    Public ReadOnly Property MinPeriodicity() As enuPeriodicity
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' mnMinPeriodicity paired with mnMinCompression is the key used below to fetch the
                ' time-period object for settings lookups and trade-date calculation.
                Return mnMinPeriodicity
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property MinCompression() As Short
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnMinCompression
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ' instance property to calculate active bar
    Public Property MarketDate() As Date Implements IAnalyze.MarketDate
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' mdMarketDate is filled from the one-minute data in GetDataObject and refreshed
                ' from the current time in RunAnalysisAsNeeded.
                Return mdMarketDate
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal dDate As Date)
            mdMarketDate = dDate
        End Set
    End Property

    'returns back test start date based on compression
    Public Function GetBacktestStartDate(nPeriodicity As enuPeriodicity, nCompression As Short) As Date
        Dim sNativeStack As String = String.Empty
        Try
            Dim nPCIdx As Integer           'index of appropriate periodicity compression record
            nPCIdx = PCRecord(nPeriodicity, nCompression, False)
            ' With no record for the pair, the fixed date #1/1/1900# comes back instead of a stats
            ' value, so callers can see the lookup failed.
            If nPCIdx >= 0 Then Return matPCS(nPCIdx).stats.dBTBeginDate
            Return #1/1/1900#
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ' instance property to save backtest date which was used for testing
    Public ReadOnly Property BacktestEndDate() As Date Implements IAnalyze.BacktestEndDate
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdDateBTEnd
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property ForwardTestStart(nPeriodicity As enuPeriodicity, nCompression As Short) As Date
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Dim nPCIdx As Integer           'index of appropriate periodicity compression record
                nPCIdx = PCRecord(nPeriodicity, nCompression, False)
                ' Both forward-test properties return the same #1/1/1998# when the record is
                ' missing, so start and end are equal in that case.
                If nPCIdx < 0 Then Return #1/1/1998#
                Return matPCS(nPCIdx).dForwardTestStart
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property ForwardTestEnd(nPeriodicity As enuPeriodicity, nCompression As Short) As Date
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Dim nPCIdx As Integer           'index of appropriate periodicity compression record
                nPCIdx = PCRecord(nPeriodicity, nCompression, False)
                If nPCIdx < 0 Then Return #1/1/1998#
                Return matPCS(nPCIdx).dForwardTestEnd
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property


    Public Sub AddReference(ByVal oNotify As IOTAnalyzeNotify) Implements IAnalyze.AddReference
        Dim sNativeStack As String = String.Empty

        Try
            ' No duplicate check is made: adding the same client twice stores it twice, and
            ' ReferenceCount counts it twice.
            mcolNotify.Add(oNotify)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public Sub FreeReference(ByVal oNotify As IOTAnalyzeNotify) Implements IAnalyze.FreeReference
        Dim sNativeStack As String = String.Empty

        Try
            Dim i As Integer

            ' The loop runs from 1 to Count, matching one-based collection indexing; Exit For
            ' right after Remove stops the loop from indexing past the shortened end, and only the
            ' first matching entry is removed, so each AddReference needs its own FreeReference.
            For i = 1 To mcolNotify.Count
                If mcolNotify(i) Is oNotify Then
                    mcolNotify.Remove(i)
                    Exit For
                End If
            Next
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public ReadOnly Property ReferenceCount() As Integer Implements IAnalyze.ReferenceCount
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mcolNotify.Count
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public Function DataObjectExists() As Boolean Implements IAnalyze.DataObjectExists
        Dim sNativeStack As String = String.Empty

        Try
            DataObjectExists = (Not moData Is Nothing)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    Public Sub GetDataObject() Implements IAnalyze.GetDataObject
        Dim sNativeStack As String = String.Empty

        Try
            ' The previous reference is handed back before a new one is requested, so repeated
            ' calls do not pile up references on the data server.
            If Not (moData Is Nothing) Then
                goDataServer.FreeReference(moData, Me)
            End If
            moData = goDataServer.GetReference(msSymbol, msCountry, msExchange, mnSymbolType, Me)
            ' The market date is taken from the one-minute periodicity, regardless of the symbol's
            ' minimum periodicity.
            mdMarketDate = CProcessUtils.GetMarketDateTP(moData.TP(enuPeriodicity.enuPeriodMinutes, 1))
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public Function ReleaseDataObject() As Boolean Implements IAnalyze.ReleaseDataObject
        Dim sNativeStack As String = String.Empty

        Try
            'be sure to release the data object so data server
            'releases it - especially important if we keep it loaded
            ReleaseDataObject = False
            ' True is returned only when a reference was actually freed; moData is cleared in
            ' every case, so DataObjectExists reports False afterwards even if the server was
            ' unavailable.
            If Not (moData Is Nothing) And Not (goDataServer Is Nothing) Then
                goDataServer.FreeReference(moData, Me)
                ReleaseDataObject = True
            End If
            moData = Nothing
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    Public ReadOnly Property BacktestOutOfDate() As Boolean Implements IAnalyze.BacktestOutOfDate
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Returns the flag cached by NeedToTest; reading it does not recompute anything.
                Return mbBacktestOutOfDate
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ' determines if back test is out of date with formulas or data
    Public Function NeedToTest() As Boolean Implements IAnalyze.NeedToTest
        ' Returns False without touching the cached flag when no data object is held. A backtest
        ' reset in the profile newer than mdUpdatedBackTest forces a test. Otherwise a floating
        ' backtest needs a test when the recomputed backtest date differs from the settings end
        ' date, and a fixed backtest never does.
        Dim bNeedToTest As Boolean
        Dim tSettings As TypeAnalyzeSettings
        Dim sNativeStack As String = String.Empty

        Try
            If moData Is Nothing Then Exit Function

            'when someone uses the FL utility to reset the back test, the profile needs to test
            If goProfile.ChangedBackTest > mdUpdatedBackTest Then
                bNeedToTest = True
            Else
                ' if data was modified - ask update if we want
                ' based in floating back test date percentage
                goProfile.GetAnalyzeSettings(moData.TP(mnMinPeriodicity, mnMinCompression), mnMinPeriodicity, mnMinCompression, tSettings)
                If tSettings.bFloatingBacktest Then
                    Dim dBTUpdateDate As Date
                    dBTUpdateDate = goProfile.MakeBTDate(moData.TP(mnMinPeriodicity, mnMinCompression), mdBackTestDate)
                    ' bNeedToTest is still False here, so the Or reduces to the date comparison:
                    ' settings end 3/1 and recomputed 3/2 give True, and equal dates give False.
                    bNeedToTest = bNeedToTest Or (dBTUpdateDate <> tSettings.dBTEndDate)
                Else
                    ' this is used for the auto push.
                    ' if we are using a auto push and a fixed backtest date
                    ' we don't want this symbol to need to be testing
                    ' we can do with out this because if the data changes
                    ' on auto push we want this optimized.
                    bNeedToTest = False
                End If
            End If

            If bNeedToTest Then
                ' When the "DontTestOpenPositions" entry under "Time Periods" is set (default
                ' False), a symbol whose "Pos" value is nonzero is kept from testing even if
                ' stale; moSymbol is pointed at this symbol first so the read comes from the right
                ' record.
                If goProfileIni.LoadData("Time Periods", "DontTestOpenPositions", False) Then
                    moSymbol.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, "CAnalyze.NeedToTest")
                    If moSymbol.GetLong("Pos") <> 0 Then bNeedToTest = False

                End If
            End If

            ' NotifyChange fires only when the flag actually flips, so repeated calls with an
            ' unchanged result raise no client traffic.
            If mbBacktestOutOfDate <> bNeedToTest Then
                mbBacktestOutOfDate = bNeedToTest
                NotifyChange()
            End If
            NeedToTest = bNeedToTest
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    Public Function NeedToRunSignals() As Boolean
        'e.g. if settings date after run date or not all PCS ready
        'currently limited to vote updating, not arbitrary strategy changes
        Dim sNativeStack As String = String.Empty

        Try
            ' Signals are needed when no records exist yet, or when vote settings are dated at or
            ' after the last signal run; the loop then reports True for the first record whose
            ' oSignals is still Nothing.
            If mnPCCount = 0 Or goVote.SettingsDate >= mdUpdatedSignals Then Return True
            For nIdx As Integer = 0 To mnPCCount - 1
                If matPCS(nIdx).oSignals Is Nothing Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' There is no Try here, so failures surface in the calling method's handler. A symbol outside
    ''' the focus list analyzes every strategy without reading moSymbol. Otherwise "(none)" (any
    ''' case) selects none, "(all)" or an empty value selects all, and anything else is a
    ''' backslash-separated list.
    ''' </summary>
    Private Sub GetSymbolEnabledStrategies(ByRef tSettings As TypeAnalyzeSettings)
        'based on whether symbol is in focuslist, invoke read from db (TBD) or default names

        If Not moSymbol.InFocusList Then
            tSettings.nAnalyzedStrategies = enuAnalyzedStrategies.enuAll
            Exit Sub
        End If

        moSymbol.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, "CAnalyze.GetSymbolEnabledStrategies")

        Dim sStrategies As String = Trim(moSymbol.GetString("Strategies"))
        If StrComp(sStrategies, "(none)", CompareMethod.Text) = 0 Then
            tSettings.nAnalyzedStrategies = enuAnalyzedStrategies.enuNone
        ElseIf StrComp(sStrategies, "(all)", CompareMethod.Text) = 0 Or Len(sStrategies) = 0 Then
            tSettings.nAnalyzedStrategies = enuAnalyzedStrategies.enuAll
        Else
            Dim sStrategy() As String
            tSettings.nAnalyzedStrategies = enuAnalyzedStrategies.enuSpecified
            ' remove trailing slash before split
            If Len(sStrategies) > 1 Then
                ' Only one trailing backslash is removed and only when the text is longer than one
                ' character: "Alpha\Beta\" splits into Alpha and Beta, while "Alpha\\" still
                ' yields Alpha and an empty name.
                If Right(sStrategies, 1) = "\" Then sStrategies = Left(sStrategies, Len(sStrategies) - 1)
            End If
            'read active decision models
            sStrategy = Split(sStrategies, "\", -1, CompareMethod.Text)
            tSettings.asStrategies = sStrategy
        End If
    End Sub

    ' runs back test and signals simulations and fills buy/sell recommendations
    Public Sub RunAnalysis(bForce As Boolean, bForceOptimize As Boolean, nTrainingPass As enuNeuralNetworkPass, bCalcGroupStats As Boolean) Implements IAnalyze.RunAnalysis
        Dim sNativeStack As String = String.Empty

        Try
            ' Outside predictor-training mode the symbol must be on the focus list or on the
            ' active dynamic scan list; otherwise no analysis runs.
            If moData Is Nothing Then
                Exit Sub
            End If

            If goGlobals.Mode <> enuMode.PREDICTOR_TRAINING_MODE Then
                If Not moSymbol.SymbolExistsInFL(msSymbol, False) Then
                    If Not goProfile.ContainsDynamicScanSymbol(goOTProcessCallback.FLActiveListId(), msSymbol) Then
                        ' if symbol no longer on the focus list or dynamic list, don't work on it
                        Exit Sub
                    End If
                End If
            End If

            'check for settings change but only when we actually process symbol (not on every BIndU call for perf reasons)
            If goProfile.ChangedData <> mdUpdatedData Then
                ' Any difference in the profile's data timestamp, earlier or later, triggers
                ' Initialize; storing the new value afterwards makes this happen once per change.
                Initialize()   'changes to formula - update all symbols backtests
                mdUpdatedData = goProfile.ChangedData
            End If

            ' we wan't to know if we are suppose to force
            ' or if we haven't loaded any data yet then we
            ' no that bars have been updated
            Dim bBarsUpdated As Boolean = (moData.DataLoadDone Or goProfile.IsEODProfile Or goProfile.IsTestProfile Or nTrainingPass = enuNeuralNetworkPass.enuTrain Or nTrainingPass = enuNeuralNetworkPass.enuTrainPerSymbol Or nTrainingPass = enuNeuralNetworkPass.enuCollectData)
            ' Nothing is recalculated unless bars count as updated or the caller forces it.
            ' Options data and offsets are refreshed first so that RunSignals works on current,
            ' equally sized arrays.
            If bBarsUpdated Or bForce Then
                ' update the options data
                UpdateOptionsData()
                ' reset offset
                ResetOffset()

                RunSignals(bForceOptimize, nTrainingPass, bCalcGroupStats)
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ' RTMod called from RunBar to run analysis as necessary instead of using button logic to detect whether update needed. RT ONLY!
    'based on limited periodicities for real time
    Public Sub RunAnalysisAsNeeded(nPeriodicity As enuPeriodicity, nCompression As Short)
        Dim sNativeStack As String = String.Empty

        Try
            If moData Is Nothing Then
                Exit Sub
            End If

            ' Unlike RunAnalysis, there is no dynamic-scan-list fallback here: a symbol missing
            ' from the focus list is skipped in every mode.
            If Not moSymbol.SymbolExistsInFL(msSymbol, False) Then Exit Sub

            ' The assignment goes through the MarketDate setter, using the minimum time period's
            ' trade date for the current time.
            MarketDate = moData.TP(mnMinPeriodicity, mnMinCompression).MakeTradeDate(goGlobals.OT_Now())

            UpdateOptionsData()

            ' always update with the backtest
            If moData.DataLoadDone Or goProfile.ProfileMode = enuProfileMode.enuTest Then
                ' A stale backtest leads to a full forced signal run, and the method then returns,
                ' skipping the per-period update, setup columns, client notification and
                ' focus-list refresh below. NeedToTest may already have notified clients of the
                ' flag change.
                If NeedToTest() Then
                    'ensure offsets and begin/end same as indicators so that all arrays the same size
                    ResetOffset()
                    RunSignals(True, enuNeuralNetworkPass.enuAnalyze, False)
                    Exit Sub
                End If
            End If

            ' update periodic signals when during market hours
            Dim oPeriod As CPeriod = goVote.Period(nPeriodicity, nCompression)
            If oPeriod Is Nothing Then
                ' A periodicity missing from the vote list raises here, so the rest of this
                ' method, including client notification, is skipped.
                Throw New Exception("CAnalysis:NotifyBars: Specified periodicity is not in the list")
            End If
            If oPeriod.Analyze Then
                Dim tSettings As TypeAnalyzeSettings
                'for non-EOD modes (including BT and RT) set flag so only intraday ITs are run
                goProfile.GetAnalyzeSettings(moData.TP(mnMinPeriodicity, mnMinCompression), mnMinPeriodicity, mnMinCompression, tSettings)

                GetSymbolEnabledStrategies(tSettings)

                ' The last-optimized date is the last backtest update, and the run date is the
                ' current time.
                tSettings.dLastOptimized = mdUpdatedBackTest
                tSettings.dBTRunDate = goGlobals.OT_Now()
                ' moSymbol is pointed at this symbol only for the RunSignalsPC call and reset to
                ' an empty key with type -1 afterwards; if RunSignalsPC throws, that reset does
                ' not happen.
                moSymbol.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, "CAnalyze.RunAnalysisAsNeeded")
                RunSignalsPC(oPeriod, tSettings, False, False, False)
                moSymbol.Initialize("", "", "", -1, "CAnalyze.RunAnalysisAsNeeded")

            End If

            ' Setup and dynamic trend columns are recalculated whenever that column is present,
            ' and in every profile that is not real-time.
            If goGlobals.SetupColumnPresent OrElse Not goProfile.IsRTProfile Then CalculateSetupAndDynamicTrendColumns(moData, nPeriodicity, nCompression, True)

            ' update active bar
            NotifyClientsPC(oPeriod.Periodicity, oPeriod.Compression)

            ' make sure the FL is not refreshing
            goOTProcessCallback.frmFocusListDataChanged()

            ' refresh entire row for symbol
            goOTProcessCallback.frmFocusListRefreshRow(msSymbol, msCountry, msExchange, mnSymbolType)

            ' ProcessMajor is cleared only on this normal completion path, not after the early
            ' return or an exception.
            goProcess.ProcessMajor = ""
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

End Class
