Imports DrasaDex
Imports DrasaDex.modLocalize
Imports OTUtility2016
Imports OTReportingEngine2016

' The rest of frmPortfolioSimulation: what Initialize is handed, the tabs and summary it builds, the buttons
' and the chart's right-click.
Partial Friend Class frmPortfolioSimulation

    ''' <summary>
    ''' The portfolio file: LoadParameters reads it, and RunAnalysis and the settings button write
    ''' it back, all through CIni.
    ''' </summary>
    Private msIniPath As String
    Private msProfileName As String
    Private matSymbols() As tSymbol
    Private masAccounts() As String
    Private masStrategies() As String
    Private masLists() As String
    Private maoPeriods() As CPeriod
    Private moDPManager As IOTDPMgr
    Private moSignalWatch As IOTSignalWatch
    ''' <summary>
    ''' Held only to be passed unchanged to RunAnalysisEx.
    ''' </summary>
    Private manSettings() As Byte
    Private moCallback As INSGenericCallback
    Private mbDebug As Boolean
    ''' <summary>
    ''' Chooses which results database ResultsDB returns; it is set only through SetEquity and is
    ''' False otherwise.
    ''' </summary>
    Private mbUsesDSS As Boolean
    ''' <summary>
    ''' One row per simulation method, in the same order as moEquity.SimulationMethods. RunAnalysis
    ''' writes the Enabled column of row n from check box n.
    ''' </summary>
    Private mdtMethods As DataTable

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This must run before Initialize to take effect. Without it, LoadParameters builds its own
    ''' CEquity on goDBResults.
    ''' </summary>
    Friend Sub SetEquity(ByVal oEquity As CEquity, ByVal bUsesDSS As Boolean)
        moEquity = oEquity
        mbUsesDSS = bUsesDSS
    End Sub

    Private ReadOnly Property ResultsDB() As dao.Database
        Get
            ' The database is chosen again on every read, not kept.
            Return If(mbUsesDSS, goDBResultsDSS(), goDBResults())
        End Get
    End Property

    ''' <summary>
    ''' The steps run in a fixed order. LoadParameters creates moEquity and its methods,
    ''' BuildMethodTabs needs them for its tabs and check boxes, and DisplayResults needs the method
    ''' list. The arrays are kept by reference, so the charts that the run draws into are the
    ''' caller's own.
    ''' </summary>
    Friend Sub Initialize(ByVal sIniPath As String, ByVal sProfileName As String, ByRef atSymbols() As tSymbol, ByRef asAccounts() As String,
                          ByRef asStrategies() As String, ByRef asLists() As String, ByRef aoPeriods() As CPeriod, ByVal oDPManager As IOTDPMgr,
                          ByVal oSignalWatch As IOTSignalWatch, ByRef aoChart() As IOTGraph, ByRef anSettings() As Byte, ByVal oCallback As INSGenericCallback, ByVal bDebug As Boolean)
        msIniPath = sIniPath : msProfileName = sProfileName
        matSymbols = atSymbols : masAccounts = asAccounts : masStrategies = asStrategies : masLists = asLists : maoPeriods = aoPeriods
        moDPManager = oDPManager : moSignalWatch = oSignalWatch : maoChart = aoChart : manSettings = anSettings
        moCallback = oCallback : mbDebug = bDebug
        LoadParameters()
        BuildMethodTabs()
        DisplayParameters()
        DisplayResults()
    End Sub

    ' The settings and the simulation methods of the profile's portfolio file; mdtSimulationParameters gets a row a
    ' method parameter (Name, Parameter, Value, Min, Max, Increment: the optimization range, the value alone by default).
    Private Sub LoadParameters()
        If moEquity Is Nothing Then moEquity = New CEquity(ResultsDB)
        Dim oIni As New CIni(msIniPath, "Ini")
        moParameters = moEquity.LoadEquityParameters(oIni, "EquityParameters", mdtMethods)
        oIni.Dispose()
        ' A portfolio that names no simulation method yet takes those the libraries offer (saved with its next run).
        If mdtMethods.Rows.Count = 0 Then
            ' A second CEquity is built only to borrow its method list. Each method is appended in
            ' that order and given a row of its full type name, its Enabled flag and an empty
            ' third value.
            moEquity.SimulationMethods.AddRange(New CEquity(ResultsDB).SimulationMethods)
            moEquity.SimulationMethods.ForEach(Sub(o) mdtMethods.Rows.Add(o.GetType.FullName, o.Enabled, ""))
        End If
        mdtSimulationParameters = New DataTable("SimulationParameters")
        For Each sColumn As String In {"Name", "Parameter"}
            mdtSimulationParameters.Columns.Add(sColumn, GetType(String))
        Next
        For Each sColumn As String In {"Value", "Min", "Max", "Increment"}
            mdtSimulationParameters.Columns.Add(sColumn, GetType(Single))
        Next
        For Each oMethod As CSimulationMethodBase In moEquity.SimulationMethods
            For i As Integer = 0 To oMethod.NumParameters - 1
                ' Min, Max and Value all start at the current value, with Increment 1. A parameter
                ' of 14 gives 14, 14, 14, 1, which is a range holding one value.
                mdtSimulationParameters.Rows.Add(oMethod.Name, oMethod.ParameterName(i), oMethod.ParameterValue(i), oMethod.ParameterValue(i), oMethod.ParameterValue(i), 1)
            Next
        Next
    End Sub

    ' A tab a simulation method, with its enabled box and the picture its equity chart draws on, and the last tab
    ' for all trades; the charts are the caller's (one a method and the last).
    Private Sub BuildMethodTabs()
        Dim nMethods As Integer = moEquity.SimulationMethods.Count
        ' Every page except the first, the summary, is removed, so a second call rebuilds the
        ' method tabs without duplicating them.
        Do While tabsMain.TabPages.Count > 1
            tabsMain.TabPages.RemoveAt(1)
        Loop
        ' ReDim with nMethods gives nMethods + 1 slots: 0 to nMethods - 1 for the methods, and
        ' nMethods for All Trades. Three methods give indexes 0 to 3 and four tabs after the
        ' summary.
        ReDim mapicPictureBox(nMethods)
        ReDim machkEnabled(nMethods)
        For n As Integer = 0 To nMethods
            Dim oPage As New TabPage(If(n < nMethods, moEquity.SimulationMethods(n).Name, TL("All Trades")))
            ' The All Trades box is always checked and disabled. OrElse stops
            ' SimulationMethods(nMethods) from being read for that last tab.
            machkEnabled(n) = New CheckBox With {.Text = TL("Enabled"), .Dock = DockStyle.Top, .Checked = (n = nMethods) OrElse moEquity.SimulationMethods(n).Enabled, .Enabled = n < nMethods}
            ' Tag carries the chart index, so the one shared Paint handler knows which chart to
            ' draw.
            mapicPictureBox(n) = New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.White, .Tag = n}
            AddHandler mapicPictureBox(n).Paint, AddressOf picChart_Paint
            oPage.Controls.Add(mapicPictureBox(n))
            ' The check box is added after the Fill-docked picture, so WinForms docks it first and
            ' it takes the top strip.
            oPage.Controls.Add(machkEnabled(n))
            tabsMain.TabPages.Add(oPage)
        Next
    End Sub

    Private Sub picChart_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim n As Integer = CInt(CType(sender, PictureBox).Tag)
        ' With no chart for this index, the picture stays plain white.
        If maoChart Is Nothing OrElse n > maoChart.Length - 1 OrElse maoChart(n) Is Nothing Then Exit Sub
        Dim oDP As IOTDP = maoChart(n).DataObject
        If oDP Is Nothing Then Exit Sub
        ' Every paint draws the chart's records from 0 to NumRec - 1 over the whole picture.
        maoChart(n).Draw(0, 0, CType(sender, PictureBox).Width, CType(sender, PictureBox).Height, 0, oDP.NumRec - 1)
    End Sub

    Private Sub DisplayParameters()
        ctlParameters.Clear()
        DisplayAccountSettings()
        DisplayParametersTradingParameters()
        DisplayParametersConstraints()
        If moParameters.oCommissions IsNot Nothing Then DisplayParametersCommissions()
    End Sub

    ' The summary grid: one row a method of its last run's statistics.
    Private Sub DisplayResults()
        Dim aoPlots() As CEquityRunDetails = Nothing
        ' Results are loaded from the database only when none are held or their count differs from
        ' the method count. Otherwise the statistics already in maoStats are shown.
        If maoStats Is Nothing OrElse maoStats.Length <> moEquity.SimulationMethods.Count Then moEquity.LoadEquityResults(ResultsDB, moEquity.SimulationMethods, aoPlots, maoStats)
        Dim dt As New DataTable("Summary")
        dt.Columns.Add("MethodID", GetType(Integer))
        dt.Columns.Add(TL("Method"), GetType(String))
        dt.Columns.Add(TL("Trades"), GetType(Integer))
        dt.Columns.Add(TL("Net Profit"), GetType(Double))
        dt.Columns.Add(TL("ROI %"), GetType(Double))
        dt.Columns.Add(TL("Max Drawdown %"), GetType(Double))
        dt.Columns.Add(TL("Hit Rate %"), GetType(Double))
        For n As Integer = 0 To moEquity.SimulationMethods.Count - 1
            ' A method with no statistics gets a row of zeros.
            Dim o As CEquityStatistics = If(maoStats IsNot Nothing AndAlso n < maoStats.Length, maoStats(n), Nothing)
            If o Is Nothing Then
                dt.Rows.Add(n, moEquity.SimulationMethods(n).Name, 0, 0, 0, 0, 0)
            Else
                ' MethodID is the method's index, which GetSelectedMethod reads back. Fractions
                ' are multiplied by 100 and rounded to 2 places: an fROI of 0.12345 shows as
                ' 12.35.
                dt.Rows.Add(n, moEquity.SimulationMethods(n).Name, o.nNumberOfTrades, Math.Round(o.dblNetProfit, 2), Math.Round(o.fROI * 100, 2), Math.Round(o.fMaxDrawDownPercent * 100, 2), Math.Round(o.dblHR * 100, 2))
            End If
        Next
        tdbSummary.DataSource = New DataView(dt)
    End Sub

    ' Runs the simulation over the profile's trades and shows its results; refused (False) when a checked method's
    ' optimization range is wrong, False with the error logged when the run fails (as CPortfolioSimulation.RunAnalysis).
    Friend Function RunAnalysis(ByVal bSilent As Boolean, ByVal bRepaint As Boolean) As Boolean
        Dim sError As String = String.Empty
        If Not ValidateOptimizationParameters() Then Return False
        For n As Integer = 0 To moEquity.SimulationMethods.Count - 1
            ' This relies on row n of mdtMethods being method n, as LoadParameters builds it.
            mdtMethods.Rows(n)("Enabled") = machkEnabled(n).Checked
        Next
        Dim oIni As New CIni(msIniPath, "Ini")
        ' The settings are saved before the run starts, so the file holds the checked methods even
        ' if the run then fails.
        moEquity.SaveEquityParameters(oIni, "EquityParameters", moParameters, mdtMethods)
        oIni.Dispose()
        Cursor = Cursors.WaitCursor
        Try
            Dim oSimulation As New CPortfolioSimulation
            ' The result is set through the function name. If the filter catches an exception, it
            ' stays False and the code still goes on to refresh the results.
            RunAnalysis = oSimulation.RunAnalysisEx(msIniPath, msProfileName, moDPManager, moSignalWatch, maoChart, maoPeriods, manSettings, maoStats)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        Finally
            Cursor = Cursors.Default
        End Try
        DisplayResults()
        ' Charts are repainted only when asked and only when charts exist.
        If bRepaint AndAlso maoChart IsNot Nothing Then RepaintAllCharts("Portfolio Simulation")
        If Not bSilent Then ViewStatistics(False)
    End Function

    ' The active method's statistics in the statistics box (the selected summary row on the summary tab, else its first).
    Friend Sub ViewStatistics(ByVal bSilent As Boolean)
        ' On a method tab, its index is used. On the summary tab, the selected row's MethodID is
        ' used, or 0 with no selection.
        Dim n As Integer = If(tabsMain.SelectedIndex > 0, ActiveMethod(), If(tdbSummary.SelectedRows.Count > 0, GetSelectedMethod(tdbSummary.SelectedRows(0)), 0))
        If maoStats Is Nothing OrElse n >= maoStats.Length OrElse maoStats(n) Is Nothing Then
            lblStatistics.Text = TL("No Results")
            If Not bSilent Then MsgBox(TL("Please run analysis again"), MsgBoxStyle.Exclamation, TL("No Results"))
            Exit Sub
        End If
        With maoStats(n)
            ' The "%" format multiplies by 100, so an fROI of 0.1234 shows as "12.34%".
            lblStatistics.Text = .sMethodName & vbCrLf & TL("Trades:") & " " & .nNumberOfTrades & vbCrLf & TL("Net Profit:") & " " & Format(.dblNetProfit, "0.00") & vbCrLf &
                TL("ROI:") & " " & Format(.fROI, "0.##%") & vbCrLf & TL("Hit Rate:") & " " & Format(.dblHR, "0.##%") & vbCrLf & TL("Max Drawdown:") & " " & Format(.fMaxDrawDownPercent, "0.##%") & vbCrLf &
                TL("Profit Factor:") & " " & Format(.fProfitFactor, "0.##") & vbCrLf & TL("Avg Days in Trade:") & " " & Format(.fAvgDaysInTrade, "0.#")
        End With
    End Sub

    ' The trades of the simulation's strategy (in its test period) in a list of their own.
    Friend Sub ViewTrades(ByVal bSilent As Boolean)
        Dim oOrders As New COrders(ResultsDB)
        ' An empty strategy means "All Strategies". The symbol is passed only when the trades come
        ' from a single symbol.
        oOrders.InitializeDB(If(String.IsNullOrEmpty(moParameters.sStrategy), "All Strategies", moParameters.sStrategy), If(moParameters.nTradeSource = enuSymbolSource.enuSymbol, moParameters.sSymbol, ""))
        oOrders.LoadOrders(moParameters.nPeriodicity, moParameters.nCompression)
        Dim dt As New DataTable("Trades")
        For Each sColumn As String In {"Symbol", "Type", "EntryDate", "EntryPrice", "ExitDate", "ExitPrice", "Quantity", "NetProfit"}
            dt.Columns.Add(TL(sColumn))
        Next
        ' A null OrderData gives an empty table instead of an error.
        For Each o As COrderData In If(oOrders.OrderData, New COrderData() {})
            dt.Rows.Add(o.sSymbol, o.nTradeType.ToString, o.dEntryDate, o.dblEntryPrice, o.dExitDate, o.dblExitPrice, o.dblQuantity, Math.Round(o.NetProfit, 2))
        Next
        ' When silent, the orders are still loaded but nothing is shown.
        If bSilent Then Exit Sub
        Using oForm As New Form With {.Text = TL("Trades"), .Size = New Size(640, 400), .StartPosition = FormStartPosition.CenterParent}
            oForm.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .DataSource = dt, .AllowUserToAddRows = False})
            oForm.ShowDialog(Me)
        End Using
    End Sub

    ' The statistics box shows the last run's statistics (or that there are none) in place of its placeholder text.
    Private Sub frmPortfolioSimulation_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ViewStatistics(True)
    End Sub

    Private Sub cmdRunAnalysis_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRunAnalysis.Click
        RunAnalysis(False, True)
    End Sub

    Private Sub cmdViewStatistics_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdViewStatistics.Click
        ViewStatistics(False)
    End Sub

    Private Sub cmdViewTrades_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdViewTrades.Click
        ViewTrades(False)
    End Sub

    ' The settings dialog; its changes are saved to the portfolio file and shown.
    Private Sub cmdEditSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditSettings.Click
        Using oForm As New frmPortfolioSimulationSettings
            oForm.Initialize(moParameters, 0, matSymbols, masAccounts, masStrategies, masLists, maoPeriods)
            ' Cancel leaves moParameters as it was and saves nothing.
            If oForm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            oForm.GetParameters(moParameters, 0)
        End Using
        Dim oIni As New CIni(msIniPath, "Ini")
        moEquity.SaveEquityParameters(oIni, "EquityParameters", moParameters, mdtMethods)
        oIni.Dispose()
        ' Only the parameters are shown again; the simulation is not rerun.
        DisplayParameters()
    End Sub

    ' The account service the results would go to is not part of this program.
    Private Sub cmdUploadtoEliteAccount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUploadtoEliteAccount.Click
        MsgBox(TL("The account service cannot be reached."), MsgBoxStyle.Exclamation, cmdUploadtoEliteAccount.Text)
    End Sub

    ' A right-click on a method's chart lists the symbols in trade on the bar clicked.
    Private Sub RightClick(ByVal nMenu As INSChartMenuEvents.enuChartRightClick, ByVal fX As Single, ByVal fY As Single) Implements INSChartMenuEvents.RightClick
        If maoChart Is Nothing OrElse maoChart(ActiveMethod) Is Nothing Then Exit Sub
        Dim oDP As IOTDP = maoChart(ActiveMethod).DataObject
        If oDP Is Nothing OrElse oDP.NumRec = 0 Then Exit Sub
        ' fX is clamped to a valid record index and then rounded by CInt. With 200 records, an fX
        ' of -3 gives record 0 and an fX of 500 gives record 199.
        DisplayOpenTrades(oDP.Date(Math.Max(0, Math.Min(oDP.NumRec - 1, CInt(fX)))))
    End Sub

    Friend Sub Terminate()
        maoChart = Nothing
        moDPManager = Nothing
        moSignalWatch = Nothing
        ' The dataset is disposed and set to Nothing, so a second Terminate skips it.
        If mdsEquityData IsNot Nothing Then mdsEquityData.Dispose() : mdsEquityData = Nothing
    End Sub

End Class
