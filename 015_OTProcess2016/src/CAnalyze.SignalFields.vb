#Region " Options "
'=========================================================================================================================
'
'  CAnalyze.vb
'
' Revision History:
' 20020101  Code ported from VB6 version of module, which was
'   historically used to analyze both the data and a strategy.  As of
'   Version 3.3 it is only used to analyze the data for patterns.
'
'=========================================================================================================================
'
#End Region


Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports DrasaDex
Imports OTUtility2016
Imports OTPatternEngine2016
Imports OTToolbars2016
Imports dao


Partial Public Class CAnalyze
        Implements IOTDataNotify, IAnalyze, IDisposable

#Region " COM GUIDs "
    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "48BCD475-3BCC-4040-934A-CB93EED153C3"
    Public Const InterfaceId As String = "89F0A668-9127-4E49-95E5-8C2BB95D8D34"
#End Region

#Region " Update Routines "


    ' Set the stats for the specified periodicity in the correct database tables.
    Private Sub SetFieldsForSignals( _
                                ByVal sStrategy As String, _
                                ByVal nPeriodicity As enuPeriodicity, _
                                ByVal nCompression As Short, _
                                ByVal bDSS As Boolean, _
                                ByVal bReset As Boolean, _
                                ByVal bGroupStats As Boolean, _
                                ByRef stats As TSTATS, _
                                ByVal qdMasterSignals As DAO.QueryDef, _
                                ByVal oPatternInfo As CPatternInfo)


        Dim k As Integer
        Dim nDate As DateTime
        Dim nSSIG As Integer
        Dim sSignal As String
        Dim sSQL As String
        Dim bAllStrategies As Boolean
        Dim nStep As Integer
        Dim qdStats As QueryDef = Nothing


        Try

            If moData Is Nothing Then Exit Sub

            ' An empty strategy name marks the all-strategies pass. Only that pass refreshes price
            ' data (daily and trading mode only), skips row creation, and updates the stored
            ' previous and current signals and the focus list filter.
            bAllStrategies = Len(sStrategy) = 0

            If bAllStrategies Then
                If goProfile.ProfileMode = enuProfileMode.enuRT And _
                        nPeriodicity = enuPeriodicity.enuPeriodDaily Then
                    moData.UpdateSymbolPriceData(moSymbol)
                End If
            Else
                sSignal = "FocusList_" & sStrategy & "_" & nPeriodicity & "_" & nCompression
                If bDSS Then sSignal = sSignal & "-DSS"
                ' The table name is built from strategy, periodicity and compression. For example,
                ' strategy "Alpha" with compression 5 gives FocusList_Alpha_<periodicity>_5, and a
                ' DSS pass appends "-DSS".
                sSQL = "UPDATE [" & sSignal & _
                            "] SET Tag=Tag WHERE Symbol='" & SQLFixup(msSymbol) & _
                            "' AND Country='" & SQLFixup(msCountry) & _
                            "' AND ExchangeName='" & SQLFixup(msExchange) & _
                            "' AND Type=" & mnSymbolType

                goGlobals.gdbProfile.Execute(sSQL)
                ' The update sets Tag to itself, so it changes nothing and serves only to test
                ' whether this symbol's row exists. Zero affected rows means there is none yet, so
                ' one is inserted, and the table keeps a single row per symbol, country, exchange
                ' and type.
                If goGlobals.gdbProfile.RecordsAffected = 0 Then
                    sSQL = "INSERT INTO [" & sSignal & _
                                "] (Symbol, Country, ExchangeName, Type) VALUES ('" & _
                                SQLFixup(msSymbol) & "', '" & _
                                SQLFixup(msCountry) & "', '" & _
                                SQLFixup(msExchange) & "', " & _
                                mnSymbolType & ")"
                    goGlobals.gdbProfile.Execute(sSQL)
                End If

                ' A non-DSS pass with DSS processing on in the profile also makes sure the
                ' matching -DSS table has a row for this symbol.
                If Not bDSS And goProfile.ProcessDSS Then
                    sSQL = "UPDATE [" & sSignal & "-DSS] SET Tag=Tag WHERE Symbol='" & SQLFixup(msSymbol) & _
                                "' AND Country='" & SQLFixup(msCountry) & _
                                "' AND ExchangeName='" & SQLFixup(msExchange) & _
                                "' AND Type=" & mnSymbolType
                    goGlobals.gdbProfile.Execute(sSQL)
                    If goGlobals.gdbProfile.RecordsAffected = 0 Then
                        sSQL = "INSERT INTO [" & sSignal & "-DSS] (Symbol, Country, ExchangeName, Type) VALUES ('" & _
                                    SQLFixup(msSymbol) & "', '" & _
                                    SQLFixup(msCountry) & "', '" & _
                                    SQLFixup(msExchange) & "', " & _
                                    mnSymbolType & ")"
                        goGlobals.gdbProfile.Execute(sSQL)
                    End If
                End If
            End If

            nSSIG = MaskSignal(stats.sig, stats.DaysInSig)

            If qdMasterSignals IsNot Nothing Then
                ' The master signals parameter is named "par" plus the strategy name. A reset
                ' writes null to it.
                qdMasterSignals.Parameters("par" & sStrategy).Value = IIf(bReset, DBNull.Value, nSSIG)
            End If

            qdStats = goProfile.Get_SignalStatQuery(sStrategy, nPeriodicity, nCompression, bDSS)
            If qdStats Is Nothing Then
                Exit Sub
            End If

            ' nStep is first set only after qdStats is known to exist, so the error handler logs
            ' the query and its parameters only when there is one. A failure before this point
            ' logs just the label 0.
            nStep = 1

            ' Set the signal record.
            If stats.sig <> 0 Then
                ' Previously Known as 0, now used as special sig to indicate NO Action.
                If nSSIG <> -10 Then
                    qdStats.Parameters("parSTRATEGY").Value = stats.sStrategy
                Else
                    qdStats.Parameters("parSTRATEGY").Value = ""
                End If
            Else
                qdStats.Parameters("parSTRATEGY").Value = ""
            End If

            nStep = 2

            ' With bReset every value is written as null, which clears the row's statistics.
            qdStats.Parameters("parSIGTYPE").Value = IIf(bReset, DBNull.Value, stats.SigType)
            If nSSIG <> -10 Then
                qdStats.Parameters("parADV").Value = IIf(bReset, DBNull.Value, stats.adv)
                qdStats.Parameters("parBARS").Value = IIf(bReset, DBNull.Value, stats.DaysInSig)
            Else
                ' A no-action signal always leaves advisor and bar count null, even when not
                ' resetting.
                qdStats.Parameters("parADV").Value = DBNull.Value
                qdStats.Parameters("parBARS").Value = DBNull.Value
            End If
            qdStats.Parameters("parSIG").Value = IIf(bReset, DBNull.Value, nSSIG)

            nStep = 3

            qdStats.Parameters("parBTHR").Value = IIf(bReset, DBNull.Value, stats.bthr)
            qdStats.Parameters("parBTAPR").Value = IIf(bReset, DBNull.Value, ConvertSingleToInteger(stats.btapr))
            qdStats.Parameters("parBTPROFPCT").Value = IIf(bReset, DBNull.Value, ConvertSingleToInteger(stats.btnp))
            qdStats.Parameters("parBTNL").Value = IIf(bReset, DBNull.Value, stats.btnl)
            qdStats.Parameters("parBTNS").Value = IIf(bReset, DBNull.Value, stats.btns)
            qdStats.Parameters("parBTNT").Value = IIf(bReset, DBNull.Value, stats.btnt)
            qdStats.Parameters("parBTPL").Value = IIf(bReset, DBNull.Value, stats.btpl)
            qdStats.Parameters("parBTPS").Value = IIf(bReset, DBNull.Value, stats.btps)
            qdStats.Parameters("parBTPT").Value = IIf(bReset, DBNull.Value, stats.btpt)
            qdStats.Parameters("parBTZS").Value = IIf(bReset, DBNull.Value, stats.btzs)
            qdStats.Parameters("parBTTDAYS").Value = IIf(bReset, DBNull.Value, stats.bttdays)

            nStep = 4

            qdStats.Parameters("parFTHR").Value = IIf(bReset, DBNull.Value, stats.fthr)
            qdStats.Parameters("parFTAPR").Value = IIf(bReset, DBNull.Value, ConvertSingleToInteger(stats.ftapr))
            qdStats.Parameters("parFTPROFPCT").Value = IIf(bReset, DBNull.Value, ConvertSingleToInteger(stats.ftnp))
            qdStats.Parameters("parFTNL").Value = IIf(bReset, DBNull.Value, stats.ftnl)
            qdStats.Parameters("parFTNS").Value = IIf(bReset, DBNull.Value, stats.ftns)
            qdStats.Parameters("parFTNT").Value = IIf(bReset, DBNull.Value, stats.ftnt)
            qdStats.Parameters("parFTPL").Value = IIf(bReset, DBNull.Value, stats.ftpl)
            qdStats.Parameters("parFTPS").Value = IIf(bReset, DBNull.Value, stats.ftps)
            qdStats.Parameters("parFTPT").Value = IIf(bReset, DBNull.Value, stats.ftpt)
            qdStats.Parameters("parFTZS").Value = IIf(bReset, DBNull.Value, stats.ftzs)
            qdStats.Parameters("parFTTDAYS").Value = IIf(bReset, DBNull.Value, stats.fttdays)

            nStep = 5

            qdStats.Parameters("parADVISORCUTOFF").Value = IIf(bReset, DBNull.Value, stats.nAdvCutoff)
            qdStats.Parameters("parATR").Value = IIf(bReset, DBNull.Value, stats.fATR)
            qdStats.Parameters("parBPY").Value = IIf(bReset, DBNull.Value, stats.BarsPerYear)

            ' DSS and non-DSS stat queries take different parameters. Fulcrum, group signal and
            ' pattern fields belong only to the non-DSS query, and the rank only to the DSS query.
            If Not bDSS Then
                qdStats.Parameters("parFULCRUM").Value = IIf(bReset, DBNull.Value, stats.Fulcrum)
                If bGroupStats Then
                    qdStats.Parameters("parGSIG").Value = IIf(bReset, DBNull.Value, MaskSignal(stats.lGSig, stats.DaysInSig))
                Else
                    ' Without group statistics the group signal repeats this symbol's own masked
                    ' signal.
                    qdStats.Parameters("parGSIG").Value = IIf(bReset, DBNull.Value, nSSIG)
                End If

                qdStats.Parameters("parGSigCount").Value = IIf(bReset, DBNull.Value, stats.fGSigCount)

                nStep = 6

                Dim ePatternPower As enuPatternPower
                ePatternPower = goToolBars.TB.PatternPower

                ' With no pattern info, as in every reset, the pattern fields get empty names, no
                ' strength and no direction.
                If oPatternInfo Is Nothing Then
                    qdStats.Parameters("parPAT").Value = ""
                    qdStats.Parameters("parPNAME").Value = ""
                    qdStats.Parameters("parSTR").Value = enuPatternPower.enuPatternPowerOff
                    qdStats.Parameters("parPD").Value = enuPatternDirection.enuNone
                Else
                    qdStats.Parameters("parPAT").Value = oPatternInfo.FinalShortName(ePatternPower)
                    qdStats.Parameters("parPNAME").Value = oPatternInfo.FinalPattern(ePatternPower)
                    qdStats.Parameters("parSTR").Value = oPatternInfo.FinalStrength(ePatternPower)
                    qdStats.Parameters("parPD").Value = oPatternInfo.FinalDirection(ePatternPower)
                End If
                qdStats.Parameters("parPBars").Value = 0
            Else
                ' A rank of zero is stored as null.
                qdStats.Parameters("parDSSRANK").Value = IIf(bReset OrElse stats.DSSRank = 0, DBNull.Value, stats.DSSRank)
            End If

            nStep = 7

            ' Set rank information.
            nDate = Now()
            qdStats.Parameters("parSIGRUNDATE").Value = nDate
            qdStats.Parameters("parSYMBOL").Value = msSymbol
            qdStats.Parameters("parCOUNTRY").Value = msCountry
            qdStats.Parameters("parEXCHANGE").Value = msExchange
            qdStats.Parameters("parSYMBOLTYPE").Value = mnSymbolType

            nStep = 8
            ' dbFailOnError makes DAO raise an error on failure instead of quietly skipping the
            ' write.
            qdStats.Execute(RecordsetOptionEnum.dbFailOnError)

            ' Don't sore to the backtest file; we'll do this in 
            ' a batch operation at AnalysisFinished in COTProcess.

            If bAllStrategies Then

                nStep = 9
                ' Update PC.
                k = PCRecord(nPeriodicity, nCompression, False)
                ' A negative index means no record for this timeframe, and then the stored signals
                ' stay untouched.
                If k >= 0 Then
                    With matPCS(k)
                        ' The signal does not change on each run.  Therefore the previous signal may
                        ' be assumed to be equal to the current signal and only updated when the
                        ' current signal itself changes.
                        .nPreviousSignal = .nCurrentSignal
                        ' The current signal, however, will change with dates, etc.
                        .nCurrentSignal = nSSIG
                    End With
                End If

                goOTProcessCallback.frmFocusListUpdateSymbolFilter(msSymbol, msCountry, msExchange, mnSymbolType)
                goOTProcessCallback.frmFocusListDateOfSignals(nDate)
            End If

            goOTProcessCallback.frmFocusListUpdateTimeframeSignals()

        Catch ex As Exception

            Log("SetFieldsForSignals Label: " & nStep)
            If nStep > 0 Then
                Log(qdStats.SQL)
                Log("NumParam: " & qdStats.Parameters.Count)
                For z As Integer = 0 To qdStats.Parameters.Count - 1
                    Log("Param " & z & ": " & qdStats.Parameters(z).Name & "; " & qdStats.Parameters(z).Type & "; " & IIf(qdStats.Parameters(z).Value Is Nothing, "[NOTHING]", IIf(qdStats.Parameters(z).Value Is DBNull.Value, "[NULL]", qdStats.Parameters(z).Value)).ToString & "; " & qdStats.Parameters(z).Direction.ToString)
                Next
            End If

            ' The error is rethrown wrapped in CException after logging, so callers still see the
            ' failure.
            Throw New CException(Err.Number, ex.Message, ex)

        End Try

    End Sub


    ' Reset the stats for the focus lists.
    Private Sub ResetFields(ByVal bDSS As Boolean)

        ' For all periodicities.
        Dim sStrategies() As String = Nothing
        Dim nNumStrategies As Integer
        Dim k, z As Integer

        ' A reset runs for the empty strategy, "All Strategies" and every named strategy, skipping
        ' server strategies. The empty-strategy pass is skipped when the best strategy is a server
        ' strategy.
        nNumStrategies = goVote.GetStrategyNames(sStrategies)

        ' A default TSTATS is passed with bReset True, so its values are nulled out. Its zero
        ' signal also makes the strategy name empty.
        Dim stats As New TSTATS

        For k = 0 To goVote.NumPeriods - 1
            With goVote.Period(k)
                If Not goStrategyRunnerManager.IsServerStrategy(goVote.BestStrategy) Then
                    SetFieldsForSignals("", .Periodicity, .Compression, bDSS, True, False, stats, Nothing, Nothing)
                End If
                SetFieldsForSignals("All Strategies", .Periodicity, .Compression, bDSS, True, False, stats, Nothing, Nothing)
                For z = 0 To nNumStrategies - 1
                    If Not goStrategyRunnerManager.IsServerStrategy(sStrategies(z)) Then
                        SetFieldsForSignals(sStrategies(z), .Periodicity, .Compression, bDSS, True, False, stats, Nothing, Nothing)
                    End If
                Next z
            End With
        Next k

        ' Reset PC (1 bar reset).
        For k = 0 To mnPCCount - 1
            ' Each record gets default stats and fresh collections, so nothing from the previous
            ' run carries over.
            matPCS(k).stats = stats
            matPCS(k).colStats = New SortedList(Of String, TSTATS)
            matPCS(k).colSetupData = New SortedList(Of String, CSetupData)(3)
            matPCS(k).colDynamicTrendData = New SortedList(Of String, CDynamicTrendData)(0)
        Next k

    End Sub

