' Charts a strategy experiment's results and drives a search run on this form. Update2DChart and
' Update3DChart read the chosen "Param n" columns and an output column from the experiment's
' statistics table into arrays. Repeated points are averaged by Calculate2DAvg or gridded by
' Calculate3DAvg, and the result goes to the chart controls. Run saves the UI, reloads the
' experiment, reads the child controls' settings and then executes. Progress handlers are attached
' only while it executes, and controls are restored afterwards. The Run, Pause, timeframe and
' close handlers share moExperiment and save it in a set order.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports C1.Win
Imports C1.Win.C1Chart
Imports C1.Win.C1Chart3D
Imports DrasaDex
Imports System.Data
Imports OTUtility2016

Partial Friend Class frmStrategyFinder
    Inherits frmBase


    ''' <summary>
    ''' Plots each statistics row as one unconnected point: X is the selected parameter's value and
    ''' Y is the selected output. It can add a second series of per-X averages.
    ''' </summary>
    Private Sub Update2DChart()
        Dim adY() As Single
        Dim adX() As Single
        Dim adYAvg() As Single
        Dim adXAvg() As Single
        Dim oData As ChartDataSeries
        Dim oAvgData As ChartDataSeries
        Dim oParam As New CParam

        ' The arrays start empty, so CopyDataIn still gets valid (empty) data when any check below
        ' fails and no rows are read.
        adX = New Single() {}
        adY = New Single() {}

        c1cOutput2D.ChartGroups(0).ChartData.SeriesList.Clear()
        c1cOutput2D.Footer.Visible = True
        c1cOutput2D.Footer.Text = " "

        'HACK: select item if none selected due to VB6 control loading
        If cmbParam1.SelectedIndex < 0 And cmbParam1.Items.Count > 0 Then
            ' These defaults fill empty selections so the checks below can pass on first display;
            ' "BT PPT" only selects an item if the output list holds that exact text.
            cmbParam1.SelectedIndex = 0
        End If
        If cmbOutput.SelectedIndex < 0 And cmbOutput.Items.Count > 0 Then
            cmbOutput.Text = "BT PPT"
        End If
        If cmbSize.Text = "" Then
            cmbSize.Text = "4"
        End If

        ' When the selection is invalid, oParam stays a fresh CParam, and the axis limits come
        ' from its default fields.
        If cmbParam1.SelectedIndex >= 0 Then
            If cmbParam1.SelectedIndex < moExperiment.Count Then
                oParam = moExperiment.Parameter(cmbParam1.SelectedIndex)
            End If
        End If

        c1cOutput2D.ChartArea.AxisX.AutoMax = False
        c1cOutput2D.ChartArea.AxisX.AutoMin = False
        ' The axis is padded by half an increment on each side so the end points are not drawn on
        ' the border; fMin 10, fMax 20, increment 2 gives an axis from 9 to 21.
        c1cOutput2D.ChartArea.AxisX.Min = oParam.fMin - (oParam.fIncrement / 2)
        c1cOutput2D.ChartArea.AxisX.Max = oParam.fMax + (oParam.fIncrement / 2)
        c1cOutput2D.ChartArea.AxisX.Text = oParam.ShortName
        c1cOutput2D.ChartArea.AxisY.Text = cmbOutput.Text

        c1cOutput2D.ChartGroups(0).ChartData.SeriesList.Clear()
        oData = c1cOutput2D.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
        oData.SymbolStyle.Color = Color.Black
        oData.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.None
        ' The shape combo's item index is cast straight to SymbolShapeEnum, so the combo items
        ' must stay in the enum's order.
        oData.SymbolStyle.Shape = CType(cmbShape.SelectedIndex, SymbolShapeEnum)
        ' The size text is converted with CInt, so it must hold a number; the default of "4" set
        ' above covers the empty case.
        oData.SymbolStyle.Size = CInt(cmbSize.Text)

        If Not moExperiment Is Nothing Then
            If Not moExperiment.mdtStatistics Is Nothing Then
                If cmbParam1.SelectedIndex >= 0 Then
                    If cmbParam1.SelectedIndex < moExperiment.Count Then
                        If cmbOutput.SelectedIndex >= 0 Then
                            ' Parameter columns are named by position, so parameter index 2 is
                            ' read from column "Param 2"; the combo index must match the
                            ' experiment's parameter order.
                            If moExperiment.mdtStatistics.Columns.Contains("Param " & cmbParam1.SelectedIndex) Then
                                ReDim adX(moExperiment.mdtStatistics.Rows.Count - 1)
                                ReDim adY(moExperiment.mdtStatistics.Rows.Count - 1)
                                For i As Integer = 0 To moExperiment.mdtStatistics.Rows.Count - 1
                                    adX(i) = CSng(moExperiment.mdtStatistics.Rows(i)("Param " & cmbParam1.SelectedIndex))
                                    ' A DBNull output leaves that Y at the array default of 0, so
                                    ' the row is still plotted, at Y = 0.
                                    If moExperiment.mdtStatistics.Rows(i)(cmbOutput.Text) IsNot DBNull.Value Then
                                        adY(i) = CSng(moExperiment.mdtStatistics.Rows(i)(cmbOutput.Text))
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If
        oData.X.CopyDataIn(adX)
        oData.Y.CopyDataIn(adY)

        ' The average series reuses the same X/Y arrays, so it always matches the scatter points
        ' shown.
        If chkDisplayAvg.Checked Then
            'Calculate the average
            oAvgData = c1cOutput2D.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
            oAvgData.SymbolStyle.Color = Color.Blue
            oAvgData.LineStyle.Color = Color.Maroon
            oAvgData.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            oAvgData.SymbolStyle.Shape = SymbolShapeEnum.VerticalLine
            ' The average markers are drawn 4 larger than the scatter symbols so they stand out
            ' over the points at the same X.
            oAvgData.SymbolStyle.Size = CInt(cmbSize.Text) + 4

            ' adXAvg and adYAvg are unset here; Calculate2DAvg allocates and fills them through
            ' ByRef.
            Calculate2DAvg(adX, adY, adXAvg, adYAvg)

            oAvgData.X.CopyDataIn(adXAvg)
            oAvgData.Y.CopyDataIn(adYAvg)
        End If
    End Sub

    ''' <summary>
    ''' Groups Y values by exact X, sums them and divides by the count. The SortedList keeps the
    ''' results in ascending X, so the average line runs left to right. Example: X {1,1,2} and Y
    ''' {3,5,4} give X {1,2} and Y {4,4}. Empty input gives zero-length arrays from ReDim(-1).
    ''' </summary>
    Private Sub Calculate2DAvg(ByVal afX() As Single, ByVal afY() As Single, ByRef afXAvg() As Single, ByRef afYAvg() As Single)
        'Note: changed key to deal with precision error caused by single to double conversion
        Dim oValues As New SortedList(Of Single, Single)
        Dim oCounts As New SortedList(Of Single, Integer)

        For i As Integer = 0 To afX.Length - 1
            ' The first sighting of an X creates the sum and a count of 1; later sightings add to
            ' both.
            If Not oValues.ContainsKey(afX(i)) Then
                oValues.Add(afX(i), afY(i))
                oCounts.Add(afX(i), 1)
            Else
                oValues(afX(i)) = oValues(afX(i)) + afY(i)
                oCounts(afX(i)) = oCounts(afX(i)) + 1
            End If
        Next

        ReDim afXAvg(oValues.Count - 1)
        ReDim afYAvg(oValues.Count - 1)
        For i As Integer = 0 To oValues.Count - 1
            afXAvg(i) = oValues.Keys(i)
            ' Count is at least 1 for every key, so this division never divides by zero.
            afYAvg(i) = oValues(afXAvg(i)) / oCounts(afXAvg(i))
        Next
    End Sub

    ''' <summary>
    ''' Fills both 3D parameter combos in experiment order, so a combo index equals the parameter
    ''' index that Update3DChart turns into a "Param n" column name.
    ''' </summary>
    Private Sub Initialize3DChartUI()
        Dim oFormat As CParam
        Dim oCol As DataColumn

        cmb3DParam1.Items.Clear()
        cmb3DParam2.Items.Clear()

        For i As Integer = 0 To moExperiment.Count - 1
            oFormat = moExperiment.Parameter(i)
            cmb3DParam1.Items.Add(oFormat.FullName)
            cmb3DParam2.Items.Add(oFormat.FullName)
        Next

        If cmb3DParam1.Items.Count >= 1 Then
            cmb3DParam1.SelectedIndex = 0
        End If
        ' The second axis defaults to the second parameter so the two axes differ; with only one
        ' parameter, both use it.
        If cmb3DParam2.Items.Count >= 2 Then
            cmb3DParam2.SelectedIndex = 1
        ElseIf cmb3DParam2.Items.Count >= 1 Then
            cmb3DParam2.SelectedIndex = 0
        End If

        cmb3DOutput.Items.Clear()
        ' Every statistics column whose caption does not start with "Param" is offered as a Z
        ' output.
        For Each oCol In moExperiment.mdtStatistics.Columns
            If Not oCol.Caption.StartsWith("Param") Then
                cmb3DOutput.Items.Add(oCol.Caption)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the 3D surface. It collects X/Y from two parameter columns and Z from the output for
    ''' each row. It averages the values into a grid of parameter steps and hands the grid to the
    ''' chart, where cells without data are marked as holes.
    ''' </summary>
    Private Sub Update3DChart()
        Dim oChartData As Chart3DDataSetGrid
        Dim adX() As Single
        Dim adY() As Single

        Dim adZ() As Single
        Dim oParam1 As New CParam()
        Dim oParam2 As New CParam()
        Dim afZAvg(,) As Single

        adX = New Single() {}
        adY = New Single() {}
        adZ = New Single() {}

        If cmb3DParam1.SelectedIndex < 0 And cmb3DParam1.Items.Count > 0 Then
            cmb3DParam1.SelectedIndex = 0
        End If
        If cmb3DParam2.SelectedIndex < 0 And cmb3DParam2.Items.Count > 0 Then
            cmb3DParam2.SelectedIndex = 0
        End If
        If cmb3DOutput.SelectedIndex < 0 And cmb3DOutput.Items.Count > 0 Then
            cmb3DOutput.Text = "FT PPT"
        End If

        ' oParam1 and oParam2 come from the experiment only when all three selections are valid.
        ' Otherwise they stay default CParams, which still feed the axis and grid setup below.
        If cmb3DParam1.SelectedIndex >= 0 And cmb3DParam1.SelectedIndex < moExperiment.Count Then
            If cmb3DParam2.SelectedIndex >= 0 And cmb3DParam2.SelectedIndex < moExperiment.Count Then
                If cmb3DOutput.SelectedIndex >= 0 Then
                    oParam1 = moExperiment.Parameter(cmb3DParam1.SelectedIndex)
                    oParam2 = moExperiment.Parameter(cmb3DParam2.SelectedIndex)
                End If
            End If
        End If

        ' Styling and axis ranges are set before the data, so the chart is reset even when no rows
        ' are read.
        Set3DChartDefaults(oParam1, oParam2)

        If Not moExperiment Is Nothing Then
            If Not moExperiment.mdtStatistics Is Nothing Then
                If cmb3DParam1.SelectedIndex >= 0 Then
                    If cmb3DParam1.SelectedIndex < moExperiment.Count Then
                        If cmb3DParam2.SelectedIndex >= 0 Then
                            If cmb3DParam2.SelectedIndex < moExperiment.Count Then
                                If cmb3DOutput.SelectedIndex >= 0 Then
                                    If moExperiment.mdtStatistics.Columns.Contains("Param " & cmb3DParam1.SelectedIndex) Then
                                        If moExperiment.mdtStatistics.Columns.Contains("Param " & cmb3DParam2.SelectedIndex) Then
                                            ReDim adX(moExperiment.mdtStatistics.Rows.Count - 1)
                                            ReDim adY(moExperiment.mdtStatistics.Rows.Count - 1)
                                            ReDim adZ(moExperiment.mdtStatistics.Rows.Count - 1)
                                            For i As Integer = 0 To moExperiment.mdtStatistics.Rows.Count - 1
                                                adX(i) = CSng(moExperiment.mdtStatistics.Rows(i)("Param " & cmb3DParam1.SelectedIndex))
                                                adY(i) = CSng(moExperiment.mdtStatistics.Rows(i)("Param " & cmb3DParam2.SelectedIndex))
                                                If moExperiment.mdtStatistics.Rows(i)(cmb3DOutput.Text) IsNot DBNull.Value Then
                                                    adZ(i) = CSng(moExperiment.mdtStatistics.Rows(i)(cmb3DOutput.Text))
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' False means the grid would exceed 1000 cells. The axes then shrink to one increment and
        ' an empty grid is shown under a warning header instead of points.
        If Calculate3DAvg(oParam1, oParam2, adX, adY, adZ, afZAvg) Then
            c1cOutput3D.Header.Visible = False
            c1cOutput3D.Text = ""
        Else
            c1cOutput3D.ChartArea.AxisX.Max = c1cOutput3D.ChartArea.AxisX.Min + oParam1.fIncrement
            c1cOutput3D.ChartArea.AxisY.Max = c1cOutput3D.ChartArea.AxisY.Min + oParam2.fIncrement
            ' ReDim(-1, -1) gives a two-dimensional array with no elements, so the grid below has
            ' no cells.
            ReDim afZAvg(-1, -1)
            c1cOutput3D.Header.Visible = True
            c1cOutput3D.Header.Text = "Chart limitation reached. Points cannot be displayed"
        End If

        ' The grid origin is each parameter's fMin, with one increment per cell, matching how
        ' Calculate3DAvg places points. Cells still at HOLEVALUE are treated as holes.
        oChartData = New Chart3DDataSetGrid(oParam1.fMin, oParam2.fMin, oParam1.fIncrement, oParam2.fIncrement, afZAvg)
        oChartData.Hole = HOLEVALUE
        c1cOutput3D.ChartGroups(0).ChartData.SetGrid = oChartData
    End Sub

    ''' <summary>
    ''' Resets the 3D chart's look, its 40 contour fill colours and its axis ranges for the two
    ''' parameters; the Z axis is titled with the chosen output.
    ''' </summary>
    Private Sub Set3DChartDefaults(ByVal oParam1 As CParam, ByVal oParam2 As CParam)
        Dim oColor As System.Drawing.Color
        Dim i As Integer

        c1cOutput3D.Footer.Visible = True
        c1cOutput3D.Footer.Text = " " & vbNewLine & " "
        ' The style combo's item index is cast to Chart3DTypeEnum, so its items must follow the
        ' enum's order.
        c1cOutput3D.ChartGroups(0).ChartType = CType(cmbStyle.SelectedIndex, Chart3DTypeEnum)
        c1cOutput3D.ChartGroups(0).Contour.IsContoured = False
        c1cOutput3D.ChartGroups(0).Contour.IsZoned = True
        c1cOutput3D.ChartGroups(0).Elevation.MeshTopColor = Color.FromArgb(64, 20, 20, 20)
        c1cOutput3D.ChartGroups(0).Elevation.MeshBottomColor = Color.FromArgb(64, 20, 20, 20)
        c1cOutput3D.ChartArea.View.TextRotation = TextRotationEnum.None
        ' Rotating the view with the mouse is enabled only when the security check allows it.
        c1cOutput3D.ChartArea.View.IsInteractive = goSecurity.AuthorizedStrategyWizard3()

        '------------our default values---------
        c1cOutput3D.ChartGroups(0).Surface.ColumnMeshFilter = 0
        c1cOutput3D.ChartGroups(0).Surface.RowMeshFilter = 0
        c1cOutput3D.ChartGroups(0).Contour.ZoneMethod = ZoneMethodEnum.Contours
        ' The colour formula below divides by 40 as a literal, so it depends on NumLevels staying
        ' 40.
        c1cOutput3D.ChartGroups(0).Contour.NumLevels = 40
        For i = 0 To c1cOutput3D.ChartGroups(0).Contour.NumLevels - 1
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.LineStyle.Color = Color.Black
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.LineStyle.Pattern = C1.Win.C1Chart3D.LinePatternEnum.None
            ' Each level blends linearly from the first colour swatch to the second: level 0 is
            ' exactly color1, level 20 is the midpoint, and level 39 is 1/40 away from color2.
            ' CByte rounds each channel.
            oColor = Color.FromArgb(255, _
                        CByte((40 - i) / 40 * lbl3dColor1.BackColor.R + i / 40 * lbl3dColor2.BackColor.R), _
                        CByte((40 - i) / 40 * lbl3dColor1.BackColor.G + i / 40 * lbl3dColor2.BackColor.G), _
                        CByte((40 - i) / 40 * lbl3dColor1.BackColor.B + i / 40 * lbl3dColor2.BackColor.B))
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.FillColor = oColor
        Next i

        c1cOutput3D.ChartArea.AxisX.AutoMax = False
        c1cOutput3D.ChartArea.AxisX.AutoMin = False
        ' Both axes use the same half-increment padding as the 2D chart, so grid cells at fMin and
        ' fMax are centred inside the axis range.
        c1cOutput3D.ChartArea.AxisX.Min = oParam1.fMin - (oParam1.fIncrement / 2)
        c1cOutput3D.ChartArea.AxisX.Max = oParam1.fMax + (oParam1.fIncrement / 2)
        c1cOutput3D.ChartArea.AxisX.Text = oParam1.ShortName
        c1cOutput3D.ChartArea.AxisX.AnnoRotated = False
        c1cOutput3D.ChartArea.AxisY.AutoMax = False
        c1cOutput3D.ChartArea.AxisY.AutoMin = False
        c1cOutput3D.ChartArea.AxisY.Min = oParam2.fMin - (oParam2.fIncrement / 2)
        c1cOutput3D.ChartArea.AxisY.Max = oParam2.fMax + (oParam2.fIncrement / 2)
        c1cOutput3D.ChartArea.AxisY.Text = oParam2.ShortName
        c1cOutput3D.ChartArea.AxisY.AnnoRotated = False
        c1cOutput3D.ChartArea.AxisZ.Text = cmb3DOutput.Text
        c1cOutput3D.ChartArea.AxisZ.AnnoRotated = True
    End Sub


    ''' <summary>
    ''' Averages Z over points that share the same (X, Y) and stores each average in a grid cell
    ''' indexed by parameter step. It returns False without touching afZAvg when the grid would
    ''' exceed 1000 cells.
    ''' </summary>
    Private Function Calculate3DAvg(ByVal oParam1 As CParam, ByVal oParam2 As CParam, ByVal afX() As Single, ByVal afY() As Single, ByVal afZ() As Single, ByRef afZAvg(,) As Single) As Boolean
        Dim oPoints As New SortedList(Of String, System.Drawing.PointF)
        Dim i As Integer
        Dim j As Integer
        Dim sKey As String
        Dim dblGrids As Double
        Dim oValues As New SortedList(Of String, Single)
        Dim oCounts As New SortedList(Of String, Integer)
        Dim oCell As Drawing.PointF

        For i = 0 To afX.Length - 1
            ' The key is the text of both values, for example "1.5_20", so only points with
            ' identical formatted coordinates are merged.
            sKey = afX(i).ToString & "_" & afY(i).ToString
            If Not oValues.ContainsKey(sKey) Then
                oValues.Add(sKey, afZ(i))
                oCounts.Add(sKey, 1)
                ' oPoints keeps the numeric coordinates for each key, because the key string
                ' cannot be mapped back to a cell.
                oPoints.Add(sKey, New System.Drawing.PointF(afX(i), afY(i)))
            Else
                oValues(sKey) = oValues(sKey) + afZ(i)
                oCounts(sKey) = oCounts(sKey) + 1
            End If
        Next

        'NOTE: ifIncrement can be 0 because VB6 ActiveX control initializes increments to 0, and sets
        'them to 0.1 when a new item is selected. This handles the "create new control" startup case
        If oParam1.fIncrement <> 0 And CDbl(1 + (oParam1.fMax - oParam1.fMin) / oParam1.fIncrement) < 2147483647 Then
            ' The cell count is one more than the number of steps: min 1, max 2 and increment 0.25
            ' give 1 + 4 = 5. The overflow test keeps CInt below Integer.MaxValue.
            i = 1 + CInt((oParam1.fMax - oParam1.fMin) / oParam1.fIncrement)
        Else
            i = 1
        End If
        If oParam2.fIncrement <> 0 And CDbl(1 + (oParam2.fMax - oParam2.fMin) / oParam2.fIncrement) < 2147483647 Then
            j = 1 + CInt((oParam2.fMax - oParam2.fMin) / oParam2.fIncrement)
        Else
            ' A zero increment here gives a single row, so every point falls into row 0.
            j = 1
        End If

        ' The product is taken as a Double so that two large counts cannot overflow Integer before
        ' the size check.
        dblGrids = 1.0 * i * j

        ' Above 1000 cells, the caller draws nothing and shows its warning.
        If dblGrids > 1000 Then
            'indicates out of memory
            Return False
        Else
            ' Every cell starts as a hole, so cells with no matching point are left out of the
            ' surface.
            ReDim afZAvg(i - 1, j - 1)
            For ii As Integer = 0 To i - 1
                For jj As Integer = 0 To j - 1
                    afZAvg(ii, jj) = HOLEVALUE
                Next jj
            Next ii

            For Each sKey In oValues.Keys
                oCell = oPoints(sKey)
                If oParam1.fIncrement <> 0 Then
                    ' The Integer assignment rounds, so a value slightly off a grid step still
                    ' lands on the nearest cell: min 1, increment 0.5 and X 2.0 give cell 2.
                    i = (oCell.X - oParam1.fMin) / oParam1.fIncrement
                Else
                    i = 0
                End If
                If oParam2.fIncrement <> 0 Then
                    j = (oCell.Y - oParam2.fMin) / oParam2.fIncrement
                Else
                    j = 0
                End If
                ' Points outside the min/max range, which give a negative or too-large index, are
                ' dropped rather than stored.
                If ((i >= 0) And (j >= 0)) Then
                    If i <= afZAvg.GetUpperBound(0) Then
                        If j <= afZAvg.GetUpperBound(1) Then
                            afZAvg(i, j) = oValues(sKey) / oCounts(sKey)
                        End If
                    End If
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Pushes the current experiment and the stored member settings into the display and child
    ''' controls, then redraws both charts and the statistics grid.
    ''' </summary>
    Private Sub UpdateUI()
        DisplayExperiment()
        ctlSearchMethod.Initialize("Strategy Wizard", mbExhaustive, mtFastSearchSettings)
        ctlOutputStats.Initialize("Strategy Wizard", mbPerformanceStats, msSimulationMethod)
        ' With no strategy selected, an empty name is passed to the output settings control.
        ctlOutputSettings.Initialize("Strategy Wizard", IIf(cmbStrategy.SelectedItem Is Nothing, "", cmbStrategy.SelectedItem).ToString, IO.Path.GetFileNameWithoutExtension(moExperiment.Path), msOutputFile, mbAutomatic, mbAppendToFile)
        Update2DChart()
        Update3DChart()
        Me.tdbStatistics.Refresh()
    End Sub

    ''' <summary>
    ''' Runs the experiment on the caller's thread. The UI is saved and the experiment reloaded, and
    ''' the child controls' settings are copied into members. Fresh data tables are made unless the
    ''' run is resuming from a pause, and controls are locked during the run.
    ''' </summary>
    Public Sub Run()
        ' The form's state is written to the experiment's path before LoadExperiment, so the
        ' reload sees the current UI values.
        Call SaveUI(moExperiment.Path)
        moExperiment.LoadExperiment()
        SetExperimentInfo()
        ctlSearchMethod.GetValues(mbExhaustive, mtFastSearchSettings)
        ctlOutputSettings.GetValues(msOutputFile, mbAutomatic, mbAppendToFile)
        ctlOutputStats.GetValues(mbPerformanceStats, msSimulationMethod)
        ' A paused experiment keeps its data tables so a resume continues where it stopped; a new
        ' run clears and saves them first.
        If Not moExperiment.Paused Then
            moExperiment.InitializeDataTables()
            moExperiment.SaveExperiment(True)
        End If
        Call InitGrid()
        Initialize2DChartUI()
        Initialize3DChartUI()
        cmdRun.Text = TL("Run")
        cmdRun.Enabled = False
        cmdStop.Enabled = True
        cmdPause.Enabled = True
        fraExperiment.Enabled = False
        ctlSearchMethod.Enabled = False
        ctlOutputSettings.Enabled = False
        ctlOutputStats.Enabled = False
        cmdLoad.Enabled = False
        cmdSaveAs.Enabled = False
        cmdCreateStrategy.Enabled = False
        moExperiment.Stopped = False

        ' The permutation count is worked out before Execute, from the experiment as just loaded.
        moExperiment.Permutations = moExperiment.CalculateStrategyPermutations

        sbMainStatus.Panels(0).Text = TL("Running Strategy Wizard.")
        sbMainStatus.Panels(1).Text = TL("")
        ' Handlers are attached only for the call and removed in Finally, so repeated runs never
        ' stack duplicate handlers. The controls are restored even when Execute throws.
        Try
            AddHandler moExperiment.Progress, AddressOf Experiment_Progress
            AddHandler moExperiment.StatusBarUpdate, AddressOf Experiment_StatusBarUpdate
            AddHandler moExperiment.StatusComplete, AddressOf Experiment_StatusComplete
            moExperiment.Execute(moStrategyMgr, moOTWalkforward, moOTSignalWatch, goProfile.Name, mtSettings, optOptimizeTimeframe.Checked)
        Finally
            RemoveHandler moExperiment.Progress, AddressOf Experiment_Progress
            RemoveHandler moExperiment.StatusBarUpdate, AddressOf Experiment_StatusBarUpdate
            RemoveHandler moExperiment.StatusComplete, AddressOf Experiment_StatusComplete
            EnableControls("Done.") 'Restore controls
        End Try

    End Sub

    ''' <summary>
    ''' Unlocks the form after a run. While the experiment is paused, Stop stays available and the
    ''' settings stay locked, so the paused run can only be resumed or stopped.
    ''' </summary>
    Private Sub EnableControls(ByVal sStatusMsg As String)
        cmdRun.Enabled = True
        cmdStop.Enabled = moExperiment.Paused
        cmdPause.Enabled = False
        fraExperiment.Enabled = Not moExperiment.Paused
        ctlSearchMethod.Enabled = Not moExperiment.Paused
        ctlOutputSettings.Enabled = Not moExperiment.Paused
        ctlOutputStats.Enabled = Not moExperiment.Paused
        cmdLoad.Enabled = True
        cmdSaveAs.Enabled = True
        cmdCreateStrategy.Enabled = True
        ' The status bar is updated only while it still sits on a form.
        If sbMainStatus.FindForm IsNot Nothing Then
            ' A paused experiment always shows the pause message instead of the text passed in.
            If moExperiment.Paused Then sStatusMsg = "Experiment is paused."
            sbMainStatus.Panels(0).Text = TL(sStatusMsg)
            sbMainStatus.Panels(1).Text = TL("")
            If moExperiment.CalculateStrategyPermutations > 0 Then sbMainStatus.Panels(2).Text = TL("Strategy Permutations: " & moExperiment.CalculateStrategyPermutations)
        End If
    End Sub

    ''' <summary>
    ''' Uses the experiment path as the window title; the plain title appears only when there is no
    ''' experiment.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        If moExperiment Is Nothing Then
            Me.Text = "Strategy Wizard"
        Else
            Me.Text = "Strategy Wizard: " & moExperiment.Path
        End If
    End Sub

    ''' <summary>
    ''' Checks that every experiment parameter exists in the selected strategy. The first path
    ''' element of each parameter is overwritten in place with the strategy name, and the full path
    ''' is looked up in the strategy manager's nested parameter list. It stops at the first missing
    ''' parameter.
    ''' </summary>
    Private Function ValidateParameters() As Boolean
        Dim oParams As New SortedList
        Dim oParam As CParam
        moStrategyMgr.GetParameterList(oParams)
        For i As Integer = 0 To moExperiment.Count - 1
            oParam = moExperiment(i)
            oParam.asParam(0) = cmbStrategy.Text
            If Not ParamExists(oParams, oParam.asParam, 0) Then
                MsgBox("The parameter '" & oParam.ShortName & "' does not exist in the '" & cmbStrategy.Text & "' strategy.", MsgBoxStyle.Exclamation, "Invalid parameter")
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Walks nested SortedLists one path element per level: {"S","Entry","Len"} needs "S" at the
    ''' top, "Entry" inside its value, and "Len" inside that. It is True once the last element is
    ''' found.
    ''' </summary>
    Private Shared Function ParamExists(ByVal colList As SortedList, ByVal asParam() As String, ByVal nIndex As Integer) As Boolean
        Dim bExists As Boolean
        bExists = colList.Contains(asParam(nIndex))
        If Not bExists Then
            Return False
        Else
            If nIndex >= UBound(asParam) Then
                Return True
            Else
                ' The value under each intermediate key is cast to SortedList, so every level
                ' except the last must hold a nested list.
                Return ParamExists(CType(colList.Item(asParam(nIndex)), SortedList), asParam, nIndex + 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks the form's preconditions in order and stops at the first failure; bSilent suppresses
    ''' the message boxes so closing can validate quietly.
    ''' </summary>
    Private Function ValidateUI(ByVal bSilent As Boolean) As Boolean
        If cmbStrategy.SelectedIndex < 0 Then
            If Not bSilent Then MsgBox("No strategy selected!", MsgBoxStyle.Exclamation, "Invalid strategy")
            Return False
        ElseIf cmbTimeFrame.SelectedIndex < 0 Then
            If Not bSilent Then MsgBox(TL("Please select a timeframe."), MsgBoxStyle.Exclamation, TL("Invalid TimeFrame"))
            Return False
        ElseIf ctlOutputStats.ValidateUI(bSilent) = False Then
            Return False
        ElseIf ctlOutputSettings.ValidateUI(bSilent) = False Then
            Return False
        ElseIf Not goProfile.EnableDataForReports Then
            If Not bSilent Then MsgBox(TL("Orders are not being saved.") & vbCrLf & _
                       TL("Please select 'Save Data for Reports and Portfolio Simulation' " & _
                          "on the 'Test Settings' tab in the ToDo list."), MsgBoxStyle.Exclamation, TL("Orders are not saved"))
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Saves settings only if they pass silent validation, but always saves the experiment itself,
    ''' then closes open charts and cancels any running process.
    ''' </summary>
    Private Sub frmStrategyFinder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim sErrorDescription As String = String.Empty


        Try

            ' ValidateUI(True) shows no message box here, so invalid settings are simply not saved
            ' during close.
            If ValidateUI(True) Then SaveUI(moExperiment.Path)
            ' A run still going (Pause is enabled only then) is marked paused before saving and
            ' cancelling the process, so a run stopped by closing can be resumed.
            If cmdPause.Enabled Then moExperiment.Paused = True
            moExperiment.SaveExperiment(False)

            goOTProcessCallback.CloseAllCharts()
            DirectCast(goMouse, IOTProcessStatus).CancelProcess()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorDescription, True)

        End Try
    End Sub

    ''' <summary>
    ''' Edits the experiment's periods in a dialog. When timeframes are optimized, the last
    ''' parameter is replaced with a new Timeframe parameter, and then the experiment is saved and
    ''' redisplayed.
    ''' </summary>
    Private Sub cmdOptimizeTimeframes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim sErrorDescription As String = String.Empty
        Dim oParam As CParam
        Try

            Dim oForm As New frmTimeframes
            oForm.Initialize(moExperiment.maoPeriods, mbEODData)
            If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                oForm.GetValues(moExperiment.maoPeriods)
                If optOptimizeTimeframe.Checked Then
                    ' The timeframe parameter is assumed to be last, so the last entry is removed
                    ' before a fresh one is appended.
                    moExperiment.Delete(moExperiment.Count - 1)
                    oParam = New CParam()
                    oParam.asParam = New String() {"Timeframe"}
                    oParam.bTimeframe = True
                    moExperiment.AddParam(oParam)
                End If
                moExperiment.SaveExperiment(True)
                DisplayExperiment()
                sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations
            End If
            oForm.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorDescription, True)

        End Try
    End Sub


    ''' <summary>
    ''' Run starts only when the form settings and every strategy parameter pass validation; the
    ''' failing check reports its own message.
    ''' </summary>
    Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim sErrorDescription As String = String.Empty
        Try
            If ValidateUI(False) Then
                If ValidateParameters() Then
                    Run()
                End If
            End If


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorDescription, True)

        End Try
    End Sub

    ''' <summary>
    ''' Relabels Run as Resume and marks the experiment paused and saved before cancelling the
    ''' process. With Paused set, Run keeps its data tables on the next call, and EnableControls
    ''' keeps Stop enabled.
    ''' </summary>
    Private Sub cmdPause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim sErrorDescription As String = String.Empty
        Try
            cmdRun.Text = TL("Resume")
            moExperiment.Paused = True
            moExperiment.SaveExperiment(False)
            DirectCast(goMouse, IOTProcessStatus).CancelProcess()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorDescription, True)

        End Try

    End Sub

End Class
