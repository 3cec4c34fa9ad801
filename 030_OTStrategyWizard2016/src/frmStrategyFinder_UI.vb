Option Strict Off
Option Explicit On

Imports OTUtility2016
Imports DrasaDex
Imports OTVotingEngine2016
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Chart
Imports C1.Win.C1Chart3D

' The Strategy Wizard's set-up: its construction and handlers, the settings controls in their placeholders,
' the experiment of the last results file, and the UI settings kept in that file (section "Strategy Wizard").
Partial Friend Class frmStrategyFinder
    Inherits DrasaDex.frmBase

    ''' <summary>
    ''' Kept as a Single literal; no code shown here reads it.
    ''' </summary>
    Const HOLEVALUE As Single = -123456.0!

    ''' <summary>
    ''' Created in InitGrid once the statistics grid is bound.
    ''' </summary>
    Private WithEvents moGridStatistics As OTUtility2016.CGrid
    ''' <summary>
    ''' The SettingsChanged event of this control is wired in the constructor, not through a Handles
    ''' clause.
    ''' </summary>
    Private WithEvents ctlSearchMethod As New ctlSearchMethod
    Private ctlOutputStats As New ctlOutputStats
    Private moOTWalkforward As DrasaDex.IOTWalkForward
    Private moOTSignalWatch As DrasaDex.IOTSignalWatch
    ''' <summary>
    ''' Filled once in Initialize from the profile's analyze settings.
    ''' </summary>
    Private mtSettings As TypeAnalyzeSettings
    Private mbEODData As Boolean
    Private mbExhaustive As Boolean
    ''' <summary>
    ''' When set, SetExperimentInfo leaves SimulationMethod empty. Experiment_Progress then fills
    ''' the APR and Prof % columns and blanks ROI, ROI / WDD and WDD.
    ''' </summary>
    Private mbPerformanceStats As Boolean
    ''' <summary>
    ''' Copied to the experiment's AutomaticFile, AppendToFile and CSVOutputPath in
    ''' SetExperimentInfo.
    ''' </summary>
    Private mbAutomatic As Boolean
    Private mbAppendToFile As Boolean
    Private msOutputFile As String
    ''' <summary>
    ''' Used only when mbPerformanceStats is off.
    ''' </summary>
    Private msSimulationMethod As String

    ''' <summary>
    ''' The event handlers in the output partial have no Handles clauses, so each one runs only
    ''' because of the AddHandler lines below. Dropping a line leaves that control without a
    ''' response.
    ''' </summary>
    Public Sub New()
        ' Field initializers have already created ctlSearchMethod and ctlOutputStats. Assigning
        ' this one before InitializeComponent means all three settings controls exist before the
        ' designer code runs.
        ctlOutputSettings = New ctlOutputSettings
        InitializeComponent()
        mnMainWindowState = -1
        AddHandler Closing, AddressOf frmStrategyFinder_Closing
        AddHandler LocationChanged, AddressOf frmStrategyFinder_LocationChanged
        AddHandler cmdOptimizeTimeframes.Click, AddressOf cmdOptimizeTimeframes_Click
        AddHandler cmdRun.Click, AddressOf cmdRun_Click
        AddHandler cmdPause.Click, AddressOf cmdPause_Click
        AddHandler cmdStop.Click, AddressOf cmdStop_Click
        AddHandler cmdLoad.Click, AddressOf cmdLoad_Click
        AddHandler cmdSaveAs.Click, AddressOf cmdSaveAs_Click
        AddHandler cmdClear.Click, AddressOf cmdClear_Click
        AddHandler cmdDeleteParam.Click, AddressOf cmdDeleteParam_Click
        AddHandler lstExperiment.DoubleClick, AddressOf lstExperiment_DoubleClick
        AddHandler cmdEditParam.Click, AddressOf cmdEditParam_Click
        AddHandler cmdAddParam.Click, AddressOf cmdAddParam_Click
        AddHandler optTimeframe.CheckedChanged, AddressOf optTimeframe_CheckedChanged
        AddHandler tdbStatistics.FormatText, AddressOf Grid_FormatText
        AddHandler cmdCreateStrategy.Click, AddressOf cmdCreateStrategy_Click
        AddHandler cmdConfigureGrid.Click, AddressOf cmdConfigureGrid_Click
        AddHandler cmbParam1.SelectedIndexChanged, AddressOf cmbParam1_SelectedIndexChanged
        AddHandler cmbOutput.SelectedIndexChanged, AddressOf cmbOutput_SelectedIndexChanged
        AddHandler cmbShape.SelectedIndexChanged, AddressOf cmbShape_SelectedIndexChanged
        AddHandler cmbSize.SelectedIndexChanged, AddressOf cmbSize_SelectedIndexChanged
        AddHandler chkDisplayAvg.CheckedChanged, AddressOf chkDisplayAvg_CheckedChanged
        AddHandler cmb3DParam1.SelectedIndexChanged, AddressOf cmb3DParam1_SelectedIndexChanged
        AddHandler cmb3DParam2.SelectedIndexChanged, AddressOf cmb3DParam2_SelectedIndexChanged
        AddHandler cmb3DOutput.SelectedIndexChanged, AddressOf cmb3DOutput_SelectedIndexChanged
        AddHandler cmbStyle.SelectedIndexChanged, AddressOf cmbStyle_SelectedIndexChanged
        AddHandler hscRotate.Scroll, AddressOf hscRotate_Scroll
        AddHandler vscZAxis.Scroll, AddressOf vscZAxis_Scroll
        AddHandler cmd3DColor1.Click, AddressOf cmd3DColor1_Click
        AddHandler cmd3DColor2.Click, AddressOf cmd3DColor2_Click
        AddHandler c1cOutput2D.MouseMove, AddressOf c1cOutput2D_MouseMove
        AddHandler c1cOutput3D.MouseMove, AddressOf c1cOutput3D_MouseMove
        AddHandler mnuPrint.Click, AddressOf mnuPrint_Click
        AddHandler ctlSearchMethod.SettingsChanged, AddressOf ctlSearchMethod_SettingsChanged
        AddHandler cmbStrategy.SelectedIndexChanged, AddressOf cmbStrategy_SelectedIndexChanged
    End Sub

    ' Each settings control takes the place, size and anchor of its hidden placeholder label.
    Protected Overrides Sub InitializeNSComponents()
        ' The pairs list each control with the placeholder label whose layout it copies.
        For Each oPair As KeyValuePair(Of Control, Label) In {New KeyValuePair(Of Control, Label)(ctlOutputSettings, lblctlOutputSettings),
                New KeyValuePair(Of Control, Label)(ctlOutputStats, lblctlOutputStats), New KeyValuePair(Of Control, Label)(ctlSearchMethod, lblctlSearchMethod)}
            oPair.Key.Parent = oPair.Value.Parent
            oPair.Key.Anchor = oPair.Value.Anchor
            oPair.Key.Size = oPair.Value.Size
            oPair.Key.Location = oPair.Value.Location
            ' Dock is copied last. A docked placeholder therefore overrides the Location and Size
            ' just set.
            oPair.Key.Dock = oPair.Value.Dock
        Next
    End Sub

    ''' <summary>
    ''' Set-up order matters here. The experiment is created and loaded first. Its ini then feeds
    ''' LoadUI. SetExperimentInfo reads the combos LoadUI has set. Only then are the charts, grid
    ''' and status bar built from the loaded statistics table.
    ''' </summary>
    Public Sub Initialize(ByVal bEODData As Boolean)
        Dim tAnalyze As DrasaDex.TypeAnalyzeSettings
        Dim asStrategies() As String = Nothing

        goMouse.Busy()
        mbEODData = bEODData
        ' Stays True while the combos and option buttons are filled, and is cleared before the
        ' charts and grid are built.
        mbInitialing = True
        goProfile.GetAnalyzeSettings(Nothing, -100, 0, tAnalyze)
        mtSettings = tAnalyze
        ' Makes sure the results folder exists. CreateDirectory does nothing when it is already
        ' there.
        IO.Directory.CreateDirectory(AppPath() & CExperiment.SWDIR)

        moStrategyMgr = goVote
        ' Both helpers are created late-bound from their COM ProgIDs and used through their
        ' DrasaDex interfaces.
        moOTWalkforward = CType(CreateObject("OT2016.CCtrlWalkforward"), IOTWalkForward)
        moOTSignalWatch = CType(CreateObject("OT2016.CCtrlSignalWatch"), IOTSignalWatch)

        cmbStrategy.Items.Clear()
        ' The names come back through the ByRef array, which stays Nothing when there are none.
        ' The guard below covers that case.
        moStrategyMgr.GetStrategyNames(asStrategies)
        If asStrategies IsNot Nothing Then cmbStrategy.Items.AddRange(asStrategies)
        cmbTimeFrame.Items.Clear()
        For i As Integer = 0 To moStrategyMgr.NumPeriods - 1
            ' Only periods marked Analyze are offered. A saved timeframe outside this set cannot
            ' be selected and falls back to the first item in LoadUI.
            If moStrategyMgr.Period(i).Analyze Then cmbTimeFrame.Items.Add(moStrategyMgr.Period(i).Description)
        Next

        ' These two lines match the scroll handlers' mappings, so the 3D view agrees with the
        ' scroll bars before the user moves either one.
        c1cOutput3D.ChartArea.View.RotationX = 90 - vscZAxis.Value
        c1cOutput3D.ChartArea.View.RotationZ = hscRotate.Value

        NewExperiment()
        moExperiment.LoadExperiment()
        LoadUI()
        SetExperimentInfo()
        ' Only the last parameter is checked, the same position Experiment_Progress checks for the
        ' Timeframe column.
        If moExperiment.Count > 0 AndAlso moExperiment(moExperiment.Count - 1).bTimeframe Then optOptimizeTimeframe.Checked = True Else optTimeframe.Checked = True
        mbInitialing = False

        Initialize2DChartUI()
        Initialize3DChartUI()
        InitGrid()
        UpdateUI()
        sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations

        TranslateForm()
        goMouse.Done()
    End Sub

    ''' <summary>
    ''' The grid shows mdtStatistics through mdvStatistics. cmdCreateStrategy_Click indexes that
    ''' same view with the selected grid row.
    ''' </summary>
    Private Sub InitGrid()
        Dim oIni As New OTUtility2016.CIni(moExperiment.Path, "Ini")
        ' One width per table column, each 55, passed to LoadGrid.
        Dim anWidths(moExperiment.mdtStatistics.Columns.Count - 1) As Integer

        CGrid.InitGrid(tdbStatistics)
        moGridStatistics = New CGrid(tdbStatistics, OTUtility2016.CGrid.enuMultiSelect.Simple, True)
        tdbStatistics.AllowRowSelect = True
        tdbStatistics.AllowAddNew = False
        tdbStatistics.AllowDelete = False
        tdbStatistics.AllowUpdate = False

        For i As Integer = 0 To anWidths.Length - 1
            anWidths(i) = 55
        Next
        mdvStatistics = New DataView(moExperiment.mdtStatistics)
        tdbStatistics.SetDataBinding(mdvStatistics, "", False)
        OTUtility2016.CGrid.LoadGrid(oIni, tdbStatistics, anWidths)
        For Each oCol As C1DisplayColumn In tdbStatistics.Splits(0).DisplayColumns
            ' Reads the same "Column_" keys that cmdConfigureGrid_Click writes. A missing key
            ' keeps the column's current visibility.
            oCol.Visible = oIni.LoadData("Strategy Wizard", "Column_" & oCol.Name, oCol.Visible)
        Next
        oIni.Dispose()

        ' These columns get their percent or currency sign in Grid_FormatText.
        For Each sCol As String In {"BT ROI", "FT ROI", "BT Prof %", "FT Prof %", "BT WDD", "FT WDD", "BT APR", "FT APR", "BT HR", "FT HR", "BT PPT", "FT PPT", "BT Avg Win", "FT Avg Win", "BT Avg Loss", "FT Avg Loss"}
            ' With this NumberFormat the grid raises FormatText for the column, which the
            ' constructor routes to Grid_FormatText.
            tdbStatistics.Columns(sCol).NumberFormat = "FormatText Event"
        Next
        tdbStatistics.Refresh()
    End Sub

    ''' <summary>
    ''' Restores the form, the combos, the file and search options and the 3D colors from the
    ''' experiment's ini, then picks the optimizer.
    ''' </summary>
    Private Sub LoadUI()
        Dim oIni As New OTUtility2016.CIni(moExperiment.Path, "Ini")
        Dim oPeriod As CPeriod

        ' Needs moExperiment.Path, so NewExperiment must run first.
        oIni.RestoreFormPosition(Me, Me.Location, Me.Size)

        ' A paused experiment reopens ready to resume: Run resumes, Stop ends it, the settings stay locked.
        If moExperiment.Paused Then
            cmdRun.Text = TL("Resume")
            cmdPause.Enabled = False
            cmdStop.Enabled = True
            fraExperiment.Enabled = False
        End If

        ' If the saved name matches no list item, SelectedIndex stays -1 and the next line selects
        ' the first strategy.
        cmbStrategy.Text = oIni.LoadData("Strategy Wizard", "Strategy", "")
        If cmbStrategy.Items.Count > 0 AndAlso cmbStrategy.SelectedIndex < 0 Then cmbStrategy.SelectedIndex = 0

        ' Rebuilds the saved timeframe from its five keys, defaulting to daily with compression 1.
        ' Its Description is then matched against the combo.
        oPeriod = New CPeriod(oIni.LoadData("Strategy Wizard", "Periodicity", enuPeriodicity.enuPeriodDaily), CShort(oIni.LoadData("Strategy Wizard", "Compression", 1)),
                              oIni.LoadData("Strategy Wizard", "BasePeriodicity", enuPeriodicity.enuPeriodDaily), CShort(oIni.LoadData("Strategy Wizard", "BaseCompression", 1)), oIni.LoadData("Strategy Wizard", "Parameters", ""))
        cmbTimeFrame.Text = oPeriod.Description
        If cmbTimeFrame.Items.Count > 0 AndAlso cmbTimeFrame.SelectedIndex < 0 Then cmbTimeFrame.SelectedIndex = 0

        msOutputFile = oIni.LoadData("Strategy Wizard", "OutputFile", "StrategyWizard.txt")
        mbAppendToFile = oIni.LoadData("Strategy Wizard", "AppendToFile", True)
        mbAutomatic = oIni.LoadData("Strategy Wizard", "AutomaticFile", False)
        mbExhaustive = oIni.LoadData("Strategy Wizard", "Exhaustive", True)
        mbPerformanceStats = oIni.LoadData("Strategy Wizard", "PerformanceStats", True)
        msSimulationMethod = oIni.LoadData("Strategy Wizard", "PortfolioSimulationMethod", "")
        ' Colors are stored as ARGB integers. The label's current color is the default when no key
        ' exists.
        lbl3dColor1.BackColor = Color.FromArgb(oIni.LoadData("Strategy Wizard", "3DColor1", lbl3dColor1.BackColor.ToArgb))
        lbl3dColor2.BackColor = Color.FromArgb(oIni.LoadData("Strategy Wizard", "3DColor2", lbl3dColor2.BackColor.ToArgb))

        ' The key names differ from the field names ("Randomization" holds nMutation,
        ' "SearchRandomization" holds nRandomization), as the fast search writes them.
        mtFastSearchSettings = New ctlFastSearchSettings.TypeFastSearchSettings
        mtFastSearchSettings.nPopulationSize = oIni.LoadData("Strategy Wizard", "Candidates", 25)
        mtFastSearchSettings.nRandomization = oIni.LoadData("Strategy Wizard", "SearchRandomization", 80)
        mtFastSearchSettings.nMutation = oIni.LoadData("Strategy Wizard", "Randomization", 10)
        mtFastSearchSettings.bManualStop = oIni.LoadData("Strategy Wizard", "ManualStop", False)
        mtFastSearchSettings.nMaxIterations = oIni.LoadData("Strategy Wizard", "MaxIterations", 10000)
        mtFastSearchSettings.nMinTrades = oIni.LoadData("Strategy Wizard", "MinTrades", 10)
        ' MaxDrawDown defaults to 50 and MaxDeviation to 100.
        mtFastSearchSettings.fMaxDrawdown = oIni.LoadData("Strategy Wizard", "MaxDrawDown", 50)
        mtFastSearchSettings.fMaxDeviation = oIni.LoadData("Strategy Wizard", "MaxDeviation", 100)
        mtFastSearchSettings.nReinitialize = oIni.LoadData("Strategy Wizard", "Reinitialize", 5000)
        mtFastSearchSettings.nFitness = oIni.LoadData("Strategy Wizard", "Function", CStatistics.enuFitnessType.enuProfitFactor)
        mtFastSearchSettings.nDeviationFunction = oIni.LoadData("Strategy Wizard", "DeviationFunction", CStatistics.enuFitnessType.enuProfitFactor)

        ' A paused run keeps the optimizer (and its state) it was paused with.
        If Not moExperiment.Paused Then moExperiment.Optimizer = If(mbExhaustive, CType(New COptimizerExhaustive, COptimizerBase), New COptimizerFastSearch(oIni))
        ' Disposed only after COptimizerFastSearch has been given the ini.
        oIni.Dispose()
    End Sub

    ' Every key written here is read back by LoadUI.
    Private Sub SaveUI(ByVal sPath As String)
        ' sPath is the experiment's results file, so these settings travel with the results.
        Dim oIni As New OTUtility2016.CIni(sPath, "Ini")
        Dim nPeriodicity, nBasePeriodicity As DrasaDex.enuPeriodicity
        Dim nCompression, nBaseCompression As Short
        Dim sParameters As String = ""

        oIni.SaveFormPosition(Me)
        oIni.SaveData("Strategy Wizard", "Strategy", cmbStrategy.Text)
        ' The five timeframe keys are written only when the combo text parses. Otherwise the
        ' previously stored timeframe stays in the file.
        If CPeriod.GetTimeframe(cmbTimeFrame.Text, CPeriod.enuCPeriodDescription.Compact, nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParameters) Then
            ' Enums are stored as integers, matching the defaults LoadUI passes.
            oIni.SaveData("Strategy Wizard", "Periodicity", CInt(nPeriodicity))
            oIni.SaveData("Strategy Wizard", "Compression", nCompression)
            oIni.SaveData("Strategy Wizard", "BasePeriodicity", CInt(nBasePeriodicity))
            oIni.SaveData("Strategy Wizard", "BaseCompression", nBaseCompression)
            oIni.SaveData("Strategy Wizard", "Parameters", sParameters)
        End If
        oIni.SaveData("Strategy Wizard", "OutputFile", msOutputFile)
        oIni.SaveData("Strategy Wizard", "AppendToFile", mbAppendToFile)
        oIni.SaveData("Strategy Wizard", "AutomaticFile", mbAutomatic)
        oIni.SaveData("Strategy Wizard", "Exhaustive", mbExhaustive)
        oIni.SaveData("Strategy Wizard", "PerformanceStats", mbPerformanceStats)
        oIni.SaveData("Strategy Wizard", "PortfolioSimulationMethod", msSimulationMethod)
        oIni.SaveData("Strategy Wizard", "3DColor1", lbl3dColor1.BackColor.ToArgb)
        oIni.SaveData("Strategy Wizard", "3DColor2", lbl3dColor2.BackColor.ToArgb)

        oIni.SaveData("Strategy Wizard", "Candidates", mtFastSearchSettings.nPopulationSize)
        oIni.SaveData("Strategy Wizard", "SearchRandomization", mtFastSearchSettings.nRandomization)
        oIni.SaveData("Strategy Wizard", "Randomization", mtFastSearchSettings.nMutation)
        oIni.SaveData("Strategy Wizard", "ManualStop", mtFastSearchSettings.bManualStop)
        oIni.SaveData("Strategy Wizard", "MaxIterations", mtFastSearchSettings.nMaxIterations)
        oIni.SaveData("Strategy Wizard", "MinTrades", mtFastSearchSettings.nMinTrades)
        oIni.SaveData("Strategy Wizard", "MaxDrawDown", mtFastSearchSettings.fMaxDrawdown)
        oIni.SaveData("Strategy Wizard", "MaxDeviation", mtFastSearchSettings.fMaxDeviation)
        oIni.SaveData("Strategy Wizard", "Reinitialize", mtFastSearchSettings.nReinitialize)
        oIni.SaveData("Strategy Wizard", "Function", CInt(mtFastSearchSettings.nFitness))
        oIni.SaveData("Strategy Wizard", "DeviationFunction", CInt(mtFastSearchSettings.nDeviationFunction))
        oIni.Dispose()
    End Sub

    ' An empty experiment in the results file last used (AppPath\StrategyWizard\StrategyWizard.otd at first).
    Private Sub NewExperiment()
        ' The global ini remembers the last results file. An empty value falls back to the default
        ' path.
        Dim sPath As String = goGlobals.goIni.LoadData("Strategy Wizard", "ResultsPath", "")
        If sPath.Length = 0 Then sPath = AppPath() & CExperiment.SWDIR & "\StrategyWizard.otd"
        moExperiment = New CExperiment
        moExperiment.SetPath(sPath)
        ' An empty array rather than Nothing, so the experiment starts with no parameters.
        moExperiment.maoParameters = New CParam() {}
        ' A default until LoadUI replaces it, unless the loaded experiment is paused.
        moExperiment.Optimizer = New COptimizerExhaustive
        ' Creates mdtStatistics, which InitGrid, Initialize2DChartUI and the mouse-move handlers
        ' read.
        moExperiment.InitializeDataTables()
    End Sub

    ' Hands the chosen strategy, timeframe and output settings to the experiment.
    Private Sub SetExperimentInfo()
        Dim nPeriodicity, nBasePeriodicity As DrasaDex.enuPeriodicity
        Dim nCompression, nBaseCompression As Short
        Dim sParameters As String = ""

        ' If the combo text does not parse as a timeframe, the experiment keeps its previous
        ' periodicity, compression and period parameters.
        If CPeriod.GetTimeframe(cmbTimeFrame.Text, CPeriod.enuCPeriodDescription.Compact, nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParameters) Then
            moExperiment.Periodicity = nPeriodicity
            moExperiment.Compression = nCompression
            moExperiment.BasePeriodicity = nBasePeriodicity
            moExperiment.BaseCompression = nBaseCompression
            moExperiment.PeriodParameters = sParameters
        End If
        moExperiment.Strategy = cmbStrategy.Text
        ' Example: with performance stats on, SimulationMethod is "". Experiment_Progress then
        ' writes BT APR from fROI * 100 and leaves BT ROI blank.
        moExperiment.SimulationMethod = If(mbPerformanceStats, "", msSimulationMethod)
        moExperiment.CSVOutputPath = msOutputFile
        moExperiment.AutomaticFile = mbAutomatic
        moExperiment.AppendToFile = mbAppendToFile
    End Sub

    ' The 2D chart's choices: a parameter, a result column, the point shape.
    Private Sub Initialize2DChartUI()
        cmbParam1.Items.Clear()
        For i As Integer = 0 To moExperiment.Count - 1
            ' Combo positions match parameter indexes.
            cmbParam1.Items.Add(moExperiment(i).FullName)
        Next
        If cmbParam1.Items.Count > 0 Then cmbParam1.SelectedIndex = 0
        cmbOutput.Items.Clear()
        For Each oCol As DataColumn In moExperiment.mdtStatistics.Columns
            ' "Parameters" also starts with "Param", so the joined text column is left out along
            ' with the numbered "Param n" columns.
            If Not oCol.Caption.StartsWith("Param") Then cmbOutput.Items.Add(oCol.Caption)
        Next
        ' Filled only the first time, so a later call keeps the user's shape and style choices.
        If cmbShape.Items.Count = 0 Then
            cmbShape.Items.AddRange([Enum].GetNames(GetType(SymbolShapeEnum)))
            ' The enum value of Dot is used as the list index.
            cmbShape.SelectedIndex = SymbolShapeEnum.Dot
        End If
        If cmbStyle.Items.Count = 0 Then
            cmbStyle.Items.AddRange([Enum].GetNames(GetType(Chart3DTypeEnum)))
            cmbStyle.SelectedIndex = 0
        End If
    End Sub

End Class
