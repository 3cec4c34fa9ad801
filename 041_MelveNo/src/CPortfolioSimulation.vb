' Wraps a portfolio simulation window and its equity-curve calculation behind a COM-visible class.
' RunAnalysis, or RunAnalysisEx inside the assembly, reads equity parameters from the ini and sets
' the backtest and forward-test dates. It then builds one equity-curve calculation per simulation
' method and keeps the resulting CEquity in moEquity. Initialize creates the form as a child of
' the host window, passes it that equity object and the DSS flag, and returns the window handle,
' so the form only receives an equity object if an analysis has run first. Move, Size, Invalidate,
' DisplayOpenTrades and GetActiveChartTemplate forward to the form, and Hide tears it down.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports ZalneVo
Imports OTReportingEngine2016
Imports OTUtility2016
Imports OTVotingEngine2016

<ComClass("1822BE44-FCBC-4621-A15D-708D518B0B2E", "601BD9F1-98D7-4309-89C4-1722A9C29A3D")>
Public Class CPortfolioSimulation

    ''' <summary>
    ''' The single form instance; it is Nothing before Initialize and after Hide, which is how Hide
    ''' and GetActiveChartTemplate tell whether a window exists.
    ''' </summary>
    Private moFrm As frmPortfolioSimulation
    ''' <summary>
    ''' Set only at the end of RunAnalysisEx, so it holds the equity object from the latest
    ''' successful analysis and stays Nothing until one completes.
    ''' </summary>
    Private moEquity As CEquity

    ''' <summary>
    ''' Recorded by RunAnalysisEx and handed to the form with moEquity, so the form knows which
    ''' results database that equity object was built on.
    ''' </summary>
    Private mbCEquityUsesDSS As Boolean

    ''' <summary>
    ''' Builds and shows the form and returns its window handle; if an exception is caught, the
    ''' function returns its default value, a zero handle.
    ''' </summary>
    Public Function Initialize(sIniPath As String, sProfileName As String, ByRef asAccounts() As String, _
                               ByRef asStrategies() As String, ByRef asLists() As String, _
                               ByRef atSymbols() As tSymbol, ByRef aoPeriods() As CPeriod, _
                               oDPManager As IOTDPMgr, _
                               oSignalWatch As IOTSignalWatch, _
                               ByRef aoChart() As IOTGraph, ByRef anSettings() As Byte, _
                               omdiMain As INSGenericCallback, _
                               hWndmdiMain As IntPtr, _
                               nX As Integer, _
                               nY As Integer, _
                               nWidth As Integer, _
                               nHeight As Integer, _
                               bDebug As Boolean) As IntPtr
        'Date: 11.3.2016
        'Vers: 2016.3.1.0
        'Chng: Created function
        'Dscr: Initialize the Control

        Dim sError As String
        sError = String.Empty

        Try
            moFrm = New frmPortfolioSimulation()

            ' The form must become a child of the host window before Location is set, so that nX
            ' and nY apply to the host's client area.
            MakeChildWindow(moFrm, hWndmdiMain)
            ShowTitleBar(moFrm, False)
            moFrm.Location = New Point(nX, nY)
            moFrm.Size = New System.Drawing.Size(nWidth, nHeight)

            ' This runs before the form's Initialize so the form already has the equity object
            ' from the last analysis; without a prior RunAnalysis it receives Nothing and False.
            moFrm.SetEquity(moEquity, mbCEquityUsesDSS)
            moFrm.Initialize(sIniPath, sProfileName, atSymbols, asAccounts, asStrategies, asLists, aoPeriods, oDPManager, oSignalWatch, aoChart, anSettings, omdiMain, bDebug)
            moFrm.Show()

            Initialize = moFrm.Handle()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            ' Only exceptions that FilterNativeException accepts reach this logging; any others
            ' pass on to the caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' Same as RunAnalysisEx, but the per-method statistics are thrown away, so COM callers need
    ''' only the success flag.
    ''' </summary>
    Public Function RunAnalysis(sIniPath As String, sProfileName As String, oDPManager As IOTDPMgr, _
                                oSignalWatch As IOTSignalWatch, ByRef aoChart() As IOTGraph, _
                                ByRef aoPeriods() As CPeriod, ByRef anSettings() As Byte) As Boolean
        'Date: 2.7.2011
        'Vers: 1.7.3319.0
        'Chng: Created function
        'Dscr: Run the analysis

        Dim sError As String
        sError = String.Empty

        Try
            Dim stats() As CEquityStatistics
            stats = Nothing

            RunAnalysis = RunAnalysisEx(sIniPath, sProfileName, oDPManager, oSignalWatch, _
                            aoChart, aoPeriods, anSettings, stats)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' Has no Try block of its own, so its exceptions surface in RunAnalysis or in the internal
    ''' caller. A new CEquity is built on every call rather than reusing moEquity.
    ''' </summary>
    Friend Function RunAnalysisEx(sIniPath As String, _
                                sProfileName As String, _
                                oDPManager As IOTDPMgr, _
                                oSignalWatch As IOTSignalWatch, _
                                ByRef aoChart() As IOTGraph, _
                                ByRef aoPeriods() As CPeriod, _
                                ByRef anSettings() As Byte, _
                                ByRef aoStats() As CEquityStatistics) As Boolean
        'Date: 20.2.2016
        'Vers: 3.3.0.8
        'Chng: Now uses ISignalWatch instead of old SignalWatch class
        'prev: 3.1.0.9
        'Chng: Added ability to deal with different base periods
        'Dscr: Run the analysis, make a fresh CEquity object to avoid stale object errors

        Dim oP As CPeriod
        Dim oDP As CDP
        Dim oCalcs() As CCalculationsBase
        Dim oParameters As CEquityParameters
        Dim oSimMethod As CSimulationMethodBase
        Dim oDLI As DataTable
        Dim nItem As Integer
        Dim oDS As DataSet
        Dim oIni As CIni
        Dim oEquity As CEquity
        oDLI = New DataTable
        oDS = Nothing

        oIni = New CIni(sIniPath, "Ini")
        ' DSS is used only when it is both activated in the profile settings and requested by
        ' ProcessDSS; otherwise the standard results database is chosen.
        If goProfile.DSSSettings.DSSActivated Then
            mbCEquityUsesDSS = goProfile.ProcessDSS
        Else
            mbCEquityUsesDSS = False
        End If

        oEquity = New CEquity(IIf(mbCEquityUsesDSS, goDBResultsDSS, goDBResults))

        oParameters = oEquity.LoadEquityParameters(oIni, "EquityParameters", oDLI)
        oParameters.sProfile = sProfileName
        oIni.Dispose()

        ' If no entry in aoPeriods matches the parameters' periodicity and compression, the base
        ' period falls back to the analysis period itself.
        oP = GetPeriod(oParameters.nPeriodicity, oParameters.nCompression, aoPeriods)

        If Not oP Is Nothing Then
            oParameters.nBasePeriodicity = oP.BasePeriodicity
            oParameters.nBaseCompression = oP.BaseCompression
        Else
            oParameters.nBasePeriodicity = oParameters.nPeriodicity
            oParameters.nBaseCompression = oParameters.nCompression
        End If

        ' Both arrays get one slot per simulation method; with zero methods the bound is -1, which
        ' gives empty arrays and makes the loop below do nothing.
        ReDim aoStats(oEquity.SimulationMethods.Count - 1)
        ReDim oCalcs(oEquity.SimulationMethods.Count - 1)

        ' The chart array holds one entry per method plus an extra one at index Count, and that
        ' extra chart supplies the data at the base period. With 3 methods, aoChart must have at
        ' least 4 entries and aoChart(3) is used.
        oDP = CType(aoChart(oEquity.SimulationMethods.Count), INSChart).DPEx(oParameters.nBasePeriodicity, oParameters.nBaseCompression)

        SetTestBoundaries(oSignalWatch, oDP, oP, oParameters)

        ' This repeats the allocation above and replaces it with a fresh array of the same size.
        ReDim oCalcs(oEquity.SimulationMethods.Count - 1)
        For nItem = 0 To oEquity.SimulationMethods.Count - 1
            oSimMethod = oEquity.SimulationMethods.Item(nItem)
            ' Each calculation gets the method's index as its single parameter, so calculation n
            ' is tied to SimulationMethods(n). Its name and enabled state are copied onto the
            ' calculation.
            oCalcs(nItem) = oDP.GetDPCalculation(enuDPCalculationType.enuDPCalculationEquityCurve, enuTerm.enuTermNone, New Single() {nItem})
            oCalcs(nItem).StringValue(0) = oSimMethod.Name
            oCalcs(nItem).BooleanValue(0) = oSimMethod.Enabled
        Next

        ' The trade period is taken from the base-period data, and aoStats is filled by the equity
        ' calculation, one entry per method.
        RunAnalysisEx = oEquity.CalculateEquityCurve(oParameters, oDPManager, oDP.TradePeriodPC, _
                                oSignalWatch, oCalcs, Nothing, aoStats, False)

        ' This is stored only after CalculateEquityCurve returns without an exception, so a failed
        ' run leaves the previous equity object in place.
        moEquity = oEquity

    End Function

    Public Function NumSimulationMethods() As Integer
        Dim sError As String
        sError = String.Empty

        Try
            Dim oEquity As CEquity

            ' A throwaway CEquity is created only to count the methods; if an exception is caught,
            ' the result is 0.
            oEquity = New CEquity(goDBResults) 'this object does not need to use goDBResultsDSS

            NumSimulationMethods = oEquity.SimulationMethods.Count

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' The early exit makes repeated calls harmless. Setting the field to Nothing lets a later
    ''' Initialize build a new form.
    ''' </summary>
    Public Sub Hide()
        Dim sError As String
        sError = String.Empty

        Try
            If moFrm Is Nothing Then Exit Sub

            ' The window is hidden first, then the form's Terminate runs, and only then is it
            ' closed and disposed.
            moFrm.Hide()
            moFrm.Terminate()
            moFrm.Close()
            moFrm.Dispose()
            moFrm = Nothing

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    Public Function GetActiveChartTemplate() As CChartTemplate
        'Date: 21.5.2011
        'Vers: 1.6.3100.0
        'prev: 1.0.3028.0
        'Chng: Added Optimal options
        'Dscr: Create XML version of Performance chart template
        '       Used when launching sub applications for user chart viewing

        Dim sError As String
        sError = String.Empty

        Try
            ' Returns Nothing when no form exists, instead of raising an error.
            If moFrm Is Nothing Then
                GetActiveChartTemplate = Nothing
                Exit Function
            End If

            GetActiveChartTemplate = moFrm.GetActiveChartTemplate

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    Friend ReadOnly Property GetForm() As frmPortfolioSimulation
        Get
            Return moFrm
        End Get
    End Property

    ''' <summary>
    ''' Move, Size, Invalidate and DisplayOpenTrades expect Initialize to have created the form,
    ''' because they use moFrm directly.
    ''' </summary>
    Public Sub Move(nX As Integer, nY As Integer)
        Dim sError As String
        sError = String.Empty

        Try
            moFrm.Location = New Point(nX, nY)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    Public Sub Size(nWidth As Integer, nHeight As Integer)
        Dim sError As String
        sError = String.Empty

        Try
            moFrm.Size = New System.Drawing.Size(nWidth, nHeight)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    Public Sub Invalidate()
        Dim sError As String
        sError = String.Empty

        Try
            moFrm.InvalidatePicBox()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    Public Sub DisplayOpenTrades(dDate As Date)
        Dim sError As String
        sError = String.Empty

        Try
            moFrm.DisplayOpenTrades(dDate)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the backtest start and end dates and the forward-test end date into oParameters,
    ''' using the analyze settings for the base period.
    ''' </summary>
    Friend Shared Sub SetTestBoundaries(oSignalWatch As IOTSignalWatch, oDP As CNSDPBase, oPeriod As CPeriod, ByRef oParameters As CEquityParameters)
        'Date: 4.6.2011
        'Vers: 1.6.3122.0
        'Prev: 1.6.3084.0
        'Chng: Now uses CSignalWatch to use FT dates  in settings (removed functionality from here)
        'Dscr: Set the analysis dates based on the analysis fixed/floating period for BT/FT
        'Calls: DateBarsAfter 


        Dim oTradePeriodPC As INSTradePeriodPC
        Dim uAnalyzeSettings As TypeAnalyzeSettings
        uAnalyzeSettings = New TypeAnalyzeSettings()

        ' With no data object, the parameters keep whatever dates they already had.
        If oDP Is Nothing Then Exit Sub

        oSignalWatch.GetAnalyzeSettings(oParameters.nBasePeriodicity, _
                            oParameters.nBaseCompression, _
                            uAnalyzeSettings)

        ' Bars are counted on the base period when one was found, and otherwise on the analysis
        ' period.
        If Not oPeriod Is Nothing Then
            oTradePeriodPC = oDP.TradePeriod(oPeriod.BasePeriodicity, oPeriod.BaseCompression)
        Else
            oTradePeriodPC = oDP.TradePeriod(oParameters.nPeriodicity, oParameters.nCompression)
        End If

        If uAnalyzeSettings.bFloatingBacktest Then
            ' The start date is counted backwards from the end so that the end bar is part of the
            ' window. For example, nLenBT = 100 gives an offset of 0 - 99 = -99 bars from
            ' dBTEndDate.
            oParameters.dBTStartDate = oTradePeriodPC.DateBarsAfter(uAnalyzeSettings.dBTEndDate, (0 - (uAnalyzeSettings.nLenBT - 1)))
            oParameters.dBTEndDate = uAnalyzeSettings.dBTEndDate

            ' The forward test runs nLenFT bars past the backtest end. In this branch the floating
            ' forward-test flag is not consulted.
            oParameters.dFTEndDate = oTradePeriodPC.DateBarsAfter(oParameters.dBTEndDate, uAnalyzeSettings.nLenFT)
        Else
            oParameters.dBTStartDate = uAnalyzeSettings.dBTFixedStartDate
            oParameters.dBTEndDate = uAnalyzeSettings.dBTFixedEndDate
            ' A floating forward test ends at the current time; otherwise it ends on the fixed
            ' date from the settings.
            If uAnalyzeSettings.bFloatingForwadTest Then
                oParameters.dFTEndDate = Now
            Else
                oParameters.dFTEndDate = uAnalyzeSettings.dFTFixedEndDate
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first period whose periodicity and compression both match, or Nothing. Callers
    ''' treat Nothing as a sign to use the parameters' own period.
    ''' </summary>
    Friend Shared Function GetPeriod(nPeriodicity As enuPeriodicity, nCompression As Short, aoPeriods() As CPeriod) As CPeriod
        'Date: 2.7.2011
        'Vers: 1.7.3319.0
        'Prev: 1.6.0.0
        'Chng: Converted to VB.Net
        'Dscr: Given the periodicty and compression, return the correct period


        Dim oPeriod As CPeriod

        ' A Nothing or empty array is handled here and returns Nothing instead of raising an
        ' error.
        If aoPeriods Is Nothing OrElse aoPeriods.Length <= 0 Then
            Return Nothing
        End If

        For Each oPeriod In aoPeriods
            If oPeriod.Periodicity = nPeriodicity AndAlso oPeriod.Compression = nCompression Then
                'got one - return it
                Return oPeriod
            End If
        Next

        'didn't find it
        Return Nothing

    End Function

End Class