#End Region

#Region " Interface Functions and Properties "

    '$Description: Returns the previous signal for the specified periodicity and compression for the current symbol.
    '$Arguments: [in] The periodicity for which the previous signal is to be retrieved.  [in] The compression associated with this previous signal.
    '$Returns: The previous signal.
    '$Date: 20020101
    '$Revision History: 
    '   060130  Added error handling
    Public Function PreviousSignal( _
                        ByVal nPeriodicity As enuPeriodicity, _
                        ByVal nCompression As Short _
                        ) As Integer Implements IAnalyze.PreviousSignal

        ' Returns 0 when there is no record for the timeframe or when a caught exception occurs.
        ' Exceptions the filter does not accept propagate to the caller.
        Dim nNum As Integer = Nothing

        Const cMETHOD As String = "PreviousSignal"

        Dim sNativeStack As String = String.Empty
        Try
            Dim k As Integer = PCRecord(nPeriodicity, nCompression, False)
            If k >= 0 Then
                nNum = matPCS(k).nPreviousSignal
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeStack, False)
        End Try

        Return nNum
    End Function

    '$Description: Returns the current signal for the specified periodicity and compression for the current symbol.
    '$Arguments: [in] The periodicity for which the current signal is to be retrieved.  [in] The compression associated with this current signal.
    '$Returns: The current signal.
    '$Date: 20020101
    '$Revision History: 
    '   060130  Added error handling
    Public Function CurrentSignal( _
                                ByVal nPeriodicity As enuPeriodicity, _
                                ByVal nCompression As Short _
                                ) As Integer

        ' Returns 0 when there is no record for the timeframe or when a caught exception occurs.
        Dim nNum As Integer = Nothing

        Const cMETHOD As String = "CurrentSignal"

        Dim sNativeStack As String = String.Empty
        Try
            Dim k As Integer = PCRecord(nPeriodicity, nCompression, False)
            If k >= 0 Then
                nNum = matPCS(k).nCurrentSignal
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeStack, False)
        End Try

        Return nNum
    End Function

