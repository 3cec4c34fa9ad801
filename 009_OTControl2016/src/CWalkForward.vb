Imports DrasaDex
Imports OTUtility2016
Imports OTProcess2016

' The running program's walk-forward engine behind CCTRLWalkForward (DrasaDex.modMain.goOTWalkForward, set at the
' program's start): profile, mode and to-do commands go through the program's command queue, bars come from its
' data server, and in the lab the market date walks forward a bar at a time with the focus list analysed up to it.
Public Class CWalkForward
    Implements IOTWalkForward

    ' The last analysis: each focus-list symbol's current signal per strategy ("symbol|strategy")
    Private Shared ReadOnly mcolSignals As New Dictionary(Of String, enuSignals)(StringComparer.OrdinalIgnoreCase)
    Private mdStartBalance As Double
    ' the lab paper broker's account that a lab session trades in
    Private Const LAB_ACCOUNT As String = "Lab Account"

    ' A command run through the program's queue at once
    Friend Shared Sub RunCommand(ByVal nCommand As enuCommandId, ByVal vParam As Object)
        goOTProcessCallback.CmdRequest(nCommand, vParam, enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
    End Sub

    ' A symbol's daily bars from the data server (a copy), up to dLast
    Friend Shared Function GetBars(ByVal t As tSymbol, ByVal dLast As Date) As CNSDPBase
        Dim oData As CRTData = goDataServer.GetReference(t.sSymbol, t.sCountry, t.sExchange, t.nSymbolType, Nothing)
        If oData Is Nothing Then Return Nothing
        Dim oDP As CNSDPBase = TryCast(oData.DP(enuPeriodicity.enuPeriodDaily, 1), CNSDPBase)
        Dim nRec As Integer = 0
        If oDP IsNot Nothing Then
            Do While nRec < oDP.NumRec AndAlso oDP.Date(nRec) <= dLast : nRec += 1 : Loop
            oDP = oDP.Copy(nRec)
        End If
        goDataServer.FreeReference(oData, Nothing)
        Return oDP
    End Function

    Private Shared Function FocusList() As tSymbol()
        Dim atSymbols() As tSymbol = {}
        If goProfile IsNot Nothing Then goProfile.GetProfileListSymbols("", atSymbols)
        Return atSymbols
    End Function

    ' The focus list analysed as of the market date: every loaded strategy votes on each symbol's bars up to it; the
    ' current and previous signals are kept for GetFLField and reported to the signal watch's subscribers.
    Friend Shared Sub Analyze()
        For Each t As tSymbol In FocusList()
            Dim oDP As CNSDPBase = GetBars(t, goGlobals.OT_Now)
            If oDP Is Nothing OrElse oDP.NumRec = 0 Then Continue For
            For n As Integer = 0 To goVote.NumStrategies - 1
                Dim sStrategy As String = goVote.Strategy(n)
                Dim oSignals As CSignalsBase = goVote.GetSignals(sStrategy, oDP, New OTIndi2016.CIndicatorLib)
                Dim nCount As Integer = If(oSignals Is Nothing, 0, oSignals.NumSignals)
                Dim nCurrent As enuSignals = If(nCount > 0, oSignals.Signal(nCount - 1).nSignal, enuSignals.enuSignalsNone)
                Dim nPrevious As enuSignals = If(nCount > 1, oSignals.Signal(nCount - 2).nSignal, enuSignals.enuSignalsNone)
                mcolSignals(t.sSymbol & "|" & sStrategy) = nCurrent
                CSignalWatch.NotifyVote(t, goProfile.Name, sStrategy, nCurrent, nPrevious)
            Next
        Next
    End Sub

    Public Sub OTStatus(ByRef bInitialized As Boolean, ByRef bExisting As Boolean) Implements IOTWalkForward.OTStatus
        bExisting = goGlobals IsNot Nothing
        bInitialized = bExisting AndAlso goGlobals.Mode <> enuMode.en_Init
    End Sub

    ' Exit is queued: the program's timer ends it after this call returns
    Public Sub CloseOT(ByVal nMethod As enumShutdownMethod) Implements IOTWalkForward.CloseOT
        goOTProcessCallback.CmdRequest(enuCommandId.enuExit, Nothing, enuProcessRequire.None)
    End Sub

    Public Function OTPath() As String Implements IOTWalkForward.OTPath
        Return AppPath()
    End Function

    Public Sub ProcessCommands() Implements IOTWalkForward.ProcessCommands
        goOTProcessCallback.ProcessCommands(True, True)
    End Sub

    Public Sub ChangeMode(ByVal nMode As enuMode) Implements IOTWalkForward.ChangeMode
        RunCommand(enuCommandId.enuModeChangeProgramatically, nMode)
    End Sub

    Public Sub CloseProfile() Implements IOTWalkForward.CloseProfile
        RunCommand(enuCommandId.enuCloseProfile, Nothing)
    End Sub

    Public Function OpenProfile(ByVal sProfileName As String) As Boolean Implements IOTWalkForward.OpenProfile
        RunCommand(enuCommandId.enuOpenProfile, sProfileName)
        Return String.Compare(ProfileName, sProfileName, True) = 0
    End Function

    ' File > Open asks in a modal file dialog, which has closed before a command runs: none is left open
    Public Sub CloseOpenProfileWindow() Implements IOTWalkForward.CloseOpenProfileWindow
    End Sub

    Public ReadOnly Property ProfileName() As String Implements IOTWalkForward.ProfileName
        Get
            Return If(goProfile Is Nothing, "", goProfile.Name)
        End Get
    End Property

    Public Function GetDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOTDP Implements IOTWalkForward.GetDP
        Return GetBars(New tSymbol With {.sSymbol = sSymbol, .sCountry = sCountry, .sExchange = sExchange, .nSymbolType = nSymbolType}, Date.MaxValue)
    End Function

    Public Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTWalkForward.GetDPEx
        Dim oData As CRTData = goDataServer.GetReference(sSymbol, sCountry, sExchange, nSymbolType, Nothing)
        Dim oDP As IOTDP = oData.DP(nPeriodicity, nCompression).Copy()
        goDataServer.FreeReference(oData, Nothing)
        Return oDP
    End Function

    Public Sub CloseAllCharts() Implements IOTWalkForward.CloseAllCharts
        For Each oChild As Form In CType(goGlobals.DotNetMainWindow, Form).MdiChildren
            oChild.Close()
        Next
    End Sub

    ' The to-do list: each ticked job is queued to the program (data reload for the download), the analysis of the focus
    ' list runs here; with bWaitForCompletion the queue is worked off before returning.
    Public Sub RunToDo(ByVal bUpdateCOT As Boolean, ByVal bUpdatePortfolio As Boolean, ByVal bConfirmOrders As Boolean, ByVal bDownloadData As Boolean, ByVal bRunLists As Boolean, ByVal bRecalcAllOmniScanLists As Boolean, ByVal bAnalyze As Boolean, ByVal bForceALL As Boolean, ByVal bAnalyzeCurrentListOnly As Boolean, ByVal bTrain As Boolean, ByVal bIncludeGroupComponents As Boolean, ByVal bRunPortfolioSimulation As Boolean, ByVal bWaitForCompletion As Boolean) Implements IOTWalkForward.RunToDo
        If bDownloadData Then goOTProcessCallback.CmdRequest(enuCommandId.enuReloadAllData, Nothing, enuProcessRequire.None)
        If bUpdatePortfolio Then goOTProcessCallback.CmdRequest(enuCommandId.enuUpdatePortfolio, Nothing, enuProcessRequire.None)
        If bRunLists OrElse bRecalcAllOmniScanLists Then goOTProcessCallback.CmdRequest(enuCommandId.enuRunDynamicScansAnalysis, bRecalcAllOmniScanLists, enuProcessRequire.None)
        If bTrain Then goOTProcessCallback.CmdRequest(enuCommandId.enuTrainNeuralNetwork, Nothing, enuProcessRequire.None)
        If bRunPortfolioSimulation Then goOTProcessCallback.CmdRequest(enuCommandId.enuRunPortfolioSimulation, Nothing, enuProcessRequire.None)
        If bWaitForCompletion Then goOTProcessCallback.ProcessCommands(True, True)
        If bAnalyze Then Analyze()
        ' the program's analysis run: each focus-list symbol's analysis writes its strategies' signals into the focus lists
        If bAnalyze Then goOTProcessCallback.RunTestsAndSignals(False, True, Date.MinValue, Date.MinValue, 0, False, enuNeuralNetworkPass.enuAnalyze, bAnalyzeCurrentListOnly, True, False)
    End Sub

    ' The usual to-do: the data brought up to date, then the focus list analysed
    Public Sub RunToDoDefault(ByVal bWaitForCompletion As Boolean) Implements IOTWalkForward.RunToDoDefault
        RunToDo(False, False, False, True, False, False, True, False, False, False, False, False, bWaitForCompletion)
    End Sub

    Public ReadOnly Property ProfileDBPath() As String Implements IOTWalkForward.ProfileDBPath
        Get
            Return goProfile.ProfileDatabase
        End Get
    End Property

    Public ReadOnly Property FloatingBackTestPeriod() As Boolean Implements IOTWalkForward.FloatingBackTestPeriod
        Get
            Dim tSettings As TypeAnalyzeSettings
            goProfile.GetAnalyzeSettings(Nothing, goGlobals.MainPeriodicity, goGlobals.MainCompression, tSettings)
            Return tSettings.bFloatingBacktest
        End Get
    End Property

    ' The analysis reads every bar up to the market date: no data is cut to the test periods
    Public ReadOnly Property LimitDataToFTBTPeriod() As Boolean Implements IOTWalkForward.LimitDataToFTBTPeriod
        Get
            Return False
        End Get
    End Property

    ' The bars handed out are copies: no data reference is held
    Public Sub FreeDataReference() Implements IOTWalkForward.FreeDataReference
    End Sub

    Public Sub ReOpenProfile() Implements IOTWalkForward.ReOpenProfile
        Dim sProfile As String = ProfileName
        CloseProfile()
        OpenProfile(sProfile)
    End Sub

    Public Function GetDPMgr() As IOTDPMgr Implements IOTWalkForward.GetDPMgr
        Return New CDPMgr
    End Function

    ' A focus-list field of the last analysis: "Signal" (the strategy's current signal) or a bar field of the symbol's last bar
    Public Function GetFLField(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Integer, ByVal sField As String, ByVal bSymbols32 As Boolean) As Object Implements IOTWalkForward.GetFLField
        Dim nSignal As enuSignals
        If String.Compare(sField, "Signal", True) = 0 Then Return If(mcolSignals.TryGetValue(sSymbol & "|" & sStrategy, nSignal), nSignal, enuSignals.enuSignalsNone)
        Dim oDP As CNSDPBase = GetBars(New tSymbol With {.sSymbol = sSymbol, .sCountry = sCountry, .sExchange = sExchange, .nSymbolType = nSymbolType}, goGlobals.OT_Now)
        Return CallByName(oDP, sField, CallType.Get, oDP.NumRec - 1)
    End Function

    Public Sub ReloadAllData() Implements IOTWalkForward.ReloadAllData
        RunCommand(enuCommandId.enuReloadAllData, Nothing)
    End Sub

    Public Sub SetModeReal() Implements IOTWalkForward.SetModeReal
        goGlobals.LabModeBegin = False
        ChangeMode(enuMode.REAL_MODE)
    End Sub

    ' The lab: the market date fixed at dMarketdate, the focus list analysed as of it
    Public Sub SetModeLab(ByVal dMarketdate As Date, ByVal dStartBal As Double) Implements IOTWalkForward.SetModeLab
        ChangeMode(enuMode.LAB_MODE)
        mdStartBalance = dStartBal
        goBrokerManager.LabControl.StartLabSession(LAB_ACCOUNT, dMarketdate, dStartBal)
        goGlobals.LabMarketDate = dMarketdate
        goGlobals.LabModeBegin = True
        Analyze()
    End Sub

    ' One step of the walk forward: the lab's market date moves to the next bar and the focus list is analysed as of it
    Public Function AdvanceBar() As Date Implements IOTWalkForward.AdvanceBar
        goGlobals.LabMarketDate = CProfile.GetDefaultTP(goGlobals.MainPeriodicity, goGlobals.MainCompression).NextTradeDate(goGlobals.LabMarketDate)
        Analyze()
        Return goGlobals.LabMarketDate
    End Function

    ' Each focus-list symbol's signals of the strategy between the dates, a line each: symbol, date, signal
    Public Sub DumpTrades(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal sFile As String) Implements IOTWalkForward.DumpTrades
        Using oFile As New IO.StreamWriter(sFile)
            For Each t As tSymbol In FocusList()
                Dim oDP As CNSDPBase = GetBars(t, dEndDate)
                Dim oSignals As CSignalsBase = goVote.GetSignals(sStrategy, oDP, New OTIndi2016.CIndicatorLib)
                For i As Integer = 0 To If(oSignals Is Nothing, 0, oSignals.NumSignals) - 1
                    Dim dDate As Date = oDP.Date(oSignals.Signal(i).nRec)
                    If dDate >= dStartDate Then oFile.WriteLine(String.Join(",", t.sSymbol, dDate.ToString("MM/dd/yyyy"), oSignals.Signal(i).nSignal.ToString()))
                Next
            Next
        End Using
    End Sub

    ' A run of a strategy published to the strategy server: it must be one of the user's strategies there
    Public Function PublishStrategyStarted(ByVal sStrategy As String, ByRef sErrors As String) As Boolean Implements IOTWalkForward.PublishStrategyStarted
        If goStrategyRunnerManager IsNot Nothing AndAlso goStrategyRunnerManager.MyStrategyExists(sStrategy) Then Return True
        sErrors = "Strategy not on the strategy server: " & sStrategy
        Return False
    End Function

    Public Function PublishStrategyFinished(ByVal sStrategy As String, ByVal sClientErrors As String, ByRef sServerErrors As String) As Boolean Implements IOTWalkForward.PublishStrategyFinished
        Return PublishStrategyStarted(sStrategy, sServerErrors) AndAlso sClientErrors = ""
    End Function

End Class
