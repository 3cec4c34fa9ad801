' Builds and runs the strategy maker form. Initialize creates the working folders, binds to the
' shared strategy manager and fills the strategy and timeframe combos. It then creates and loads
' an experiment, sets up the statistics grid and restores saved choices, so the combos must be
' filled before LoadUI can match saved text against their items. LoadUI and SaveUI mirror each
' other over the "Strategy Maker" section of an ini stored with the experiment, and
' SetExperimentInfo copies the current combo choices into moExperiment. Calculate2DAvg and
' Calculate3DAvg average result values for each distinct parameter value or value pair for
' charting.
Imports OTUtility2016
Imports DrasaDex
Imports OTVotingEngine2016
Imports C1.Win.C1Chart3D
Imports OTReportingEngine2016
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports C1.Win.C1Chart

Partial Friend Class frmStrategyMaker
    Inherits DrasaDex.frmBase

    'controls which have special language conversion requirements
    Private WithEvents moGridStatistics As OTUtility2016.CGrid

    ''' <summary>
    ''' Sizes the strategy selector control to match its label so it fits the layout.
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()
        ' Add any initialization after the InitializeComponent() call.
        ctlStrategySelector.SetControlSize(lblctlStrategySelector)
    End Sub
    ''' <summary>
    ''' Order matters here: the combos are filled before the experiment and UI state are restored,
    ''' and the experiment must exist before InitGrid reads its statistics table.
    ''' </summary>
    Public Sub Initialize(ByVal nNumSymbols As Integer)

        Dim tAnalyze As DrasaDex.TypeAnalyzeSettings
        Dim sStrategy As String
        Dim bAutomatic As Boolean

        ' The busy cursor set here is released by goMouse.Done at the end of this method.
        goMouse.Busy()
        goProcess.PauseQueue(True)

        mnNumSymbols = nNumSymbols

        ' Fills tAnalyze with the profile's analysis settings, which are kept in mtSettings below.
        goProfile.GetAnalyzeSettings(Nothing, -100, 0, tAnalyze)

        ' Dir returns an empty string when the folder is missing, so each level is created only if
        ' absent; the parent is created first because MkDir needs it.
        If Len(Dir(AppPath & "\StrategyMaker", FileAttribute.Directory)) = 0 Then
            MkDir(AppPath & "\StrategyMaker")
        End If
        If Len(Dir(AppPath & "\StrategyMaker\Strategies", FileAttribute.Directory)) = 0 Then
            MkDir(AppPath & "\StrategyMaker\Strategies")
        End If

        ' The form works against the shared voting engine instance rather than a private strategy
        ' manager.
        moStrategyMgr = goVote


        ' Both helpers are created late-bound by ProgID and used only through their interfaces.
        moOTWalkforward = CType(CreateObject("OT2016.CCtrlWalkforward"), IOTWalkForward)
        moOTSignalWatch = CType(CreateObject("OT2016.CCtrlSignalWatch"), IOTSignalWatch)

        mtSettings = tAnalyze

        msStrategyRoot = AppPath & "\Strategies\"

        moStrategyMgr.GetStrategyNames(masEnabledStrategies)

        c1cOutput2D.ChartGroups(0).ChartData.SeriesList.Clear()

        ' The vertical scroll bar is inverted into an X rotation, so a scroll value of 30 gives a
        ' 60 degree tilt.
        c1cOutput3D.ChartArea.View.RotationX = 90 - vscZAxis.Value
        c1cOutput3D.ChartArea.View.RotationZ = hscRotate.Value

        Update3DChart()

        InitStrategies(moStrategyMgr)
        InitTimeFrames(moStrategyMgr)

        ' With no strategies listed, the selector is still initialized, with empty names, so
        ' SelectedStrategy below has something to read.
        If cmbStrategy.Items.Count = 0 Then
            ctlStrategySelector.Initialize("", "", moStrategyMgr)
        End If

        ' SelectedStrategy also returns the automatic flag ByRef, and InitFlowChart uses both.
        sStrategy = ctlStrategySelector.SelectedStrategy(bAutomatic)
        InitFlowChart(False, sStrategy, bAutomatic)

        ' NewExperiment must run before LoadExperiment because it creates the object and its data
        ' tables.
        NewExperiment()

        moExperiment.LoadExperiment()
        ' Reapplies the combo choices to the experiment after loading.
        SetExperimentInfo()

        Initialize2DChartUI()
        Initialize3DChartUI()
        InitGrid()

        LoadUI()
        UpdateUI()

        'tidy up unwanted tabs
        tabStrategyMaker.TabPages.RemoveAt(3)
        ' The higher index is removed first, so removing index 2 afterwards still targets the
        ' original third tab.
        tabStrategyMaker.TabPages.RemoveAt(2)


        TranslateForm()
        goMouse.Done()

    End Sub

    ''' <summary>
    ''' The grid binds to a DataView over the experiment's statistics table, so the table must exist
    ''' and be filled by then.
    ''' </summary>
    Private Sub InitGrid()


        Dim ini As New OTUtility2016.CIni(moExperiment.Path, "Ini")
        Dim i As Integer
        Dim col As C1DisplayColumn

        ' CGrid sets up the grid's shared look, and the CGrid wrapper kept in moGridStatistics
        ' adds simple multi-row selection on top of it.
        CGrid.InitGrid(tdbStatistics)
        moGridStatistics = New CGrid(tdbStatistics, OTUtility2016.CGrid.enuMultiSelect.Simple, True)

        tdbStatistics.MultiSelect = MultiSelectEnum.Simple
        tdbStatistics.AllowRowSelect = True
        tdbStatistics.AllowAddNew = False
        tdbStatistics.AllowDelete = False
        tdbStatistics.AllowUpdate = False

        ' Every column starts at width 55; LoadGrid may replace these with widths saved in the
        ' experiment ini.
        Dim lwidths(moExperiment.mdtStatistics.Columns.Count - 1) As Integer
        For i = 0 To lwidths.Length - 1
            lwidths(i) = 55
        Next
        mdvStatistics = New DataView(moExperiment.mdtStatistics)
        tdbStatistics.SetDataBinding(mdvStatistics, "", False)
        OTUtility2016.CGrid.LoadGrid(ini, tdbStatistics, lwidths)

        ' Visibility is stored per column under "Column_" plus the column name, and the grid's
        ' current visibility is the default, so a column not found in the ini keeps its state.
        For Each col In tdbStatistics.Splits(0).DisplayColumns
            col.Visible = ini.LoadData("Strategy Maker", "Column_" & col.Name, col.Visible)
        Next
        ini.Dispose()

        tdbStatistics.Refresh()

        ' With NumberFormat "FormatText Event", the grid raises its FormatText event for these
        ' columns, so their display text comes from that handler rather than a format string.
        tdbStatistics.Columns("BT ROI").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT ROI").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("BT Prof %").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT Prof %").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("BT WDD").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT WDD").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("BT APR").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT APR").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("BT HR").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT HR").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("BT PPT").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT PPT").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("BT Avg Win").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT Avg Win").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("BT Avg Loss").NumberFormat = "FormatText Event"
        tdbStatistics.Columns("FT Avg Loss").NumberFormat = "FormatText Event"


    End Sub

    ''' <summary>
    ''' Restores the form and experiment settings from the experiment's ini; a missing key falls
    ''' back to the default given in each LoadData call.
    ''' </summary>
    Private Sub LoadUI()

        Dim ini As New OTUtility2016.CIni(moExperiment.Path, "Ini")
        Dim period As CPeriod
        Dim sParams As String
        Dim nPeriodicity As DrasaDex.enuPeriodicity
        Dim nCompression As Short
        Dim nBasePeriodicity As DrasaDex.enuPeriodicity
        Dim nBaseCompression As Short

        ini.RestoreFormPosition(Me, Me.Location, Me.Size)


        ' A paused experiment puts the buttons into resume mode: Run shows "Resume", Pause and
        ' Edit Settings are disabled, Stop is enabled, and the template and strategy frames are
        ' locked.
        If moExperiment.Paused Then
            cmdRun.Text = DrasaDex.modLocalize.TL("Resume")
            moExperiment.Paused = True
            moExperiment.SaveExperiment(False)
            cmdPause.Enabled = False
            cmdEditSettings.Enabled = False
            cmdStop.Enabled = True
            fraTemplate.Enabled = False
            fraStrategy.Enabled = False
        End If

        ' Setting Text selects a matching item when one exists; if the saved name is no longer
        ' listed, SelectedIndex stays -1 and the first strategy is chosen instead.
        cmbStrategy.Text = ini.LoadData("Strategy Maker", "Strategy", "Default")
        If cmbStrategy.Items.Count > 0 AndAlso cmbStrategy.SelectedIndex < 0 Then
            cmbStrategy.SelectedIndex = 0
        End If

        moExperiment.CSVOutputPath = ini.LoadData("Strategy Maker", "OutputFile", "StrategyMaker.txt")

        nPeriodicity = ini.LoadData("Strategy Maker", "Periodicity", DrasaDex.enuPeriodicity.enuPeriodDaily)
        nCompression = ini.LoadData("Strategy Maker", "Compression", 1)
        nBasePeriodicity = ini.LoadData("Strategy Maker", "BasePeriodicity", DrasaDex.enuPeriodicity.enuPeriodDaily)
        nBaseCompression = ini.LoadData("Strategy Maker", "BaseCompression", 1)
        sParams = ini.LoadData("Strategy Maker", "Parameters", "")
        ' The saved periodicity, compression and parameter string are rebuilt into a CPeriod so
        ' its Description can be matched against the timeframe combo's items.
        period = New CPeriod(nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParams)

        If Not period Is Nothing Then
            cmbTimeFrame.Text = period.Description
        End If
        ' Same fallback as the strategy combo: an unmatched saved timeframe selects the first
        ' listed one.
        If cmbTimeFrame.Items.Count > 0 AndAlso cmbTimeFrame.SelectedIndex < 0 Then
            cmbTimeFrame.SelectedIndex = 0
        End If

        chkAutomatic.Checked = ini.LoadData("Strategy Maker", "Automatic", False)
        msOutputFile = ini.LoadData("Strategy Maker", "OutputFile", "StrategyWizard.txt")
        mbAppendToFile = ini.LoadData("Strategy Maker", "AppendToFile", True)
        mbAutomatic = ini.LoadData("Strategy Maker", "AutomaticFile", False)
        mbExhaustive = ini.LoadData("Strategy Maker", "Exhaustive", True)
        mbPerformanceStats = ini.LoadData("Strategy Maker", "PerformanceStats", True)
        msSimulationMethod = ini.LoadData("Strategy Maker", "PortfolioSimulationMethod", "")

        ' The Exhaustive flag picks the optimizer; the fast-search optimizer also receives the ini
        ' to read its own settings.
        If mbExhaustive Then
            moExperiment.Optimizer = New CMakerOptimizerExhaustive()
        Else
            moExperiment.Optimizer = New CMakerOptimizerFastSearch(ini)
        End If

        ' The fast-search defaults apply when a key is missing, for example a population of 25
        ' candidates and at most 10000 iterations.
        mtFastSearchSettings = New ctlFastSearchSettings.TypeFastSearchSettings
        mtFastSearchSettings.nPopulationSize = ini.LoadData("Strategy Maker", "Candidates", 25)
        mtFastSearchSettings.nRandomization = ini.LoadData("Strategy Maker", "SearchRandomization", 80)
        mtFastSearchSettings.nMutation = ini.LoadData("Strategy Maker", "Randomization", 10)
        mtFastSearchSettings.bManualStop = ini.LoadData("Strategy Maker", "ManualStop", False)
        mtFastSearchSettings.nMaxIterations = ini.LoadData("Strategy Maker", "MaxIterations", 10000)
        mtFastSearchSettings.nMinTrades = ini.LoadData("Strategy Maker", "MinTrades", 10)
        mtFastSearchSettings.fMaxDrawdown = ini.LoadData("Strategy Maker", "MaxDrawDown", 50)
        mtFastSearchSettings.fMaxDeviation = ini.LoadData("Strategy Maker", "MaxDeviation", 100)
        mtFastSearchSettings.nReinitialize = ini.LoadData("Strategy Maker", "Reinitialize", 5000)
        mtFastSearchSettings.nFitness = ini.LoadData("Strategy Maker", "Function", CStatistics.enuFitnessType.enuProfitFactor)
        mtFastSearchSettings.nDeviationFunction = ini.LoadData("Strategy Maker", "DeviationFunction", CStatistics.enuFitnessType.enuProfitFactor)


        ini.Dispose()

    End Sub
    ''' <summary>
    ''' Writes the same keys LoadUI reads, under the same section, to the ini at sPath, so a later
    ''' LoadUI on that path restores this state.
    ''' </summary>
    Private Sub SaveUI(ByVal sPath As String)

        Dim ini As New OTUtility2016.CIni(sPath, "Ini")
        Dim nPeriodicity As DrasaDex.enuPeriodicity
        Dim nCompression As Short
        Dim nBasePeriodicity As DrasaDex.enuPeriodicity
        Dim nBaseCompression As Short
        Dim sParamString As String

        ini.SaveFormPosition(Me)

        ini.SaveData("Strategy Maker", "Strategy", cmbStrategy.Text)
        ini.SaveData("Strategy Maker", "OutputFile", moExperiment.CSVOutputPath)

        ' Parses the compact timeframe description back into its periodicity, compression, base
        ' values and parameters, the reverse of the CPeriod.Description used in LoadUI.
        CPeriod.GetTimeframe(cmbTimeFrame.Text, CPeriod.enuCPeriodDescription.Compact, nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParamString)
        ini.SaveData("Strategy Maker", "Periodicity", nPeriodicity)
        ini.SaveData("Strategy Maker", "Compression", nCompression)
        ini.SaveData("Strategy Maker", "BasePeriodicity", nBasePeriodicity)
        ini.SaveData("Strategy Maker", "BaseCompression", nBaseCompression)
        ini.SaveData("Strategy Maker", "Parameters", sParamString)
        ini.SaveData("Strategy Maker", "Automatic", chkAutomatic.Checked)

        ini.SaveData("Strategy Maker", "Exhaustive", mbExhaustive)
        ini.SaveData("Strategy Maker", "PerformanceStats", mbPerformanceStats)
        ini.SaveData("Strategy Maker", "PortfolioSimulationMethod", msSimulationMethod)


        ini.SaveData("Strategy Maker", "OutputFile", msOutputFile)
        ini.SaveData("Strategy Maker", "AutomaticFile", mbAutomatic)
        ini.SaveData("Strategy Maker", "AppendToFile", mbAppendToFile)

        ini.SaveData("Strategy Maker", "Candidates", mtFastSearchSettings.nPopulationSize)
        ini.SaveData("Strategy Maker", "SearchRandomization", mtFastSearchSettings.nRandomization)
        ini.SaveData("Strategy Maker", "Randomization", mtFastSearchSettings.nMutation)
        ini.SaveData("Strategy Maker", "ManualStop", mtFastSearchSettings.bManualStop)
        ini.SaveData("Strategy Maker", "MaxIterations", mtFastSearchSettings.nMaxIterations)
        ini.SaveData("Strategy Maker", "MinTrades", mtFastSearchSettings.nMinTrades)
        ini.SaveData("Strategy Maker", "MaxDrawDown", mtFastSearchSettings.fMaxDrawdown)
        ini.SaveData("Strategy Maker", "MaxDeviation", mtFastSearchSettings.fMaxDeviation)
        ini.SaveData("Strategy Maker", "Reinitialize", mtFastSearchSettings.nReinitialize)
        ini.SaveData("Strategy Maker", "Function", mtFastSearchSettings.nFitness)
        ini.SaveData("Strategy Maker", "DeviationFunction", mtFastSearchSettings.nDeviationFunction)


        ' Saves the grid layout so LoadGrid can restore column widths on the next InitGrid.
        CGrid.SaveGrid(ini, tdbStatistics)

        ini.Dispose()

    End Sub

    ''' <summary>
    ''' Replaces the current experiment with a fresh one, prepares its tables, loads its run
    ''' settings and stamps it with the combo choices.
    ''' </summary>
    Private Sub NewExperiment()

        moExperiment = New CMakerExperiment

        moExperiment.InitializeDataTables()
        moExperiment.LoadRunSettings()
        SetExperimentInfo()

    End Sub
    ''' <summary>
    ''' Copies the timeframe and strategy combo choices into the experiment; only periodicity and
    ''' compression are stored, and the base values and parameter string are parsed but not used.
    ''' </summary>
    Private Sub SetExperimentInfo()

        Dim nPeriodicity As DrasaDex.enuPeriodicity
        Dim nCompression As Short
        Dim nBasePeriodicity As DrasaDex.enuPeriodicity
        Dim nBaseCompression As Short
        Dim sParamString As String

        CPeriod.GetTimeframe(cmbTimeFrame.Text, CPeriod.enuCPeriodDescription.Compact, nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParamString)


        moExperiment.Periodicity = nPeriodicity
        moExperiment.Compression = nCompression
        moExperiment.Strategy = cmbStrategy.Text
        ' With performance stats on, the simulation method is cleared; otherwise the experiment
        ' keeps the method it already has.
        moExperiment.SimulationMethod = TIIf(mbPerformanceStats, "", moExperiment.SimulationMethod)

    End Sub
    ''' <summary>
    ''' Gives outside code the current experiment; assigning it only swaps the reference and does
    ''' not redraw the grid or charts.
    ''' </summary>
    Public Property Experiment() As CMakerExperiment
        Get
            Return moExperiment
        End Get
        Set(ByVal Value As CMakerExperiment)
            moExperiment = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the strategy combo from the manager's list and selects the first entry; an empty
    ''' list leaves the combo empty with no selection.
    ''' </summary>
    Public Sub InitStrategies(ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager)

        Dim asStrategies() As String
        Dim i As Integer

        oStrategyMgr.GetStrategyNames(asStrategies)

        cmbStrategy.Items.Clear()

        If asStrategies.Length > 0 Then
            For i = 0 To asStrategies.Length - 1
                cmbStrategy.Items.Add(asStrategies(i))
            Next
            cmbStrategy.SelectedIndex = 0
        End If


    End Sub
    ''' <summary>
    ''' PCArrays returns parallel periodicity and compression arrays, and only periods flagged for
    ''' analysis are offered in the timeframe combo.
    ''' </summary>
    Public Sub InitTimeFrames(ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager)

        Dim oPeriod As CPeriod
        Dim anPeriodicities() As DrasaDex.enuPeriodicity
        Dim anCompressions() As Short
        Dim i As Integer

        oStrategyMgr.PCArrays(anPeriodicities, anCompressions)

        cmbTimeFrame.Items.Clear()

        For i = 0 To anPeriodicities.Length - 1
            oPeriod = oStrategyMgr.Period(anPeriodicities(i), anCompressions(i))
            If oPeriod.Analyze Then
                cmbTimeFrame.Items.Add(OTUtility2016.CProfile.GetPeriodDescription(anPeriodicities(i), anCompressions(i)))
            End If
        Next

    End Sub

    Private Sub Initialize2DChartUI()

    End Sub
    Private Sub Update2DChart()


    End Sub
    ''' <summary>
    ''' Averages Y for each distinct X. SortedList keeps keys ascending, so the output X values come
    ''' back sorted; for example X {1,2,1} with Y {4,6,8} gives X {1,2} and Y {6,6}. Empty input
    ''' gives empty output arrays.
    ''' </summary>
    Private Sub Calculate2DAvg(ByVal afX() As Single, ByVal afY() As Single, ByRef afXAvg() As Single, ByRef afYAvg() As Single)

        Dim tXY As New SortedList(Of Single, Single)
        Dim tXY2 As New SortedList(Of Single, Integer)
        Dim i As Integer

        For i = 0 To afX.Length - 1
            If Not tXY.ContainsKey(afX(i)) Then
                tXY.Add(afX(i), afY(i))
                tXY2.Add(afX(i), 1)
            Else
                tXY(afX(i)) = tXY(afX(i)) + afY(i)
                tXY2(afX(i)) = tXY2(afX(i)) + 1
            End If
        Next


        ReDim afXAvg(tXY.Count - 1)
        ReDim afYAvg(tXY.Count - 1)
        For i = 0 To tXY.Count - 1
            afXAvg(i) = tXY.Keys.Item(i)
            afYAvg(i) = tXY(afXAvg(i)) / tXY2(afXAvg(i))
        Next

    End Sub
    Private Sub Initialize3DChartUI()

    End Sub
    Private Sub Update3DChart()


    End Sub
    ''' <summary>
    ''' Sets up the 3D chart style and fixes both axis ranges to the two parameters' ranges.
    ''' </summary>
    Private Sub Set3DChartDefaults(ByVal oParam1 As CParam, ByVal oParam2 As CParam)

        Dim lColor As System.Drawing.Color
        Dim i As Integer

        c1cOutput3D.Footer.Visible = True
        c1cOutput3D.Footer.Text = " " & vbCrLf & " "

        ' The style combo's index is used directly as the chart type, so its items must follow the
        ' order of the chart type values.
        c1cOutput3D.ChartGroups(0).ChartType = cmbStyle.SelectedIndex


        c1cOutput3D.ChartGroups(0).Contour.IsContoured = False
        c1cOutput3D.ChartGroups(0).Contour.IsZoned = True
        c1cOutput3D.ChartGroups(0).Elevation.MeshTopColor = Color.FromArgb(64, 20, 20, 20)
        c1cOutput3D.ChartGroups(0).Elevation.MeshBottomColor = Color.FromArgb(64, 20, 20, 20)
        c1cOutput3D.ChartArea.View.TextRotation = C1.Win.C1Chart3D.TextRotationEnum.vbRotationNone
        c1cOutput3D.ChartGroups(0).Surface.ColumnMeshFilter = 0
        c1cOutput3D.ChartGroups(0).Surface.RowMeshFilter = 0


        c1cOutput3D.ChartGroups(0).Contour.ZoneMethod = 0
        c1cOutput3D.ChartGroups(0).Contour.NumLevels = 40
        For i = 0 To c1cOutput3D.ChartGroups(0).Contour.NumLevels - 1
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.LineStyle.Color = Color.Black
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.LineStyle.Pattern = 0
            ' Blends linearly from the first colour label to the second across the 40 levels; with
            ' red values of 0 and 200, level 0 gives 0, level 20 gives 100 and level 39 gives 195.
            lColor = Color.FromArgb(255, CByte((40 - i) / 40 * lbl3dColor1.BackColor.R + i / 40 * lbl3dColor2.BackColor.R), CByte((40 - i) / 40 * lbl3dColor1.BackColor.G + i / 40 * lbl3dColor2.BackColor.G), CByte((40 - i) / 40 * lbl3dColor1.BackColor.B + i / 40 * lbl3dColor2.BackColor.B))
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.FillColor = lColor
        Next


        c1cOutput3D.ChartArea.AxisX.AutoMax = False
        c1cOutput3D.ChartArea.AxisX.AutoMin = False
        ' Each axis is padded by half an increment so the cells sit centred on the tested values;
        ' min 10, max 20 and increment 5 give an axis from 7.5 to 22.5.
        c1cOutput3D.ChartArea.AxisX.Min = oParam1.fMin - oParam1.fIncrement / 2
        c1cOutput3D.ChartArea.AxisX.Max = oParam1.fMax + oParam1.fIncrement / 2
        c1cOutput3D.ChartArea.AxisX.Text = oParam1.ShortName
        c1cOutput3D.ChartArea.AxisX.AnnoRotated = False

        c1cOutput3D.ChartArea.AxisY.AutoMax = False
        c1cOutput3D.ChartArea.AxisY.AutoMin = False
        c1cOutput3D.ChartArea.AxisY.Min = oParam2.fMin - oParam2.fIncrement / 2
        c1cOutput3D.ChartArea.AxisY.Max = oParam2.fMax + oParam2.fIncrement / 2
        c1cOutput3D.ChartArea.AxisY.Text = oParam2.ShortName
        c1cOutput3D.ChartArea.AxisY.AnnoRotated = False

        c1cOutput3D.ChartArea.AxisZ.Text = cmb3DOutput.Text
        c1cOutput3D.ChartArea.AxisZ.AnnoRotated = True

    End Sub

    ''' <summary>
    ''' Averages Z for each distinct (X,Y) pair and places each average into a grid indexed by
    ''' parameter steps. Cells with no data keep HOLEVALUE. Returns False without filling the grid
    ''' when it would exceed 1000 cells.
    ''' </summary>
    Private Function Calculate3DAvg(ByVal oParam1 As CParam, ByVal oParam2 As CParam, ByVal afX() As Single, ByVal afY() As Single, ByVal afZ() As Single, ByRef afZAvg(,) As Single) As Boolean

        Dim tXY As New SortedList(Of String, System.Drawing.PointF)
        Dim tXYZ As New SortedList(Of String, Single)
        Dim tXY2 As New SortedList(Of String, Integer)
        Dim tPoint As System.Drawing.PointF
        Dim sKey As String
        Dim nStep1 As Double
        Dim lXMaxSteps As Integer
        Dim lXStep As Integer
        Dim lYMaxSteps As Integer
        Dim lYStep As Integer
        Dim i As Integer

        For i = 0 To afX.Length - 1
            ' The key is built from both values' text, so the same pair from different runs falls
            ' into one bucket.
            sKey = afX(i).ToString & "_" & afY(i).ToString
            If Not tXYZ.ContainsKey(sKey) Then
                tXYZ.Add(sKey, afZ(i))
                tXY2.Add(sKey, 1)
                tXY.Add(sKey, New Drawing.PointF(afX(i), afY(i)))
            Else
                tXYZ(sKey) = tXYZ(sKey) + afZ(i)
                tXY2(sKey) = tXY2(sKey) + 1
            End If
        Next

        '******************************************************************
        'set the step size for each axis
        '******************************************************************
        If oParam1.fIncrement <> 0 AndAlso 1 + (oParam1.fMax - oParam1.fMin) / oParam1.fIncrement < Integer.MaxValue Then
            lXMaxSteps = 1 + CInt((oParam1.fMax - oParam1.fMin) / oParam1.fIncrement)
        Else
            lXMaxSteps = 1
        End If

        If oParam2.fIncrement <> 0 AndAlso 1 + (oParam2.fMax - oParam2.fMin) / oParam2.fIncrement < Integer.MaxValue Then
            lYMaxSteps = 1 + CInt((oParam2.fMax - oParam2.fMin) / oParam2.fIncrement)
        Else
            lYMaxSteps = 1
        End If


        ' The product is taken in Double so the size check itself cannot overflow; for example 40
        ' by 30 steps gives 1200 cells and the function returns False.
        nStep1 = 1.0 * lXMaxSteps * lYMaxSteps
        If nStep1 > 1000 Then
            Calculate3DAvg = False
            Return False
        End If

        ReDim afZAvg(lXMaxSteps - 1, lYMaxSteps - 1)
        For lXStep = 0 To lXMaxSteps - 1
            For lYStep = 0 To lYMaxSteps - 1
                afZAvg(lXStep, lYStep) = HOLEVALUE
            Next
        Next

        For Each sKey In tXYZ.Keys

            tPoint = tXY(sKey)

            If oParam1.fIncrement <> 0 Then
                ' The step index is (value - min) / increment, rounded on conversion to Integer,
                ' so 15 with min 10 and increment 5 maps to index 1.
                lXStep = (tPoint.X - oParam1.fMin) / oParam1.fIncrement
            Else
                lXStep = 0
            End If
            If oParam2.fIncrement <> 0 Then
                lYStep = (tPoint.Y - oParam2.fMin) / oParam2.fIncrement
            Else
                lYStep = 0
            End If

            ' Points that fall outside the grid, such as values below the parameter minimum, are
            ' skipped rather than raising an index error.
            If lXStep >= 0 AndAlso lYStep >= 0 AndAlso lXStep <= afZAvg.GetUpperBound(0) AndAlso lYStep <= afZAvg.GetUpperBound(1) Then
                afZAvg(lXStep, lYStep) = tXYZ(sKey) / tXY2(sKey)
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Refreshes the displayed experiment, both charts and the grid.
    ''' </summary>
    Private Sub UpdateUI()

        DisplayExperiment()
        Update2DChart()
        Update3DChart()

        tdbStatistics.Refresh()

    End Sub
End Class