#End Region

#Region " Event Functions "

    '$Description: Updates any subscribed analysis objects when a change in data is made.
    '$Arguments: [in] The data object.  [in] The message sent by the data object.
    '$Date: 20020101
    Private Sub OnNotifyChange( _
                            ByVal oData As CRTData, _
                            ByVal nMessage As enuDataChangedType, _
                            ByVal nPeriodicity As enuPeriodicity, _
                            ByVal nCompression As Short _
                            )

        Dim oAnalysis As CAnalyze

        ' Avoid re-entrancy problems.
        Static bDoNotReenter As Boolean

        Select Case nMessage

            ' Cursor level and parameter string changes need no new analysis.
            Case enuDataChangedType.eCursorLevelUpdate

            Case enuDataChangedType.eParamStringUpdate

            Case enuDataChangedType.eSignalStatsUpdate

                If bDoNotReenter Then Exit Sub
                bDoNotReenter = True

                oAnalysis = Me

                Try
                    oAnalysis.RunAnalysis(False, False, enuNeuralNetworkPass.enuAnalyze, True)
                Finally
                    ' Cleared in Finally so an exception in the analysis cannot leave further
                    ' updates blocked forever.
                    bDoNotReenter = False
                End Try
            Case enuDataChangedType.eIndicatorUpdate

                ' Indicator updates are ignored while lab mode is starting. This branch has no
                ' re-entrancy guard.
                If goGlobals.LabModeBegin Then Exit Sub

                oAnalysis = Me

                ' Since an important field may have changed in the data, such that old data
                ' no longer reflects the way the current data objects are behaving, we
                ' should perform an analysis of the pattern, strategy, etc.
                oAnalysis.RunAnalysis(False, False, enuNeuralNetworkPass.enuAnalyze, True)
            Case enuDataChangedType.eSymbolUpdate

                ' Re-initialize.
                Initialize()

                If goProfile.ProfileMode = enuProfileMode.enuTest Then

                    mdUpdatedBackTest = #1/1/1998#

                    ' Update the CRTData object if necessary. The need to
                    ' update is dependent upon whether we require to 
                    ' generate trades or not. This will be done in NeedToTest.

                    NeedToTest()
                End If

        End Select


    End Sub
