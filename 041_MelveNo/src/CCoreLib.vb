Option Strict Off
Option Explicit On

Imports OTUtility2016
Imports OTToolbars2016

' The program's command processor (CCoreLib in modGUIDs) behind goOTProcessCallback: mdiMain and the
' libraries queue commands with CmdRequest, mdiMain's timers run them through ProcessCommands.
' Members whose part is not in the build yet do nothing until it lands.
Public Class CCoreLib
    Implements IOTProcessCallback
    Implements INSGenericCallback

    Private ReadOnly moMain As mdiMain
    Private ReadOnly moQueue As New Queue(Of Object())
    Private mbFLVisible As Boolean

    Public Sub New(ByVal oMain As mdiMain)
        moMain = oMain
    End Sub

    Private Sub RunCommand(ByVal nCommand As enuCommandId, ByVal vParam As Object)
        Select Case nCommand
            Case enuCommandId.enuExit
                ' The shutdown path: status bar, chart controls, window place and chart book saved, then exit
                moMain.SaveStatusBarConfig()
                moMain.ChartControlsSave()
                moMain.SaveFormPosition()
                ' The chart book is saved into its profile (none after File > Delete of the open profile)
                If goProfile IsNot Nothing Then goChartBook.SaveBook()
                moMain.CloseVB6()
                Application.Exit()
            Case enuCommandId.enuModeChange, enuCommandId.enuModeChangeProgramatically
                ' Lab picked by the user (menu, mode bar) asks for its session first; the walk-forward engine's lab start
                ' changes the mode programmatically and asks nothing
                If nCommand = enuCommandId.enuModeChange AndAlso CType(vParam, enuMode) = enuMode.LAB_MODE Then StartLab() : Exit Sub
                ' Real picked after a lab session ends it through the walk-forward engine (the lab date cleared), the charts drawn up to their latest bars
                If nCommand = enuCommandId.enuModeChange AndAlso CType(vParam, enuMode) = enuMode.REAL_MODE AndAlso goGlobals.LabModeBegin Then
                    DrasaDex.modMain.goOTWalkForward.SetModeReal()
                    ChartsToDate(Date.MaxValue)
                    Exit Sub
                End If
                ' The operating mode: menus checked, toolbars of that mode shown
                goGlobals.Mode = CType(vParam, enuMode)
                moMain.SetMenuCheckBoxes(goGlobals.Mode)
                goToolBars.Mode = goGlobals.Mode
                ' The Date Advance toolbar's date box and button serve the lab
                goToolBars.TB.AdvanceDateEnable(goGlobals.Mode = enuMode.LAB_MODE)
                If goGlobals.Mode = enuMode.HOT_STRATEGY_FINDER_MODE Then ShowHotStrategyFinder()
                ' Auto mode: the timer window counts down to its event; it closes when another mode is picked
                If goGlobals.Mode = enuMode.AUTO_MODE AndAlso mfrmAutoTimer Is Nothing Then mfrmAutoTimer = New frmAutoTimer : mfrmAutoTimer.ShowForm() : SetAutoModeTarget() : mfrmAutoTimer.EnableTimer(True)
                If goGlobals.Mode <> enuMode.AUTO_MODE AndAlso mfrmAutoTimer IsNot Nothing Then mfrmAutoTimer.CloseForm()
                ' Simulation mode: the portfolio simulation over the client area, on the open profile's symbols, strategies and data periods
                If goSimulation IsNot Nothing Then goSimulation.Hide() : goSimulation = Nothing
                If goGlobals.Mode = enuMode.SIMULATION_MODE AndAlso goProfile IsNot Nothing AndAlso goVote.NumPeriods > 0 Then
                    Dim atSymbols() As tSymbol = Nothing
                    goProfile.GetProfileListSymbols("", atSymbols)
                    goSimulation = New CPortfolioSimulation
                    goSimulation.Initialize(goProfile.ProfileDatabase, goProfile.Name, New String() {}, Enumerable.Range(0, goVote.NumStrategies).Select(Function(i) goVote.Strategy(i)).ToArray(), If(goGlobals.goOmniScans.GetOmniScansLists(False), New List(Of IOmniScansList)).Select(Function(o) o.Name).ToArray(), atSymbols,
                        Enumerable.Range(0, goVote.NumPeriods).Select(Function(i) goVote.Period(i)).ToArray(), ZalneVo.modNSDataMain.goDPMgr, New OTControl2016.CCTRLSignalWatch, Enumerable.Range(0, goSimulation.NumSimulationMethods() + 1).Select(Function(n) ProfileChart()).ToArray(), Nothing, Nothing, moMain.Handle,
                        CInt(goToolBars.ClientAreaLeft), CInt(goToolBars.ClientAreaTop), CInt(goToolBars.ClientAreaRight - goToolBars.ClientAreaLeft), CInt(goToolBars.ClientAreaBottom - goToolBars.ClientAreaTop), False)
                    moMain.tmrSimulationModeInterval = 250 : moMain.tmrSimulationModeEnabled = True
                End If
            Case enuCommandId.enuReloadAllData, enuCommandId.enuMenuReloadData
                goChartBook.ReLoad(True, "")
            Case enuCommandId.enuCloseProfile
                CloseProfile()
            Case enuCommandId.enuOpenProfile, enuCommandId.enuSelectProfile
                ' File > Open asks for the profile (no name given); a recent-profile item names it
                Dim sProfile As String = If(TypeOf vParam Is String, CStr(vParam), AskProfileToOpen())
                If sProfile <> "" Then OpenProfile(sProfile)
            Case enuCommandId.enuNewProfile
                ' File > New asks the name and mode (frmProfileNew); a name given makes an end-of-day profile
                Dim sName As String = TryCast(vParam, String), nMode As enuProfileMode = enuProfileMode.enuEOD
                If sName IsNot Nothing OrElse New frmProfileNew().GetNewProfile(sName, nMode) Then NewProfile(sName, nMode)
            Case enuCommandId.enuProfile_EditStrategy
                ' Edit > Trading Strategy (True: the strategies) and View > To Do List (False: the to-do page)
                If goProfile IsNot Nothing Then Call New frmToDoList().ShowToDo(CBool(vParam))
            ' The toolbars' and the To Do list's commands, each handed on to what does its job (File > Print Reports and
            ' Edit > Data Settings have nothing to go to: no report or data settings window is in the files)
            Case enuCommandId.enuViewTODOList
                RunCommand(enuCommandId.enuProfile_EditStrategy, False)
            Case enuCommandId.enuEditEliteTraderSettings
                goBrokerManager.EditEliteTraderSettings()
            Case enuCommandId.enuUpdateAllSessions
                goGlobals.AllSessions = CBool(vParam)
                goChartBook.ReLoad(True, "")
            Case enuCommandId.enuRunPortfolioSimulation
                RunPortfolioSimulation()
            Case enuCommandId.enuTrainNeuralNetwork
                RunTestsAndSignals(False, True, Date.MinValue, Date.MinValue, 0, False, enuNeuralNetworkPass.enuTrain, False, True, False)
            Case enuCommandId.enuImportSymbols
                ImportProfile()
            Case enuCommandId.enuViewPatternSettings
                OTPatternEngine2016.modMain.goPatternTool.LoadPatternManager(DrasaDex.modMain.goOTWalkForward, New OTControl2016.CCTRLSignalWatch)
            Case enuCommandId.enuCopyProfile
                CopyProfile(InputBox(TL("Name of the copy:"), TL("Copy Profile")))
            Case enuCommandId.enuFL_SetQuickChart
                QuickChart(CStr(vParam))
            Case enuCommandId.enuFL_EditSymbols
                AddSymbols(CStr(vParam))
            Case enuCommandId.enuFL_RemoveSymbols
                RemoveSymbols(CType(vParam, String()))
            Case enuCommandId.enuFL_DeleteData
                DeleteSymbolsData(CType(vParam, String()))
            Case enuCommandId.enuUpdatePortfolio
                goBrokerManager.UpdatePortfolio()
            Case enuCommandId.enuRunDynamicScansAnalysis
                OTProcess2016.modMain.goOmniScans.UpdateLists(enuSymbolType.enuSymbolTypeStock, True, True, Not CBool(vParam))
            Case enuCommandId.enuMDI_ViewBrokerageSettings
                goBrokerManager.EditSettings()
        End Select
    End Sub

    ' Mode > Lab: a lab session under way goes on (frmLabModeContinue), else a new one starts at the date and with the
    ' balance asked (frmLabmodeBegin) through the walk-forward engine's lab start, the charts drawn up to that date.
    ' Cancel keeps the mode as it was.
    Private Sub StartLab()
        Dim bContinue As Boolean, dDate As Date = goGlobals.OT_Now().Date, dBalance As Double = 100000
        If goGlobals.LabModeBegin AndAlso Not New frmLabModeContinue().ContinueSession(bContinue) Then Exit Sub
        If bContinue Then
            RunCommand(enuCommandId.enuModeChangeProgramatically, enuMode.LAB_MODE)
        ElseIf New frmLabmodeBegin().GetLabmodeOptions(dDate, dBalance) Then
            DrasaDex.modMain.goOTWalkForward.SetModeLab(dDate, dBalance)
            goToolBars.TB.AdvanceDateSetDate(Format(dDate, "MM/dd/yyyy"))
            ChartsToDate(dDate)
        End If
    End Sub

    ' The chart windows drawn up to dDate (Date.MaxValue: their latest bars), the Chart Date toolbar showing the active one's date
    Friend Shared Sub ChartsToDate(ByVal dDate As Date)
        For Each frm As frmChart In gmdiMain.MdiChildren.OfType(Of frmChart)() : frm.ChartDate = dDate : Next
        goOTProcessCallback.UpdateChartDate()
    End Sub

    ' Strategy Finder mode: the hot strategy finder over the open profile, its curves on a chart of their own (over the
    ' trade days of the profile's first period) in the main window
    Private moHotStrategyFinder As CHotStrategyFinder
    Private Sub ShowHotStrategyFinder()
        If goProfile Is Nothing OrElse goVote.NumPeriods = 0 Then Exit Sub
        Dim oChart As IOTGraph = ProfileChart(), anSettings() As Byte = Nothing, hWnd As IntPtr
        moHotStrategyFinder = New CHotStrategyFinder
        moHotStrategyFinder.Initialize(ProfilesFolder(), goProfile.Name, New OTControl2016.CCTRLSignalWatch, New CUtility, oChart, anSettings, Me, moMain.Handle, 0, 0, moMain.ClientSize.Width, moMain.ClientSize.Height, hWnd)
    End Sub

    ' A chart of the finder's or the simulation's own, over the trade days of the profile's first period
    Private Function ProfileChart() As IOTGraph
        Dim oChart As IOTGraph = New ctlChart().Chart
        Dim oDP As New OTVotingEngine2016.CDP, oPeriod As CPeriod = goVote.Period(0)
        oDP.Initialize(goProfile.Name, "", "", goProfile.SymbolTypeEnum, 0.01, oPeriod, goTradePeriodMgr.DefaultTP(oPeriod.BasePeriodicity, oPeriod.BaseCompression), Nothing, Nothing, Nothing)
        CType(oChart, CChart).SetData(oDP)
        Return oChart
    End Function

    ' The To Do list's portfolio simulation on the open profile, as Simulation mode's Run Analysis runs it: in its window
    ' when shown, else on the profile's portfolio settings, the results kept for that window
    Private Sub RunPortfolioSimulation()
        If goSimulation IsNot Nothing Then goSimulation.GetForm.RunAnalysis(True, True) : Exit Sub
        If goProfile Is Nothing OrElse goVote.NumPeriods = 0 Then Exit Sub
        Dim oSimulation As New CPortfolioSimulation
        oSimulation.RunAnalysis(goProfile.ProfileDatabase, goProfile.Name, ZalneVo.modNSDataMain.goDPMgr, New OTControl2016.CCTRLSignalWatch, Enumerable.Range(0, oSimulation.NumSimulationMethods() + 1).Select(Function(n) ProfileChart()).ToArray(),
            Enumerable.Range(0, goVote.NumPeriods).Select(Function(i) goVote.Period(i)).ToArray(), Nothing)
    End Sub

    ' The finder's results changed: its summary picture is drawn again
    Public Sub MyCallback(ByVal nID As Integer) Implements INSGenericCallback.MyCallback
        If moHotStrategyFinder IsNot Nothing Then moHotStrategyFinder.Invalidate()
    End Sub

    Private Shared Function ProfilesFolder() As String
        Return AppPath() & "\PROFILES"
    End Function

    ' The profiles (AppPath\PROFILES\<name>.otp) offered to File > Open (and Delete)
    Private Function AskProfileToOpen(Optional ByVal sTitle As String = "Open Profile") As String
        IO.Directory.CreateDirectory(ProfilesFolder())
        Using dlg As New OpenFileDialog
            dlg.Title = TL(sTitle)
            dlg.InitialDirectory = ProfilesFolder()
            dlg.Filter = TL("Profiles") & " (*.otp)|*.otp"
            If dlg.ShowDialog(moMain) <> DialogResult.OK Then Return ""
            Return IO.Path.GetFileNameWithoutExtension(dlg.FileName)
        End Using
    End Function

    ' The current profile's charts saved and closed, its database let go
    Private Sub CloseProfile()
        If goProfile Is Nothing Then Exit Sub
        goChartBook.SaveBook()
        goChartBook.CloseCharts()
        If goGlobals.gdbProfile IsNot Nothing Then goGlobals.gdbProfile.Close()
        goGlobals.gdbProfile = Nothing
        If goProfileIni IsNot Nothing Then goProfileIni.Dispose()
        goProfileIni = Nothing
        goProfile.Dispose()
        goProfile = Nothing : goWorld = Nothing
        moMain.Redraw()
        FLRefresh()
    End Sub

    ' Makes sName (AppPath\PROFILES\<name>.otp) the program's profile: its database and results, strategies, chart book, focus list and recent-profile menu
    Public Function OpenProfile(ByVal sName As String) As Boolean
        If Not IO.File.Exists(ProfilesFolder() & "\" & sName & ".otp") Then
            MsgBox(TL("The profile '%1' does not exist.", sName), MsgBoxStyle.Exclamation)
            Return False
        End If
        CloseProfile()
        goProfile = New CProfile With {.Name = sName}
        goWorld = goProfile
        goProfileIni = New CIni(goProfile.ProfileDatabase, "INI")
        goGlobals.gdbProfile = goDBEngine().OpenDatabase(goProfile.ProfileDatabase)
        goGlobals.goOmniScans.Initialize(goProfile.ProfileDatabase, enuSymbolType.enuSymbolTypeStock, False)
        Call New CUtility().InitializeResults(sName)
        goVote.LoadStrategies(goProfile.ProfileDatabase, goProfile.ProfileMode, Nothing, False)
        ' The profile's data periods (its PeriodSettings table; end-of-day bars where it keeps none), the first the charts' main one
        goVote.ClearPeriods()
        LoadDataPeriods()
        If goVote.NumPeriods = 0 Then goVote.AddPeriod(New CPeriod(enuPeriodicity.enuPeriodDaily, 1, enuPeriodicity.enuPeriodDaily, 1, String.Empty))
        goGlobals.MainPeriodicity = goVote.Period(0).Periodicity : goGlobals.MainCompression = goVote.Period(0).Compression
        ProfileToolbarsInitialize()
        moMain.AddNewProfileSelection()
        moMain.SetProfileMenuSelections()
        moMain.Redraw()
        goChartBook.LoadBook(True, "")
        FLRefresh()
        Return True
    End Function

    ' The Periodicity and Strategies toolbars list the open profile's data periods (the charts' main one chosen) and its
    ' strategies (the best one chosen); filled when the profile opens and when they change
    Public Shared Sub ProfileToolbarsInitialize()
        Dim asStrategies() As String = Nothing
        goVote.GetStrategyNames(asStrategies)
        goToolBars.TB.PeriodicityFillPeriodNameComboBox(CType(goVote, OTVotingEngine2016.CStrategyManager), goGlobals.MainPeriodicity, goGlobals.MainCompression, goProfile.ProfileMode = enuProfileMode.enuEOD)
        goToolBars.TB.StrategiesInitialize(asStrategies, goVote.BestStrategy, True)
    End Sub

    ' A focus list's columns: the symbol's key, then what the analysis writes into its row (CAnalyze.SetFieldsForSignals: the statistics
    ' CProfile.GetUpdateStatsSQL updates, typed as its CreateDefaultParameters declares them; Tag, Setup and ProfitView)
    Private Const FL_COLUMNS As String = "[Symbol] TEXT(20), [Country] TEXT(50), [ExchangeName] TEXT(50), [Type] LONG, [Tag] LONG, [Setup] MEMO, [ProfitView] MEMO, " &
        "[SIG] LONG, [ADV] LONG, [BARS] LONG, [ATR] FLOAT, [BPY] LONG, [SIGTYPE] LONG, [ADVISORCUTOFF] LONG, [STRATEGY] TEXT(255), [SigRunDate] DATETIME, " &
        "[BTHR] LONG, [BTAPR] LONG, [BTPROFPCT] LONG, [BTTDAYS] LONG, [BTNL] LONG, [BTNS] LONG, [BTNT] LONG, [BTPL] LONG, [BTPS] LONG, [BTPT] LONG, [BTZS] LONG, " &
        "[FTHR] LONG, [FTAPR] LONG, [FTPROFPCT] LONG, [FTTDAYS] LONG, [FTNL] LONG, [FTNS] LONG, [FTNT] LONG, [FTPL] LONG, [FTPS] LONG, [FTPT] LONG, [FTZS] LONG, " &
        "[PAT] TEXT(255), [PNAME] TEXT(255), [PD] LONG, [STR] LONG, [PBARS] LONG, [GSIG] LONG, [GSIGCOUNT] FLOAT, [FULCRUM] LONG"

    ' A new stock profile of the mode given (end-of-day data unless told) with an empty focus list (and confirm list), then opened
    Public Function NewProfile(ByVal sName As String, Optional ByVal nMode As enuProfileMode = enuProfileMode.enuEOD) As Boolean
        If Not CProfile.ValidateProfileName(sName) Then Return False
        IO.Directory.CreateDirectory(ProfilesFolder())
        Using oProfile As New CProfile With {.Name = sName}
            oProfile.Create(enuProfileType.enuStocks, nMode)
            Dim oDB As dao.Database = goDBEngine().OpenDatabase(oProfile.ProfileDatabase)
            For Each sTable As String In {"FocusList", "ConfirmList"}
                oDB.Execute("CREATE TABLE [" & sTable & "] (" & FL_COLUMNS & ")")
                oDB.Execute("CREATE INDEX [" & sTable & "_SymbolKey] ON [" & sTable & "] ([Symbol])")
            Next
            oDB.Close()
        End Using
        Return OpenProfile(sName)
    End Function

    ' File > Copy: the open profile (its chart book saved) copied under sName, which is then opened
    Public Function CopyProfile(ByVal sName As String) As Boolean
        If goProfile Is Nothing OrElse sName = "" OrElse Not CProfile.ValidateProfileName(sName) Then Return False
        If IO.File.Exists(ProfilesFolder() & "\" & sName & ".otp") Then
            MsgBox(TL("The profile '%1' already exists.", sName), MsgBoxStyle.Exclamation)
            Return False
        End If
        goChartBook.SaveBook()
        IO.File.Copy(goProfile.ProfileDatabase, ProfilesFolder() & "\" & sName & ".otp")
        Return OpenProfile(sName)
    End Function

    ' File > Delete: the profile chosen, once confirmed, closed if open and deleted
    Public Sub ShowDeleteProfile() Implements IOTProcessCallback.ShowDeleteProfile
        Dim sProfile As String = AskProfileToOpen("Delete Profile")
        If sProfile = "" OrElse MsgBox(TL("Delete the profile '%1'?", sProfile), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
        If goProfile IsNot Nothing AndAlso String.Compare(goProfile.Name, sProfile, True) = 0 Then CloseProfile()
        IO.File.Delete(ProfilesFolder() & "\" & sProfile & ".otp")
    End Sub

    ' The quick chart: the symbol's chart brought into view or opened, with country, exchange and type from the focus list
    Private Sub QuickChart(ByVal sSymbol As String)
        If goProfile Is Nothing OrElse sSymbol = "" Then Exit Sub
        Dim atSymbols() As tSymbol = Nothing
        Dim tSym As New tSymbol With {.sSymbol = sSymbol, .sCountry = "", .sExchange = "", .nSymbolType = goProfile.SymbolTypeEnum}
        goProfile.GetProfileListSymbols("", atSymbols)
        For Each t As tSymbol In atSymbols
            If String.Compare(t.sSymbol, sSymbol, True) = 0 Then tSym = t
        Next
        goChartBook.ViewChart(tSym.sSymbol, tSym.sCountry, tSym.sExchange, tSym.nSymbolType)
    End Sub

    Public Sub CmdRequest(ByVal nCommand As enuCommandId, ByVal vParam As Object, ByVal nRequire As enuProcessRequire) Implements IOTProcessCallback.CmdRequest
        SyncLock moQueue
            moQueue.Enqueue(New Object() {nCommand, vParam, nRequire})
        End SyncLock
    End Sub

    Public Sub ProcessCommands(ByVal bProcessAll As Boolean, ByVal bDoEvents As Boolean) Implements IOTProcessCallback.ProcessCommands
        Dim aCmd() As Object
        Do
            SyncLock moQueue
                If moQueue.Count = 0 Then Exit Do
                aCmd = moQueue.Dequeue()
            End SyncLock
            RunCommand(CType(aCmd(0), enuCommandId), aCmd(1))
        Loop While bProcessAll
    End Sub

    Public Function ProcessSymbolCmdCount() As Integer Implements IOTProcessCallback.ProcessSymbolCmdCount
        SyncLock moQueue
            Return moQueue.Count
        End SyncLock
    End Function

    Public Sub QueueAnalysis(ByVal oAnalyze As IAnalyze, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTProcessCallback.QueueAnalysis
    End Sub

    ' The symbol asked for, in the reference symbol's country, exchange and type where it names none
    Public Function ResolveSymbolEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByRef tResolved As tSymbol) As Boolean Implements IOTProcessCallback.ResolveSymbolEx
        If String.IsNullOrEmpty(sSymbol) Then Return False
        tResolved = New tSymbol With {.sSymbol = sSymbol, .sCountry = If(String.IsNullOrEmpty(sCountry), tDPSymbol.sCountry, sCountry), .sExchange = If(String.IsNullOrEmpty(sExchange), tDPSymbol.sExchange, sExchange), .nSymbolType = If(nSymbolType <= 0, tDPSymbol.nSymbolType, nSymbolType)}
        Return True
    End Function

    Public Function LoadOTDataNET(ByVal oSymbol As INSSymbol, ByVal dDate As Date, ByVal nSymbolType As enuSymbolType, ByVal oPeriod As IPeriod, ByRef bAdjustNumRec As Boolean, ByRef dStartDate As Date) As Object Implements IOTProcessCallback.LoadOTDataNET
        Return Nothing
    End Function

    Public Sub CalculateGroupStatisticsPC(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nSymbolClass As enuSymbolClass, ByVal sRelativeSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sStrategy As String, ByVal bAllSymbols As Boolean, ByRef tSettings As TypeGroupTraderSettings, ByRef tStats As TSTATS) Implements IOTProcessCallback.CalculateGroupStatisticsPC
    End Sub

    ' The analysis run: each focus-list symbol's analysis (goAnalyzeServer) runs its strategies' signals over its bars and fills its focus-list row
    Public Sub RunTestsAndSignals(ByVal bTests As Boolean, ByVal bSignals As Boolean, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal nRunType As Short, ByVal bDSSOnly As Boolean, ByVal nNNPass As enuNeuralNetworkPass, ByVal bFocusListOnly As Boolean, ByVal bQuiet As Boolean, ByVal bHistorical As Boolean) Implements IOTProcessCallback.RunTestsAndSignals
        Dim atSymbols() As tSymbol = Nothing
        If goProfile Is Nothing Then Exit Sub
        goProfile.GetProfileListSymbols("", atSymbols)
        ' the focus list of each strategy (and of all strategies) and period that the analysis writes its rows into
        For Each sStrategy As String In Enumerable.Range(0, goVote.NumStrategies).Select(Function(i) goVote.Strategy(i)).Concat({"All Strategies"})
            For i As Integer = 0 To goVote.NumPeriods - 1
                Dim sTable As String = "FocusList_" & sStrategy & "_" & CInt(goVote.Period(i).Periodicity) & "_" & goVote.Period(i).Compression
                If Not DAOTableExists(goGlobals.gdbProfile, sTable) Then goGlobals.gdbProfile.Execute("CREATE TABLE [" & sTable & "] (" & FL_COLUMNS & ")")
            Next
        Next
        For Each t As tSymbol In atSymbols
            ' the symbol's bars of each period loaded (its data file), then its analysis run over them
            Dim oData As CRTData = goDataServer.GetReference(t.sSymbol, t.sCountry, t.sExchange, t.nSymbolType, Nothing)
            For i As Integer = 0 To goVote.NumPeriods - 1
                Dim oDP As IOTDP = oData.DP(goVote.Period(i).Periodicity, goVote.Period(i).Compression)
            Next
            Dim oAnalyze As IAnalyze = goAnalyzeServer.GetReference(t.sSymbol, t.sCountry, t.sExchange, t.nSymbolType, Nothing)
            oAnalyze.GetDataObject()
            oAnalyze.RunAnalysis(True, bTests, nNNPass, False)
            goDataServer.FreeReference(oData, Nothing)
        Next
        FLRefresh()
    End Sub

    Public Sub UpdateAllStrategyTables() Implements IOTProcessCallback.UpdateAllStrategyTables
    End Sub

    ' Tools > Initialize Realtime: with a real-time licence, a real-time profile's data server takes the data vendor's feed
    ' (043, over the vendor's utilities), which logs on
    Public Sub StartupRealtime(ByVal nStartup As enuRTStartup) Implements IOTProcessCallback.StartupRealtime
        If Not goSecurity.AuthorizedRT OrElse goProfile Is Nothing OrElse Not goProfile.IsRTProfile Then Exit Sub
        goDataServer.InitializeRT(New OTNaneXX2016.EODNanexx(goTradePeriodMgr))
    End Sub

    Public Sub InitializeTradeScopes(ByVal sTradeScope As String, ByVal bReset As Boolean, ByVal bSymbol As Boolean) Implements IOTProcessCallback.InitializeTradeScopes
    End Sub

    Public ReadOnly Property ChartDays() As Integer Implements IOTProcessCallback.ChartDays
        Get
            Return goGlobals.goIni.LoadData("Charts", "ChartDays", 365)
        End Get
    End Property

    ' A chart activated or its bars changed: the chart toolbars show it (its date; the number of its bars shown, out of those
    ' it has); the Chart Months buttons are cleared unless one of them made the change
    Public Sub SetupChartControls() Implements IOTProcessCallback.SetupChartControls
        goToolBars.TB.ChartMonthsReset()
        UpdateChartDate()
        If gfrmActiveChart Is Nothing OrElse gfrmActiveChart.Chart.DP Is Nothing OrElse gfrmActiveChart.Chart.DP.NumRec = 0 Then Exit Sub
        goToolBars.TB.ChartPeriodsInitialize(1, gfrmActiveChart.Chart.DP.NumRec)
        goToolBars.TB.ChartPeriodsSetPeriod(gfrmActiveChart.ChartDays)
    End Sub

    ' The Chart Date toolbar shows the active chart: the range of its bars (in a lab session up to the lab date's), its last bar
    ' drawn (at its chart date) and that bar's date
    Public Sub UpdateChartDate() Implements IOTProcessCallback.UpdateChartDate
        If gfrmActiveChart Is Nothing OrElse gfrmActiveChart.Chart.DP Is Nothing OrElse gfrmActiveChart.Chart.DP.NumRec = 0 Then Exit Sub
        Dim oDP As CNSDPBase = CType(gfrmActiveChart.Chart.DP, CNSDPBase), nRec As Integer = Math.Max(0, oDP.FindRecordByDate(gfrmActiveChart.ChartDate))
        Dim nLast As Integer = If(goGlobals.LabModeBegin, Math.Max(0, oDP.FindRecordByDate(goGlobals.OT_Now())), oDP.NumRec - 1)
        goToolBars.TB.ChartDateInitialize(oDP.TBO(0), oDP.TBO(nLast))
        goToolBars.TB.ChartDateSetTBO(oDP.TBO(nRec), Format(oDP.Date(nRec), "MM/dd/yyyy"))
    End Sub

    Public Sub SetDataValuesWindow(ByVal oChart As INSChart, ByVal dDate As Date) Implements IOTProcessCallback.SetDataValuesWindow
    End Sub

    Public Sub SetCrosshairVisible(ByVal oChart As INSChart, ByVal bVisible As Boolean) Implements IOTProcessCallback.SetCrosshairVisible
    End Sub

    Public Sub ChartBookReload(ByVal bReload As Boolean, ByVal sBook As String) Implements IOTProcessCallback.ChartBookReload
        goChartBook.ReLoad(bReload, sBook)
    End Sub

    Public Sub LoadChartBooks() Implements IOTProcessCallback.LoadChartBooks
        goChartBook.LoadBook(True, "")
    End Sub

    Public Sub CloseAllCharts() Implements IOTProcessCallback.CloseAllCharts
        goChartBook.CloseCharts()
    End Sub

    Public Sub CloseFloatingCharts() Implements IOTProcessCallback.CloseFloatingCharts
    End Sub

    ' Print Setup (the chart print dialog's button): the printer the charts print on
    Public Sub EditPrintSetup() Implements IOTProcessCallback.EditPrintSetup
        Using oDlg As New PrintDialog With {.PrinterSettings = ctlChart.PrinterSettings, .UseEXDialog = True}
            oDlg.ShowDialog()
        End Using
    End Sub

    Public Sub EditTradeplans() Implements IOTProcessCallback.EditTradeplans
        goBrokerManager.TradePlanManager.ManageTemplates(False, "")
    End Sub

    ' Edit > Templates and the chart menu's Template > Manage: the chart templates listed, one deleted
    Public Sub ManageTemplates() Implements IOTProcessCallback.ManageTemplates
        Using frm As New frmManageTemplates
            frm.ShowDialog(moMain)
        End Using
    End Sub

    ' Edit > Data Periods: a data period added to the profile's periods (one already listed is refused)
    Public Sub ViewDataPeriod() Implements IOTProcessCallback.ViewDataPeriod
        Dim oPeriod As New CPeriod, nBars As Integer, bSuccess As Boolean
        Dim bEOD As Boolean = goProfile IsNot Nothing AndAlso goProfile.ProfileMode = enuProfileMode.enuEOD
        Using frm As New frmDataPeriodsAdd
            frm.Initialize(bEOD, True, Enumerable.Range(0, goVote.NumPeriods).Select(Function(i) goVote.Period(i)).ToArray())
            If frm.GetPeriod(oPeriod, bEOD, nBars, bSuccess) Then goVote.AddPeriod(oPeriod) : SaveDataPeriods()
        End Using
        If goProfile IsNot Nothing Then ProfileToolbarsInitialize()
    End Sub

    ' The profile's data periods in its PeriodSettings table, in their order, as 030's strategy finder reads and writes it
    ' (Use: the period analysed, Bars: its bar count)
    Private Shared Sub SaveDataPeriods()
        If goProfile Is Nothing Then Exit Sub
        Dim oDB As dao.Database = goGlobals.gdbProfile
        If DAOTableExists(oDB, "PeriodSettings") Then oDB.Execute("DROP TABLE [PeriodSettings]")
        oDB.Execute("CREATE TABLE [PeriodSettings] ([Use] INT, [Description] TEXT(255), [Bars] INT, [Periodicity] INT, [Compression] INT, [BasePeriodicity] INT, [BaseCompression] INT, [Parameters] TEXT(255))")
        Dim rs As dao.Recordset = oDB.OpenRecordset("PeriodSettings", dao.RecordsetTypeEnum.dbOpenDynaset)
        For Each oPeriod As CPeriod In Enumerable.Range(0, goVote.NumPeriods).Select(Function(i) goVote.Period(i))
            rs.AddNew()
            rs.Fields("Use").Value = If(oPeriod.Analyze, 1, 0) : rs.Fields("Description").Value = oPeriod.Description : rs.Fields("Bars").Value = oPeriod.MinRecs
            rs.Fields("Periodicity").Value = CInt(oPeriod.Periodicity) : rs.Fields("Compression").Value = oPeriod.Compression
            rs.Fields("BasePeriodicity").Value = CInt(oPeriod.BasePeriodicity) : rs.Fields("BaseCompression").Value = oPeriod.BaseCompression : rs.Fields("Parameters").Value = oPeriod.Parameters
            rs.Update()
        Next
        rs.Close()
    End Sub

    Private Shared Sub LoadDataPeriods()
        If Not DAOTableExists(goGlobals.gdbProfile, "PeriodSettings") Then Exit Sub
        Dim rs As dao.Recordset = goGlobals.gdbProfile.OpenRecordset("PeriodSettings", dao.RecordsetTypeEnum.dbOpenDynaset)
        Do Until rs.EOF
            goVote.AddPeriod(New CPeriod(CType(rs.Fields("Periodicity").Value, enuPeriodicity), CShort(rs.Fields("Compression").Value), CType(rs.Fields("BasePeriodicity").Value, enuPeriodicity), CShort(rs.Fields("BaseCompression").Value), CStr(ScreenForNull(rs.Fields("Parameters").Value, ""))) With
                {.Analyze = CInt(rs.Fields("Use").Value) <> 0, .MinRecs = CInt(rs.Fields("Bars").Value)})
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Public Property FLVisible() As Boolean Implements IOTProcessCallback.FLVisible
        Get
            Return mbFLVisible
        End Get
        Set(ByVal bVisible As Boolean)
            mbFLVisible = bVisible
        End Set
    End Property

    Public Sub FLSetFocus() Implements IOTProcessCallback.FLSetFocus
    End Sub

    Public Sub FLRefresh() Implements IOTProcessCallback.FLRefresh
        For Each oForm As Form In Application.OpenForms
            If TypeOf oForm Is frmFocusList Then CType(oForm, frmFocusList).RefreshList()
        Next
    End Sub

    Public Function FLActiveListId() As String Implements IOTProcessCallback.FLActiveListId
        Return Nothing
    End Function

    ' Whether sSymbol is on the profile's list sList ("": the focus list); bAdd puts it on the focus list (default country and exchange)
    Public Function frmFocusListSymbolExists(ByVal sSymbol As String, ByVal bAdd As Boolean, ByVal sList As String) As Boolean Implements IOTProcessCallback.frmFocusListSymbolExists
        Dim atSymbols() As tSymbol = Nothing
        If goProfile Is Nothing Then Return False
        goProfile.GetProfileListSymbols(sList, atSymbols)
        If atSymbols.Any(Function(t) String.Compare(t.sSymbol, sSymbol, True) = 0) Then Return True
        If Not bAdd Then Return False
        AddFocusListSymbol(goGlobals.gdbProfile, sSymbol, goTradePeriodMgr.DefaultCountry, goTradePeriodMgr.DefaultExchange, goProfile.SymbolTypeEnum)
        FLRefresh()
        Return True
    End Function

    Private Shared Sub AddFocusListSymbol(ByVal oDB As dao.Database, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As Integer)
        Dim qd As dao.QueryDef = oDB.CreateQueryDef("", "PARAMETERS [pSymbol] TEXT(20), [pCountry] TEXT(50), [pExchange] TEXT(50), [pType] LONG; " &
            "INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ([pSymbol], [pCountry], [pExchange], [pType])")
        qd.Parameters("pSymbol").Value = sSymbol : qd.Parameters("pCountry").Value = sCountry
        qd.Parameters("pExchange").Value = sExchange : qd.Parameters("pType").Value = nType
        qd.Execute()
    End Sub

    ' The Focus List window's Add: each symbol typed (apart by spaces, commas or semicolons) put on the focus list; no symbol,
    ' or one already listed, gets the program's message
    Private Sub AddSymbols(ByVal sSymbols As String)
        If goProfile Is Nothing Then MsgBox(TL("Open a profile first."), MsgBoxStyle.Exclamation) : Exit Sub
        Dim asSymbols() As String = UCase(sSymbols).Split({" "c, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
        If asSymbols.Length = 0 Then MsgBox(TL("Please enter a symbol"), MsgBoxStyle.Exclamation) : Exit Sub
        For Each sSymbol As String In asSymbols
            If frmFocusListSymbolExists(sSymbol, False, "") Then MsgBox(TL("'%1' is already in the focus list.", sSymbol), MsgBoxStyle.Exclamation) Else frmFocusListSymbolExists(sSymbol, True, "")
        Next
    End Sub

    ' The Focus List window's Remove: the symbols' rows gone from the focus list and the strategies' focus lists
    Private Sub RemoveSymbols(ByVal asSymbols() As String)
        If goProfile Is Nothing Then Exit Sub
        For Each sTable As String In goGlobals.gdbProfile.TableDefs.Cast(Of dao.TableDef).Select(Function(td) td.Name).Where(Function(s) s.StartsWith("FocusList", StringComparison.OrdinalIgnoreCase)).ToArray()
            Dim qd As dao.QueryDef = goGlobals.gdbProfile.CreateQueryDef("", "PARAMETERS [pSymbol] TEXT(20); DELETE FROM [" & sTable & "] WHERE [Symbol] = [pSymbol]")
            For Each sSymbol As String In asSymbols
                qd.Parameters("pSymbol").Value = sSymbol : qd.Execute()
            Next
        Next
        FLRefresh()
    End Sub

    ' The Focus List window's Delete Data: the symbols' stored bars deleted where the data server keeps them (its load/save
    ' object's files), the data it holds and the charts read again
    Private Sub DeleteSymbolsData(ByVal asSymbols() As String)
        For Each sSymbol As String In asSymbols
            CType(goDataServer.goRTLoadSave, OTLoadSave2016.CLSCSV).DeleteData(sSymbol, "")
        Next
        goDataServer.ReloadAllData(False, False)
        ChartBookReload(True, "")
    End Sub

    ' An analysis wrote a symbol's row, or the focus list's data: the Focus List window shows it
    Public Sub frmFocusListRefreshRow(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTProcessCallback.frmFocusListRefreshRow
        FLRefresh()
    End Sub

    Public Sub frmFocusListDataChanged() Implements IOTProcessCallback.frmFocusListDataChanged
        FLRefresh()
    End Sub

    Public Sub frmFocusListDataChangedSetup() Implements IOTProcessCallback.frmFocusListDataChangedSetup
    End Sub

    Public Sub frmFocusListApplyChartOptions() Implements IOTProcessCallback.frmFocusListApplyChartOptions
    End Sub

    Public Sub frmFocusListApplyPlotOptions() Implements IOTProcessCallback.frmFocusListApplyPlotOptions
    End Sub

    Public Sub frmFocusListCheckKeyDown(ByVal nKeyCode As Integer, ByVal nShift As Integer) Implements IOTProcessCallback.frmFocusListCheckKeyDown
    End Sub

    Public Sub frmFocusListDateOfSignals(ByVal dDate As Date) Implements IOTProcessCallback.frmFocusListDateOfSignals
    End Sub

    Public Sub frmFocusListUpdateSymbolFilter(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTProcessCallback.frmFocusListUpdateSymbolFilter
    End Sub

    Public Sub frmFocusListUpdateTimeframeSignals() Implements IOTProcessCallback.frmFocusListUpdateTimeframeSignals
    End Sub

    Public Property mdiWindowState() As System.Windows.Forms.FormWindowState Implements IOTProcessCallback.mdiWindowState
        Get
            Return moMain.WindowState
        End Get
        Set(ByVal nState As FormWindowState)
            moMain.WindowState = nState
        End Set
    End Property

    ' Auto mode's event: the close of the main period's trading day (today's when still to come, else the next trading
    ' day's), when the day's bar is complete
    Private mfrmAutoTimer As frmAutoTimer, mdAutoModeTarget As Date
    Private Sub SetAutoModeTarget()
        Dim oTP As INSTradePeriodPC = goTradePeriodMgr.DefaultTP(goGlobals.MainPeriodicity, goGlobals.MainCompression)
        mdAutoModeTarget = oTP.MakeCloseDate(Now)
        If mdAutoModeTarget <= Now Then mdAutoModeTarget = oTP.MakeCloseDate(oTP.NextTradeDate(Now))
        mfrmAutoTimer.SetTargetTime(mdAutoModeTarget)
        mfrmAutoTimer.TimerStatus = TL("Waiting")
    End Sub

    ' Each tick shows the time; once the event's time has come the usual to-do runs (data brought up to date, the
    ' focus list analysed) and the next event is set
    Public Sub AutoModeTimerTick() Implements IOTProcessCallback.AutoModeTimerTick
        mfrmAutoTimer.SetCurrentTime(Now)
        If Now < mdAutoModeTarget Then Exit Sub
        mfrmAutoTimer.EnableTimer(False) : mfrmAutoTimer.TimerStatus = TL("Running")
        DrasaDex.modMain.goOTWalkForward.RunToDoDefault(True)
        SetAutoModeTarget() : mfrmAutoTimer.EnableTimer(True)
    End Sub

    ' The timer window closed (Cancel): auto mode ends, back to Real
    Public Sub AutoModeTimerFormClosed() Implements IOTProcessCallback.AutoModeTimerFormClosed
        mfrmAutoTimer = Nothing
        If goGlobals.Mode = enuMode.AUTO_MODE Then RunCommand(enuCommandId.enuModeChange, enuMode.REAL_MODE)
    End Sub

    Public Function Edition(ByVal bLong As Boolean) As String Implements IOTProcessCallback.Edition
        Return If(goSecurity.OTXpress, "Xpress", "")
    End Function

    Public Function FormatSubscriptionsInfo() As String Implements IOTProcessCallback.FormatSubscriptionsInfo
        Return ""
    End Function

    ' Help > Registration: who the copy is licensed to, as the licence object tells (it registers nothing)
    Public Sub ShowRegistration() Implements IOTProcessCallback.ShowRegistration
        MsgBox(If(goSecurity.CustomerNumber = 0, TL("This copy is not registered."), TL("This product is licensed to:") & " " & goSecurity.UserName & " (" & goSecurity.CustomerNumber & ")") &
            vbCrLf & TL("Edition: %1", Edition(True)), MsgBoxStyle.Information, TL("Registration"))
    End Sub

    ' Tools > Repair Database: the open profile's database compacted, once confirmed
    Public Sub ShowRepairForm() Implements IOTProcessCallback.ShowRepairForm
        If goProfile Is Nothing Then MsgBox(TL("Open a profile first."), MsgBoxStyle.Exclamation, TL("Repair Database")) : Exit Sub
        If MsgBox(TL("Repair the database of the profile '%1'?", goProfile.Name), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, TL("Repair Database")) <> MsgBoxResult.Yes Then Exit Sub
        goChartBook.SaveBook()
        DBCompact(goProfile.ProfileDatabase)
        ' Saving hid the current page's charts: they are shown again
        goChartBook.ChartsVisible = True
    End Sub

    Public Sub SubmitLogs() Implements IOTProcessCallback.SubmitLogs
    End Sub

    ' Tools > Import Prior Settings: the settings ticked in frmImportSettings copied from the newest prior installation
    ' (found under its App Paths key, as File > Import > Symbol List finds it) into this program's folders
    Public Sub ImportPriorSettings(ByVal bQuiet As Boolean) Implements IOTProcessCallback.ImportPriorSettings
        Dim sPrior As String = Nothing
        For Each sProduct As String In {"OT2007", "OT2006", "OT2005", "OT2004", "OT2003", "OT2002", "OT2001", "OT2000"}
            sPrior = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & sProduct & ".exe", "Path", Nothing))
            If sPrior IsNot Nothing AndAlso IO.File.Exists(sPrior.Trim & "\" & sProduct & ".exe") Then Exit For
            sPrior = Nothing
        Next
        If sPrior Is Nothing Then
            If Not bQuiet Then MsgBox(TL("No prior installation was found."), MsgBoxStyle.Information, TL("Import Prior Settings"))
            Exit Sub
        End If
        sPrior = sPrior.Trim
        Dim oFrm As New frmImportSettings, bAll As Boolean
        If oFrm.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim lstSettings As CheckedListBox = CType(oFrm.Controls("lstSettings"), CheckedListBox)
        Dim asFolders() As String = {CHARTTEMPLATE_DIR, STRATEGY_DIR, PROFILE_DIR, ""}
        Dim asFiles() As String = {"*" & TEMPLATEEXTENSION, "*" & STRATEGY_EXTENSION, "*" & PROFILE_EXTENSION, INI_DB.Substring(1)}
        For Each i As Integer In lstSettings.CheckedIndices
            If Not IO.Directory.Exists(sPrior & asFolders(i)) Then Continue For
            For Each sFile As String In IO.Directory.GetFiles(sPrior & asFolders(i), asFiles(i), If(i < 3, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly))
                Dim sTo As String = AppPath() & asFolders(i) & sFile.Substring((sPrior & asFolders(i)).Length)
                If IO.File.Exists(sTo) And Not bAll Then
                    Select Case New frmConfirmReplace().ShowDialog()
                        Case DialogResult.No : Continue For
                        Case DialogResult.Retry : bAll = True
                    End Select
                End If
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTo))
                IO.File.Copy(sFile, sTo, True)
            Next
        Next
        If lstSettings.GetItemChecked(3) Then goGlobals.goIni.SwitchToDB(AppPath() & INI_DB, INI_TABLE)
    End Sub

    ' A profile or symbol list file (.otp) that holds a focus list, with a profile open to take its symbols
    Public Function ValidProfileToImport(ByVal sPath As String, ByVal bShowError As Boolean) As Boolean Implements IOTProcessCallback.ValidProfileToImport
        Dim bValid As Boolean = goProfile IsNot Nothing AndAlso HoldsFocusList(sPath)
        If Not bValid And bShowError Then MsgBox(TL("'%1' is no profile whose symbols can be imported.", sPath), MsgBoxStyle.Exclamation)
        Return bValid
    End Function

    ' A profile file: a database that holds a focus list (a file that is no database holds none)
    Private Shared Function HoldsFocusList(ByVal sPath As String) As Boolean
        If Not IO.File.Exists(sPath) Then Return False
        Dim oDB As dao.Database = Nothing
        Try
            oDB = goDBEngine().OpenDatabase(sPath)
            Return oDB.TableDefs.Cast(Of dao.TableDef).Any(Function(td) String.Compare(td.Name, "FocusList", True) = 0)
        Catch ex As Data.Common.DbException
            Return False
        Finally
            If oDB IsNot Nothing Then oDB.Close()
        End Try
    End Function

    ' File > Import > Profile: a profile file chosen is brought into PROFILES, where File > Open offers it
    Private Sub ImportProfile()
        IO.Directory.CreateDirectory(ProfilesFolder())
        Using dlg As New OpenFileDialog With {.Title = TL("Import Profile"), .Filter = TL("Profiles") & " (*.otp)|*.otp", .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)}
            If dlg.ShowDialog(moMain) <> DialogResult.OK Then Exit Sub
            Dim sName As String = IO.Path.GetFileNameWithoutExtension(dlg.FileName)
            If Not HoldsFocusList(dlg.FileName) Then
                MsgBox(TL("'%1' is no profile.", dlg.FileName), MsgBoxStyle.Exclamation, TL("Import Profile"))
            ElseIf IO.File.Exists(ProfilesFolder() & "\" & sName & ".otp") Then
                MsgBox(TL("The profile '%1' already exists.", sName), MsgBoxStyle.Exclamation, TL("Import Profile"))
            Else
                IO.File.Copy(dlg.FileName, ProfilesFolder() & "\" & sName & ".otp")
            End If
        End Using
    End Sub

    ' The focus-list symbols of the profile sPath that this profile's focus list lacks, added to it
    Public Sub ImportSymbols(ByVal sPath As String, ByVal nList As enuScanList, ByVal sListName As String) Implements IOTProcessCallback.ImportSymbols
        Dim oDB As dao.Database = goDBEngine().OpenDatabase(sPath)
        Dim rs As dao.Recordset = oDB.OpenRecordset("SELECT [Symbol], [Country], [ExchangeName], [Type] FROM [FocusList]")
        Do While Not rs.EOF
            If Not frmFocusListSymbolExists(CStr(rs.Fields("Symbol").Value), False, "") Then AddFocusListSymbol(goGlobals.gdbProfile, CStr(rs.Fields("Symbol").Value),
                If(IsDBNull(rs.Fields("Country").Value), "", CStr(rs.Fields("Country").Value)), If(IsDBNull(rs.Fields("ExchangeName").Value), "", CStr(rs.Fields("ExchangeName").Value)), CInt(rs.Fields("Type").Value))
            rs.MoveNext()
        Loop
        rs.Close() : oDB.Close()
        FLRefresh()
    End Sub

End Class
