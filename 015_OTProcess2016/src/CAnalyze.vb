' Keeps the analysis state of one symbol split by periodicity and compression, and exposes it
' through the IAnalyze interface, the data-notify callbacks and public properties. Almost every
' member first maps the pair to a slot in matPCS through PCRecord (GetPatternInfo uses
' FindPCIndex), and treats a negative index as "pair not tracked" by returning an empty value.
' GetSignalInfo combines the voted signals and statistics of the best strategy with the bar dates
' of the matching data object to report the current and previous bar signals. Bar notifications
' move the slot's processing offset and then queue a new analysis pass through
' goOTProcessCallback. A "ProfitView" trend entry in each slot caches dynamic trend data together
' with a dirty flag. Most members wrap their body in a Try whose When filter decides whether the
' exception is logged; when the filter returns False, the exception propagates to the caller.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports DrasaDex
Imports OTUtility2016

''' -----------------------------------------------------------------------------
''' <summary>
''' Holds the analysis state and the voting signals of one symbol per periodicity and compression
''' </summary>
''' -----------------------------------------------------------------------------
<ComClass("48BCD475-3BCC-4040-934A-CB93EED153C3", "89F0A668-9127-4E49-95E5-8C2BB95D8D34")> Partial Public Class CAnalyze
    Implements IOTDataNotify, IAnalyze, IDisposable

    ''' <summary>
    ''' Destroy runs first, while the notify collection, indicator objects and symbol are still
    ''' referenced. The three fields are cleared only afterwards, so Destroy can still reach them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' FilterNativeException fills this buffer with native exception details while the filter
        ' runs, and the catch block appends it to the log entry. Every member below uses the same
        ' buffer-and-filter pattern.
        Dim sNativeInfo As String = String.Empty

        Try
            Destroy()

            mcolNotify = Nothing
            moIndicatorColObjects = Nothing
            moSymbol = Nothing

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' A logged exception is swallowed here, so Dispose returns normally instead of
            ' throwing during cleanup.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ' IAnalyze_Symbol
    '
    ' Purpose:  Property that exposes the symbol object of
    '           this instance of the analyze class
    '
    ReadOnly Property IAnalyze_Symbol() As String Implements IAnalyze.Symbol
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Returns the backing field as it stands, so this is Nothing until the Symbol
                ' setter has been called.
                IAnalyze_Symbol = msSymbol
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

    End Property

    ' IAnalyze_Country
    '
    ' Purpose:  Property that exposes the country object of
    '           this instance of the analyze class
    '
    ReadOnly Property IAnalyze_Country() As String Implements IAnalyze.Country
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                IAnalyze_Country = msCountry
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ' IAnalyze_Exchange
    '
    ' Purpose:  Property that exposes an interface to get
    '           the exchange attached to this symbol
    '
    ReadOnly Property IAnalyze_Exchange() As String Implements IAnalyze.Exchange
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                IAnalyze_Exchange = msExchange
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ' IAnalyze_SymbolType
    '
    ' Purpose:  Property that exposes the symbol type
    '
    ReadOnly Property IAnalyze_SymbolType() As enuSymbolType Implements IAnalyze.SymbolType
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                IAnalyze_SymbolType = mnSymbolType
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ' IAnalyze_BacktestOutOfDate 
    '
    ' Purpose : Returns the backtest out of date flag
    '
    ReadOnly Property IAnalyze_BacktestOutOfDate() As Boolean
        Get
            ' This property has no Implements clause, unlike the other IAnalyze_ properties, so it
            ' can be reached only through the class and not through IAnalyze.
            Dim sNativeInfo As String = String.Empty

            Try
                IAnalyze_BacktestOutOfDate = mbBacktestOutOfDate
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reports the voted signal on the last bar and on the bar before it for one periodicity and
    ''' compression. The signal set comes from the DSS or the normal set, reduced to the best
    ''' strategy's subset. The current-bar outputs are filled only when the last voted signal falls
    ''' on the last data bar. The previous-bar outputs are filled only when the second-to-last
    ''' signal falls on or before the second-to-last bar's date.
    ''' </summary>
    Public Sub GetSignalInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bDSS As Boolean, ByVal bHistorical As Boolean, ByVal dHistoricalDate As Date, ByRef lSignalCurrent As Integer, ByRef nCurrentAdv As Short, ByRef lBarsInTrade As Integer, ByRef lSignalPreviousBar As Integer, ByRef nPreviousAdv As Short, ByRef nSignalCurrentOP As Integer, ByRef nSignalPreviousOP As Integer, ByRef sStrategy As String, ByRef nSignalEnumCurrent As enuSignals, ByRef nSignalEnumPrevBar As enuSignals) Implements IAnalyze.GetSignalInfo
        Dim sNativeInfo As String = String.Empty
        Dim alIndex() As Integer
        Dim alSignal() As Integer
        Dim lSignalCount As Integer

        Dim nPCIndex As Integer

        Dim oNSDP As IOTDP
        Dim oSignals As INSVotingSignals
        Dim oCloseSignals As INSVotingSignals

        Dim tStats As TSTATS

        Try
            ' Scalar outputs start at zero or empty, so any early exit below returns a neutral
            ' result. The OP outputs and the two enum outputs are not reset here, so they keep the
            ' caller's values unless the matching branch below assigns them.
            Erase alSignal
            lSignalCount = 0

            lSignalCurrent = 0
            lBarsInTrade = 0
            lSignalPreviousBar = 0
            nCurrentAdv = 0
            nPreviousAdv = 0
            sStrategy = ""

            ' A negative index means this pair has no slot in matPCS, and the method returns with
            ' the reset values.
            nPCIndex = PCRecord(nPeriodicity, nCompression, False)
            If (nPCIndex < 0) Then Exit Sub

            ' The set chosen here supplies the BestStrategy subset, which provides both the
            ' statistics and the voted signal arrays below.
            If (bDSS) Then
                oSignals = matPCS(nPCIndex).oSignalsDSS
            Else
                oSignals = matPCS(nPCIndex).oSignals
            End If

            If (oSignals Is Nothing) Then Exit Sub

            ' Only the best strategy's subset is read, so the statistics and signals below both
            ' describe that strategy alone.
            oCloseSignals = oSignals.GetSignals(goVote.BestStrategy)

            If (oCloseSignals Is Nothing) Then Exit Sub

            ' Fills tStats for the current state of the voted signals. This call must come before
            ' the current-bar block, because SignalStatistics later overwrites tStats with
            ' previous-bar values.
            oCloseSignals.VotedStatistics(nPeriodicity, nCompression, tStats)

            sStrategy = tStats.sStrategy
            ' A strategy name that the vote object does not know as loaded is passed to
            ' CleanStrategyNameEx before it is returned.
            If (goVote.StrategyLoaded(sStrategy) = False) Then
                CUtility.CleanStrategyNameEx(sStrategy)
            End If

            ' A Nothing name is left as it is. An empty name falls back to the best strategy's
            ' name, so callers get a label whenever the statistics gave an empty one.
            If Not sStrategy Is Nothing Then
                If sStrategy.Length = 0 Then
                    sStrategy = goVote.BestStrategy
                End If
            End If

            'Finally, grab the data
            oNSDP = moData.DPObject(nPeriodicity, nCompression)

            ' Without bars there are no dates to match signals against, so both bar results stay
            ' at their reset values.
            If oNSDP Is Nothing Then Exit Sub
            If oNSDP.NumRec <= 0 Then Exit Sub
            ' The two arrays run in parallel: alSignal holds the signal values and alIndex holds
            ' the bar index of each signal in oNSDP. The return value is how many entries are
            ' valid.
            lSignalCount = oCloseSignals.VotedSignals(nPeriodicity, nCompression, alSignal, alIndex)

            If (lSignalCount > 0) Then
                ' *******************************************
                ' Get the current bar signal
                If oNSDP.NumRec > alIndex(lSignalCount - 1) Then
                    If oNSDP.Date(alIndex(lSignalCount - 1)) = oNSDP.Date(oNSDP.NumRec - 1) Then
                        'We can get the current bar signal
                        nSignalEnumCurrent = ConvertSignalToSignalEnum(alSignal(lSignalCount - 1), True)
                        ' A sig of 8 is reported as 0, and any other value passes through
                        ' unchanged. The same mapping is applied to sigOP and to both previous-bar
                        ' values below.
                        lSignalCurrent = IIf(tStats.sig = 8, 0, tStats.sig)
                        lBarsInTrade = tStats.DaysInSig
                        nSignalCurrentOP = IIf(tStats.sigOP = 8, 0, tStats.sigOP)
                        nCurrentAdv = tStats.adv
                    End If
                End If

                ' *******************************************
                ' Get the previous bar close signal
                If lSignalCount > 1 Then
                    ' The second-to-last signal must also lie inside the data, and its date must
                    ' not be later than the bar before the last one.
                    If oNSDP.NumRec > alIndex(lSignalCount - 2) Then
                        If oNSDP.Date(alIndex(lSignalCount - 2)) <= oNSDP.Date(oNSDP.NumRec - 2) Then
                            ' Recomputes tStats for the previous bar's date, replacing the
                            ' current-bar statistics read above. The flag argument is True only
                            ' when the strategy name equals "All Strategies", compared without
                            ' regard to case.
                            oCloseSignals.SignalStatistics(oNSDP, nPeriodicity, nCompression, oNSDP.Date(oNSDP.NumRec - 2), (StrComp(sStrategy, "All Strategies", CompareMethod.Text) = 0), tStats)

                            ' The second argument is False here and True for the current bar, so
                            ' the conversion can treat the two bars differently.
                            nSignalEnumPrevBar = ConvertSignalToSignalEnum(alSignal(lSignalCount - 2), False)
                            lSignalPreviousBar = IIf(tStats.sig = 8, 0, tStats.sig)
                            nSignalPreviousOP = IIf(tStats.sigOP = 8, 0, tStats.sigOP)
                            nPreviousAdv = tStats.adv
                        End If
                    End If
                End If

            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Private Function IAnalyze_CurrentSignal(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer Implements IAnalyze.CurrentSignal
        ' Forwards to the class's CurrentSignal with no Try block of its own, so any exception is
        ' handled there or reaches the COM caller.
        Return CurrentSignal(nPeriodicity, nCompression)
    End Function

    ' IAnalyze_GetPatternInfo
    '
    ' Purpose:  Retreives the patterns for the passed in periodicity and compression
    '
    Private Sub IAnalyze_GetPatternInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tPatternInfo() As TypePatternInfo) Implements IAnalyze.GetPatternInfo
        '*******************************************************************
        '*******************************************************************
        '* Description:       Used to retreive patteren information for the
        '*                    passed in periodicity and compression
        '*******************************************************************
        '*******************************************************************
        Dim nPCIndex As Integer ' Stores the PC index after aquiring

        ' Uses FindPCIndex rather than PCRecord, unlike the other members. A pair that is not
        ' found leaves the caller's tPatternInfo as it was, while a missing or empty pattern list
        ' sets it to Nothing.
        nPCIndex = FindPCIndex(nPeriodicity, nCompression)

        If (nPCIndex < 0) Then Exit Sub
        If (matPCS(nPCIndex).aoPatternsInfo Is Nothing) Then
            tPatternInfo = Nothing
            Exit Sub
        End If
        If (matPCS(nPCIndex).aoPatternsInfo.Length = 0) Then
            tPatternInfo = Nothing
            Exit Sub
        End If
        ' Only the last entry of aoPatternsInfo is read, so earlier entries never reach the
        ' caller.
        tPatternInfo = matPCS(nPCIndex).aoPatternsInfo(matPCS(nPCIndex).aoPatternsInfo.Length - 1).GetPatternCollection
    End Sub
#Region "IOTDataNotify"
    Private ReadOnly Property Name() As String Implements IOTDataNotify.Name
        Get
            ' Built from the current symbol, so it changes if Symbol is set again after
            ' registration.
            Name = "CAnalysis: " & msSymbol
        End Get
    End Property
    Private ReadOnly Property IsChart() As Boolean Implements IOTDataNotify.IsChart
        Get
            ' Always reports False, marking this listener as a non-chart consumer of the data.
            IsChart = False
        End Get
    End Property
    ''' <summary>
    ''' Ticks are ignored here; analysis is started only by bar and change notifications.
    ''' </summary>
    Private Sub IOTDataNotify_NotifyTick(ByVal oData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick

    End Sub
    ''' <summary>
    ''' Points the slot's processing offset just before the newly arrived bars, then queues a new
    ''' analysis pass for the pair.
    ''' </summary>
    Private Sub IOTDataNotify_NotifyBars(ByVal oData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
        Dim lOffset As Integer
        Dim lNumRecs As Integer
        Dim oCOTDPBase As COTDPBase
        Dim nPCIndex As Integer

        nPCIndex = PCRecord(nPeriodicity, nCompression, False)
        If nPCIndex < 0 Then
            Exit Sub
        End If

        If nNumBars > 0 Then
            oCOTDPBase = oData.DP(nPeriodicity, nCompression)
            If oCOTDPBase IsNot Nothing Then
                lNumRecs = oCOTDPBase.NumRec
                If lNumRecs > 0 Then

                    ' Example: with 100 records and 3 new bars, the new bars sit at indexes 97 to
                    ' 99. The offset becomes 97 and then 96 after the decrement below, one bar
                    ' before the first new one.
                    lOffset = lNumRecs - nNumBars

                    lOffset -= 1
                    ' When nNumBars is at least the record count, the offset goes negative and the
                    ' stored offset is left unchanged.
                    If lOffset >= 0 Then
                        'Set the analysis to the first bar needing to be processed
                        matPCS(nPCIndex).lOffset = lOffset
                    End If
                End If
            End If
        End If

        ' Queued whenever the pair is tracked, even when nNumBars is zero or no data object was
        ' found.
        goOTProcessCallback.QueueAnalysis(Me, nPeriodicity, nCompression)
    End Sub

    Private Sub IOTDataNotify_NotifyChange([oData] As IOTRTData, [nMessage] As enuDataChangedType, [nPeriodicity] As enuPeriodicity, [nCompression] As Short) Implements IOTDataNotify.NotifyChange
        ' Changes for a tracked pair are forwarded, and so are changes sent with an invalid
        ' periodicity and a compression of zero, which belong to no particular pair. Or does not
        ' short-circuit, so PCRecord is evaluated in every case.
        If PCRecord(nPeriodicity, nCompression, False) >= 0 Or (nPeriodicity = enuPeriodicity.enuPeriodInvalid And nCompression = 0) Then
            OnNotifyChange(oData, nMessage, nPeriodicity, nCompression)
        End If
    End Sub

#End Region
    ' Symbol
    '
    ' Purpose:  Interface exposed to set and get the
    '           symbol associated with this instance of
    '           this analyze object
    '
    Property Symbol() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Symbol = msSymbol
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal sSymbol As String)
            ' The setter has no Try block and stores any value, including Nothing.
            msSymbol = sSymbol
        End Set
    End Property

    ' Country
    '
    ' Purpose:  Interface exposed to set and get the
    '           country associated with this instance of
    '           this analyze object
    '
    Property Country() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Country = msCountry
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal sCountry As String)
            ' Stored without any checks, as in the Symbol setter.
            msCountry = sCountry
        End Set
    End Property

    ' Exchange
    '
    ' Purpose:  Interface exposed to set and get the
    '           exchange associated with this instance
    '           of the analyze object
    '
    Property Exchange() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Exchange = msExchange
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal sExchange As String)
            ' Stored without any checks, as in the Symbol setter.
            msExchange = sExchange
        End Set
    End Property

    ' SymbolType
    '
    ' Purpose:  Interface exposed to set and get the
    '           type of symbol
    '
    Property SymbolType() As enuSymbolType
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                SymbolType = mnSymbolType
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nSymbolType As enuSymbolType)
            ' Stored without any checks; the value is not validated against enuSymbolType.
            mnSymbolType = nSymbolType
        End Set
    End Property

    ' Signals
    '
    ' Purpose:  Not implemented; the error is logged and Nothing is returned
    '
    ReadOnly Property Signals(ByVal sStrategy As String) As SortedList
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Throw New NotImplementedException()
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ' SignalsPC
    '
    ' Purpose:  exposes the signal objects for a specific
    '           periodicity and compression
    '
    ReadOnly Property SignalsPC(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSVotingSignals
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Dim nPCIndex As Integer

                ' An untracked pair returns Nothing instead of a signal set.
                nPCIndex = PCRecord(nPeriodicity, nCompression, False)

                If nPCIndex < 0 Then
                    SignalsPC = Nothing
                    Exit Property
                End If

                ' An empty strategy name returns the whole signal set. Len of Nothing is 0, so a
                ' Nothing name does the same. Any other name returns that strategy's subset
                ' through GetStrategySignals.
                If Len(sStrategy) = 0 Then
                    SignalsPC = matPCS(nPCIndex).oSignals
                ElseIf matPCS(nPCIndex).oSignals IsNot Nothing Then
                    SignalsPC = matPCS(nPCIndex).oSignals.GetStrategySignals(sStrategy)
                Else
                    SignalsPC = Nothing
                End If

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ' SignalsPCDSS 
    '
    ' Purpose:  exposes the dss signal objects for a specific
    '           periodicity and compression
    '
    ReadOnly Property SignalsPCDSS(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSVotingSignals
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Dim nPCIndex As Integer

                ' Same lookup as SignalsPC, but reading the DSS signal set of the slot.
                nPCIndex = PCRecord(nPeriodicity, nCompression, False)

                If nPCIndex < 0 Then
                    SignalsPCDSS = Nothing
                    Exit Property
                End If

                If Len(sStrategy) = 0 Then
                    SignalsPCDSS = matPCS(nPCIndex).oSignalsDSS
                ElseIf matPCS(nPCIndex).oSignalsDSS IsNot Nothing Then
                    SignalsPCDSS = matPCS(nPCIndex).oSignalsDSS.GetStrategySignals(sStrategy)
                Else
                    SignalsPCDSS = Nothing
                End If

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ' SignalsPCServer
    '
    ' Purpose:  exposes the test server signal objects for a specific
    '           periodicity and compression
    '
    ReadOnly Property SignalsPCServer(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSVotingSignals
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Dim nPCIndex As Integer

                ' Same lookup as SignalsPC, but reading the server signal set of the slot.
                nPCIndex = PCRecord(nPeriodicity, nCompression, False)

                If nPCIndex < 0 Then
                    SignalsPCServer = Nothing
                    Exit Property
                End If

                If Len(sStrategy) = 0 Then
                    SignalsPCServer = matPCS(nPCIndex).oSignalsServer
                ElseIf matPCS(nPCIndex).oSignalsServer IsNot Nothing Then
                    SignalsPCServer = matPCS(nPCIndex).oSignalsServer.GetStrategySignals(sStrategy)
                Else
                    SignalsPCServer = Nothing
                End If

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <exclude/>
    Public Sub SetSignalsDSS(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oSignalsDSS As CVotingSignalsBase)
        Dim sNativeInfo As String = String.Empty

        Try
            Dim nPCIndex As Integer

            ' An untracked pair is ignored silently, and no slot is created for it.
            nPCIndex = PCRecord(nPeriodicity, nCompression, False)
            If nPCIndex < 0 Then Exit Sub

            ' Replaces any earlier DSS set; passing Nothing clears it, after which GetSignalInfo
            ' with bDSS set returns early.
            matPCS(nPCIndex).oSignalsDSS = oSignalsDSS
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub
    ''' <exclude/>
    Public Sub SetSignalsServer(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oSignalsServer As CVotingSignalsBase)
        Dim sNativeInfo As String = String.Empty

        Try
            Dim nPCIndex As Integer

            nPCIndex = PCRecord(nPeriodicity, nCompression, False)
            If nPCIndex < 0 Then Exit Sub

            ' Replaces any earlier server set; passing Nothing clears it, and SignalsPCServer then
            ' returns Nothing for named strategies.
            matPCS(nPCIndex).oSignalsServer = oSignalsServer
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ' DirtyDynamicTrend
    '
    ' Purpose: Internal flag used to determine whether the dynamic trend lines need to be recalculated
    '           for the symbol
    '
    Property DirtyDynamicTrend(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean Implements IAnalyze.DirtyDynamicTrend
        '********************************************************************************************
        'Description:   Set/Get the m/n chart dynamic trend lines dirty flag
        'Parameters:    nPeriodicity (I) Used to set the dirty trend flag
        '               nCompression (I) Used to set the dirty trend flag
        'Returns: v - True  - The chart lines are dirty (need to recalculate trends)
        '           - False - The chart lines are correct
        'Modification history:
        '
        ' 02/14/06  Add caching trend data per periodicity and compression
        '********************************************************************************************
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Dim oTrendData As CDynamicTrendData
                Dim nPCIndex As Integer

                nPCIndex = PCRecord(nPeriodicity, nCompression, False)
                If nPCIndex < 0 Then
                    DirtyDynamicTrend = False
                    Exit Property
                End If

                ' Only the "ProfitView" entry of the trend dictionary is read. A slot with no such
                ' entry reports clean, because there is nothing cached to recalculate.
                If matPCS(nPCIndex).colDynamicTrendData.TryGetValue("ProfitView", oTrendData) = False Then
                    DirtyDynamicTrend = False
                    Exit Property
                End If


                DirtyDynamicTrend = oTrendData.Dirty

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Dim oTrendData As CDynamicTrendData
            Dim nPCIndex As Integer

            ' Unlike the getter, the setter has no Try block, so a failure here reaches the
            ' caller.
            nPCIndex = PCRecord(nPeriodicity, nCompression, False)
            If nPCIndex < 0 Then
                Exit Property
            End If

            ' The entry is created on demand, so setting the flag before any trend data exists
            ' leaves an entry whose Data has not been set.
            If matPCS(nPCIndex).colDynamicTrendData.TryGetValue("ProfitView", oTrendData) = False Then
                oTrendData = New CDynamicTrendData()
                matPCS(nPCIndex).colDynamicTrendData.Add("ProfitView", oTrendData)
            End If

            oTrendData.Dirty = Value
        End Set
    End Property


    ' DynamicTrendData
    '
    ' Purpose:  Retains the dynamic trend data for m / n 
    '
    ReadOnly Property DynamicTrendData(nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String Implements IAnalyze.DynamicTrendData
        ' ********************************************************************************************
        'Description:   Get the m/n chart dynamic trend line
        'Parameters:    nPeriodicity (I) Used to find the trend data
        '               nCompression (I) Used to find the trend data
        'Returns:       dynamic trend data (XML)
        'Modification history:
        '
        ' 02/14/06  Add caching trend data per periodicity and compression
        ' ********************************************************************************************
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Dim oTrendData As CDynamicTrendData
                Dim nPCIndex As Integer

                nPCIndex = PCRecord(nPeriodicity, nCompression, False)
                If nPCIndex < 0 Then
                    DynamicTrendData = ""
                    Exit Property
                End If

                ' A missing pair or missing entry returns an empty string, the same value the
                ' caller gets for an entry created with no data.
                If matPCS(nPCIndex).colDynamicTrendData.TryGetValue("ProfitView", oTrendData) = False Then
                    DynamicTrendData = ""
                    Exit Property
                End If


                DynamicTrendData = oTrendData.Data
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Stores the trend data in the pair's "ProfitView" entry, creating the entry if needed, and
    ''' returns whether the text differs from what was cached.
    ''' </summary>
    Public Function SetDynamicTrendData(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTrendData As String) As Boolean
        ' ********************************************************************************************
        'Description:   Set the m/n chart dynamic trend line
        'Parameters:    nPeriodicity (I) Used to set the trend data
        '               nCompression (I) Used to set the trend data
        '               sTrendData   (I) dynamic trend data (XML)
        'Returns:       True when the trend data changed
        'Modification history:
        '
        ' 02/14/06  Add caching trend data per periodicity and compression
        ' ********************************************************************************************
        Dim sNativeInfo As String = String.Empty

        Try
            Dim oTrendData As CDynamicTrendData
            Dim nPCIndex As Integer

            ' An untracked pair returns False and caches nothing.
            nPCIndex = PCRecord(nPeriodicity, nCompression, False)
            If nPCIndex < 0 Then
                SetDynamicTrendData = False
                Exit Function
            End If

            If matPCS(nPCIndex).colDynamicTrendData.TryGetValue("ProfitView", oTrendData) = False Then
                oTrendData = New CDynamicTrendData()
                matPCS(nPCIndex).colDynamicTrendData.Add("ProfitView", oTrendData)
            End If

            ' VB string inequality treats Nothing as equal to "", so storing "" into a new entry
            ' leaves it clean. Storing the same text again sets Dirty back to False, even if
            ' DirtyDynamicTrend had set it to True before.
            oTrendData.Dirty = oTrendData.Data <> sTrendData
            oTrendData.Data = sTrendData
            ' The returned value is the new dirty flag: True only when the text changed.
            SetDynamicTrendData = oTrendData.Dirty

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function


End Class