#End Region

    '$Description: Notify any listeners that we are freeing our objects.
    Friend Sub NotifyFreeStorage()

        ' Listeners are notified on the thread that owns gfrmThreadSynch. The invoked call
        ' re-enters and takes the other branch, and Exit Sub keeps the work from running twice.
        If gfrmThreadSynch.InvokeRequired Then
            gfrmThreadSynch.Invoke(New DelegateThreadSynchSub(AddressOf NotifyFreeStorage), New Object() {})
            Exit Sub
        End If

        Dim oAnalyzeNotify As IOTAnalyzeNotify

        For Each oAnalyzeNotify In mcolNotify
            ' Empty collection entries are skipped.
            If Not oAnalyzeNotify Is Nothing Then
                ' Each listener gets both the normal and the DSS free-storage notification.
                oAnalyzeNotify.NotifyChange(Me, IOTAnalyzeNotify.enuAnalysisChangedType.eFreeStorage, enuPeriodicity.enuPeriodInvalid, 0)
                oAnalyzeNotify.NotifyChangeDSS(Me, IOTAnalyzeNotify.enuAnalysisChangedType.eFreeStorage, enuPeriodicity.enuPeriodInvalid, 0)
            End If
        Next

        ' With the count at zero, loops bounded by mnPCCount see no records until the array is
        ' rebuilt.
        ReDim matPCS(0)
        mnPCCount = 0

    End Sub

    '$Description: Clears objects in preparation for shutdown.
    '
    '$Arguments: None.
    '$Returns: Nothing.
    '$Date: 20060130 Added error handling
    Public Sub Destroy() Implements IAnalyze.Destroy
        Const cMETHOD As String = "Destroy"

        Dim sNativeStack As String = String.Empty
        Try

            ' Listeners are told about the freeing before the data object is released.
            NotifyFreeStorage()
            ReleaseDataObject()

            moIndicatorColObjects.Clear()
            ' Replacing the collection drops all listeners, so a later NotifyFreeStorage reaches
            ' no one.
            mcolNotify = New Collection

            mbInitialized = False

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeStack, False)
        End Try
    End Sub

    '$Description: Initialize the Analysis object so that different symbols may be analyzed in succession.
    '
    '$Arguments: None.
    '$Returns: Nothing.
    '$Date: 20030715
    Friend Sub InitForSymbol()

        ' Reuses the same reset as a symbol-change notification, so successive symbols start from
        ' identical state.
        Initialize()

    End Sub


End Class
