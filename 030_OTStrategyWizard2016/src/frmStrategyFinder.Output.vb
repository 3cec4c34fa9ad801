' Partial form code that turns each experiment iteration into one statistics row and keeps the
' search status and result views current. Experiment_Progress builds the row from moExperiment's
' parameter values and the backtest (BT), forward test (FT) and deviation figures in CStatistics,
' appends it to moExperiment.mdtStatistics, saves the experiment and calls UpdateUI.
' Experiment_StatusBarUpdate must first be called with bInitialize True, because later calls time
' themselves against the iteration and clock it records. The 2D and 3D chart controls redraw
' through Update2DChart and Update3DChart. The mouse-move handlers turn the chart position back
' into parameter values for the footer.
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Imports System.Runtime.InteropServices

Partial Friend Class frmStrategyFinder
    Inherits DrasaDex.frmBase

#Region "Class vars"

    ''' <summary>
    ''' Strategy manager that cmdCreateStrategy_Click hands to CreateStrategy along with the chosen
    ''' statistics row.
    ''' </summary>
    Private moStrategyMgr As CStrategyManager

    ''' <summary>
    ''' Grid rows are read through this view by the grid's selected-row index, so its row order must
    ''' match what tdbStatistics shows.
    ''' </summary>
    Private mdvStatistics As DataView
    ''' <summary>
    ''' Baseline time, set only on an initializing status update and never moved afterwards, so
    ''' every estimate averages over the whole run since that call.
    ''' </summary>
    Private mdLastUpdateTime As DateTime
    ''' <summary>
    ''' Iteration number at the initializing call; later calls subtract it to count the iterations
    ''' actually timed.
    ''' </summary>
    Private mlStartIteration As Long

    Friend WithEvents tdbStatistics As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents c1cOutput2D As C1.Win.C1Chart.C1Chart
    Friend WithEvents cmb3DParam2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmb3DOutput As System.Windows.Forms.ComboBox
    Friend WithEvents cmb3DParam1 As System.Windows.Forms.ComboBox
    Friend WithEvents vscZAxis As System.Windows.Forms.VScrollBar
    Friend WithEvents hscRotate As System.Windows.Forms.HScrollBar
    Friend WithEvents c1cOutput3D As C1.Win.C1Chart3D.C1Chart3D
    ''' <summary>
    ''' The BackColor of these two labels holds the chosen 3D colors; the color dialogs open with it
    ''' and write the new choice back to it.
    ''' </summary>
    Friend WithEvents lbl3dColor2 As System.Windows.Forms.Label
    Friend WithEvents lbl3dColor1 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog

#End Region

#Region "frmOptimizeExpert Callback decls"

    ''' <summary>
    ''' Builds one complete statistics row per finished iteration, adds it to the experiment's
    ''' table, then saves the experiment and refreshes the UI in that order.
    ''' </summary>
    Public Sub Experiment_Progress(ByVal oStatistics As CStatistics, ByVal nIteration As Long)
        ' FilterNativeException fills this with native exception details, which the catch block
        ' appends to the logged stack trace.
        Dim sND As String = String.Empty

        Dim oRow As DataRow
        Dim sParams As String
        Dim i As Integer

        Try
            With moExperiment
                oRow = .mdtStatistics.NewRow

                oRow("Iteration") = nIteration
                For i = 0 To .Count - 1
                    ' The Timeframe column is filled only for authorized users, and only when the
                    ' last parameter is a timeframe; that parameter still gets its own Param
                    ' column below.
                    If goSecurity.AuthorizedStrategyWizard3 AndAlso i = .Count - 1 AndAlso .Parameter(i).bTimeframe Then
                        oRow("Timeframe") = moExperiment.PeriodDescription
                    End If
                    oRow("Param " & i) = .Parameter(i).fValue
                    ' sParams starts as Nothing, which VB concatenates as empty text, and a
                    ' separator goes before every value but the first; values 10 and 2.5 give "10,
                    ' 2.5".
                    sParams = sParams & TIIf(i > 0, ", ", "") & .Parameter(i).fValue
                Next
                oRow("Parameters") = sParams
            End With

            'BackTest values
            If moExperiment.SimulationMethod.Length > 0 Then
                oRow("BT ROI") = oStatistics.moBTEquityStatistics.fROI * 100
                oRow("BT APR") = DBNull.Value
                If oStatistics.moBTEquityStatistics.fMaxDrawDownPercent <> 0.0F Then
                    ' Uses raw fractions while the ROI and WDD columns are scaled by 100; ROI 0.2
                    ' with drawdown 0.1 gives 2. Zero drawdown stores 0 rather than dividing.
                    oRow("BT ROI / WDD") = oStatistics.moBTEquityStatistics.fROI / oStatistics.moBTEquityStatistics.fMaxDrawDownPercent
                Else
                    oRow("BT ROI / WDD") = 0
                End If
                oRow("BT Prof %") = DBNull.Value
                oRow("BT WDD") = oStatistics.moBTEquityStatistics.fMaxDrawDownPercent * 100
            Else
                oRow("BT APR") = oStatistics.moBTEquityStatistics.fROI * 100
                oRow("BT ROI") = DBNull.Value
                oRow("BT ROI / WDD") = DBNull.Value
                oRow("BT Prof %") = oStatistics.moBTEquityStatistics.dblNetProfit
                oRow("BT WDD") = DBNull.Value
            End If
            ' The columns below are filled in both modes; fractions are shown as percentages, so a
            ' hit rate of 0.55 is stored as 55.
            oRow("BT NT") = oStatistics.moBTEquityStatistics.nNumberOfTrades
            oRow("BT HR") = oStatistics.moBTEquityStatistics.dblHR * 100
            oRow("BT PPT") = oStatistics.moBTEquityStatistics.fAvgGainPercent * 100
            oRow("BT Avg Win") = oStatistics.moBTEquityStatistics.dblAvgWinDollar
            oRow("BT Avg Loss") = oStatistics.moBTEquityStatistics.dblAveLossDollar
            ' A zero average loss stores 0 instead of dividing; otherwise the sign of the ratio
            ' follows the stored win and loss values.
            If oStatistics.moBTEquityStatistics.dblAveLossDollar <> 0 Then
                oRow("BT Avg Win / Avg Loss") = oStatistics.moBTEquityStatistics.dblAvgWinDollar / oStatistics.moBTEquityStatistics.dblAveLossDollar
            Else
                oRow("BT Avg Win / Avg Loss") = 0
            End If
            oRow("BT Gain StdDev") = oStatistics.moBTEquityStatistics.fGainStandardDeviation
            ' Written only for authorized users; otherwise the column keeps whatever default the
            ' table gives it.
            If goSecurity.AuthorizedStrategyWizard3 Then
                oRow("BT Profit Factor") = oStatistics.moBTEquityStatistics.fProfitFactor
            End If

            'Forward Test values
            If moExperiment.SimulationMethod.Length > 0 Then
                ' Forward test columns follow the same mode split and zero guards as the backtest
                ' block above.
                oRow("FT ROI") = oStatistics.moFTEquityStatistics.fROI * 100
                If oStatistics.moFTEquityStatistics.fMaxDrawDownPercent <> 0.0F Then
                    oRow("FT ROI / WDD") = oStatistics.moFTEquityStatistics.fROI / oStatistics.moFTEquityStatistics.fMaxDrawDownPercent
                Else
                    oRow("FT ROI / WDD") = 0
                End If
                oRow("FT APR") = DBNull.Value
                oRow("FT Prof %") = DBNull.Value
                oRow("FT WDD") = oStatistics.moFTEquityStatistics.fMaxDrawDownPercent * 100
            Else
                oRow("FT APR") = oStatistics.moFTEquityStatistics.fROI * 100
                oRow("FT ROI") = DBNull.Value
                oRow("FT ROI / WDD") = DBNull.Value
                oRow("FT Prof %") = oStatistics.moFTEquityStatistics.dblNetProfit
                oRow("FT WDD") = DBNull.Value
            End If
            oRow("FT NT") = oStatistics.moFTEquityStatistics.nNumberOfTrades
            oRow("FT HR") = oStatistics.moFTEquityStatistics.dblHR * 100
            oRow("FT PPT") = oStatistics.moFTEquityStatistics.fAvgGainPercent * 100
            oRow("FT Avg Win") = oStatistics.moFTEquityStatistics.dblAvgWinDollar
            oRow("FT Avg Loss") = oStatistics.moFTEquityStatistics.dblAveLossDollar
            If oStatistics.moFTEquityStatistics.dblAveLossDollar <> 0 Then
                oRow("FT Avg Win / Avg Loss") = oStatistics.moFTEquityStatistics.dblAvgWinDollar / oStatistics.moFTEquityStatistics.dblAveLossDollar
            Else
                oRow("FT Avg Win / Avg Loss") = 0
            End If
            oRow("FT Gain StdDev") = oStatistics.moFTEquityStatistics.fGainStandardDeviation

            If goSecurity.AuthorizedStrategyWizard3 Then
                oRow("FT Profit Factor") = oStatistics.moFTEquityStatistics.fProfitFactor
            End If

            'Differences values
            If moExperiment.SimulationMethod.Length > 0 Then
                ' The ROI-based deviations exist only when a simulation method is set; the
                ' remaining deviations are written in both modes.
                oRow("FT/BT Deviation ROI/WDD") = oStatistics.mfDeviationROIWDD
                oRow("FT/BT Deviation ROI") = oStatistics.mfDeviationROI
            Else
                oRow("FT/BT Deviation ROI/WDD") = DBNull.Value
                oRow("FT/BT Deviation ROI") = DBNull.Value
            End If
            oRow("FT/BT Deviation PPT") = oStatistics.mfDeviationPPT
            oRow("FT/BT Deviation HR") = oStatistics.mfDeviationHR
            oRow("FT/BT Deviation Avg Win") = oStatistics.mfDeviationAvgWin
            oRow("FT/BT Deviation Avg Win/Avg Loss") = oStatistics.mfDeviationAvgWinAvgLoss

            If goSecurity.AuthorizedStrategyWizard3 Then
                oRow("FT/BT Deviation Profit Factor") = oStatistics.mfDeviationProfitFactor
            End If

            ' The row is appended only after every column for this iteration has been set, so the
            ' grid and charts never see a half-filled row.
            oRow.EndEdit()
            moExperiment.mdtStatistics.Rows.Add(oRow)

            ' Saving after every row means results gathered so far are kept even if the run stops
            ' early.
            moExperiment.SaveExperiment(False)

            UpdateUI()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            ' Errors are logged instead of thrown, so one bad iteration does not stop further
            ' callbacks from being handled.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, False)
        End Try
    End Sub

    ''' <summary>
    ''' Call once with bInitialize True to record the baseline; later calls update the searched
    ''' count, the permutation count and the timing text in the status bar.
    ''' </summary>
    Public Sub Experiment_StatusBarUpdate(ByVal nIteration As Long, ByVal bInitialize As Boolean)

        If bInitialize Then
            mdLastUpdateTime = Now()
            mlStartIteration = nIteration
        Else
            Dim dTimeRemainingMin As Double
            Dim dTimePerStrategySec As Double
            Dim sTimeEstimate As String
            Dim sMsg As String
            Dim sTE As String

            Dim dtCurTime As DateTime = Now()
            ' Returns until at least one iteration has passed since the baseline, which also keeps
            ' the divisions below from dividing by zero.
            If nIteration <= mlStartIteration Then Exit Sub

            sbMainStatus.Panels(0).Text = TL("Strategies searched: " & nIteration)
            ' The panel is cleared first, so it stays blank when the permutation count is zero or
            ' less.
            sbMainStatus.Panels(2).Text = TL("")
            If moExperiment.CalculateStrategyPermutations() > 0 Then
                sbMainStatus.Panels(2).Text = TL("Strategy Permutations: " & moExperiment.CalculateStrategyPermutations())
            End If

            ' Average seconds per strategy since the baseline: 120 seconds elapsed with a start
            ' iteration of 10 and a current one of 50 gives 3 seconds.
            dTimePerStrategySec = ((dtCurTime - mdLastUpdateTime).TotalSeconds / (nIteration - mlStartIteration))
            sTimeEstimate = TL(CStatistics.CompletionTimeSecondsToString(dTimePerStrategySec) & " per strategy.")
            If TypeOf (moExperiment.Optimizer) Is COptimizerExhaustive Then
                ' A remaining-time estimate is given only for the exhaustive optimizer, whose
                ' total Permutations is known. For example, 1000 permutations at iteration 50 with
                ' 0.05 minutes per strategy leaves 47.5 minutes.
                dTimeRemainingMin = (moExperiment.Permutations - nIteration) * ((dtCurTime - mdLastUpdateTime).TotalMinutes / (nIteration - mlStartIteration))
                sTE = TL(CStatistics.CompletionTimeMinutesToString(dTimeRemainingMin) & " remaining. ")
                sMsg = sTE & sTimeEstimate
            Else
                sMsg = sTimeEstimate
            End If

            sbMainStatus.Panels(1).Text = sMsg
        End If
    End Sub

    ''' <summary>
    ''' Hides the form while the process callback sets FLVisible and reloads the chart books, then
    ''' shows the form again and brings it to the front.
    ''' </summary>
    Public Sub Experiment_StatusComplete()

        Me.Hide()
        goOTProcessCallback.FLVisible = True
        goOTProcessCallback.LoadChartBooks()
        Me.Show()
        Me.BringToFront()

    End Sub

#End Region

#Region "Event Handlers"

    Private Sub cmdCreateStrategy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sND As String = String.Empty

        Dim oRow As DataRowView

        Try
            ' Experiment info is set before any strategy is created, and also before the selection
            ' check below.
            SetExperimentInfo()

            ' Exactly one selected row is required; its grid index picks the row in mdvStatistics
            ' that CreateStrategy receives.
            If tdbStatistics.SelectedRows.Count = 1 Then
                oRow = mdvStatistics(tdbStatistics.SelectedRows(0))
                moExperiment.CreateStrategy(moStrategyMgr, oRow)
            Else
                MsgBox(TL("Select one record to create strategy for!"), MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmdConfigureGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sND As String = String.Empty

        Dim frmSetColumns As frmConfigureGrid
        Dim oIni As CIni
        Dim oColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn

        Try
            ' The dialog is filled from the grid's current columns. Pressing OK applies and stores
            ' the choices, while cancelling leaves both the grid and the ini file unchanged.
            frmSetColumns = New frmConfigureGrid
            frmSetColumns.Initialize(tdbStatistics, True)

            If frmSetColumns.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                ' Settings go to the ini at the experiment's path, under the "Strategy Wizard"
                ' section, with one "Column_" plus column name key per display column.
                oIni = New CIni(moExperiment.Path, "Ini")

                For Each oColumn In tdbStatistics.Splits(0).DisplayColumns
                    ' Each display column's visibility is taken from the dialog by column name and
                    ' saved immediately, so the file matches the grid.
                    oColumn.Visible = frmSetColumns.GetValue(oColumn.Name)
                    oIni.SaveData("Strategy Wizard", "Column_" & oColumn.Name, oColumn.Visible)
                Next

                oIni.Dispose()
            End If
            frmSetColumns.Dispose()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    '////////////////////////////////////////////////////////////////////////////
    Private Sub cmbParam1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' This handler and the next four only redraw the 2D chart, so any change to a 2D option
        ' rebuilds it completely through Update2DChart.
        Dim sND As String = String.Empty

        Try
            Update2DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmbOutput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sND As String = String.Empty

        Try
            Update2DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmbShape_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            Update2DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmbSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            Update2DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub chkDisplayAvg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            Update2DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub
    '////////////////////////////////////////////////////////////////////////////

    Private Sub cmb3DParam1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This handler and the next three only redraw the 3D chart through Update3DChart.
        Dim sND As String = String.Empty

        Try
            Update3DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmb3DParam2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            Update3DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmb3DOutput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            Update3DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmbStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            Update3DChart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub hscRotate_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        Dim sND As String = String.Empty

        Try
            ' The horizontal scroll value is used directly as the 3D view's Z rotation.
            c1cOutput3D.ChartArea.View.RotationZ = hscRotate.Value

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub vscZAxis_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        Dim sND As String = String.Empty

        Try
            ' The vertical bar is inverted: a scroll value of 0 gives an X rotation of 90, and a
            ' value of 30 gives 60.
            c1cOutput3D.ChartArea.View.RotationX = 90 - vscZAxis.Value

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmd3DColor1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            Dim ini As New CIni

            ' The dialog opens on the current label color. Cancelling leaves the label unchanged
            ' and skips the redraw.
            ColorDialog1.Color = lbl3dColor1.BackColor
            ColorDialog1.AnyColor = True
            ColorDialog1.AllowFullOpen = True

            If ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                lbl3dColor1.BackColor = ColorDialog1.Color

                Update3DChart()
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub cmd3DColor2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sND As String = String.Empty

        Try
            ' Shares ColorDialog1 with the first color button, so its settings are set again
            ' before each use.
            ColorDialog1.Color = lbl3dColor2.BackColor
            ColorDialog1.AnyColor = True
            ColorDialog1.AllowFullOpen = True

            If ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                lbl3dColor2.BackColor = ColorDialog1.Color

                Update3DChart()
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    Private Sub c1cOutput2D_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sND As String = String.Empty

        Dim sFooterText As String
        Dim sParamValue As String
        Dim sParam As String
        Dim fParam As Single
        Dim nIndex As Integer
        Dim nSeries As Integer
        Dim nPoint As Integer

        Try
            ' The footer is reset to one space on every move, so leaving a point clears the
            ' previous readout.
            sFooterText = " "
            If moExperiment.mdtStatistics Is Nothing Then Exit Sub

            ' Only series 0 is used, and the last out value must be 4 or less to count as a hit.
            ' The point number is then used directly as a row index into mdtStatistics, so the
            ' chart's point order must match the table's row order.
            If c1cOutput2D.ChartGroups(0).CoordToDataIndex(e.X, e.Y, C1.Win.C1Chart.CoordinateFocusEnum.XandYCoord, nSeries, nPoint, nIndex) Then
                If nIndex <= 4 AndAlso nSeries = 0 AndAlso nPoint >= 0 AndAlso nPoint < moExperiment.mdtStatistics.Rows.Count Then
                    ' With more than five parameters the stored "Parameters" text is shown.
                    ' Otherwise each parameter is listed as "short name: value" joined by "; ",
                    ' for example "A: 10; B: True".
                    If moExperiment.Count > 5 Then
                        sFooterText = "Parameter values: " & moExperiment.mdtStatistics.Rows(nPoint).Item("Parameters")
                    Else
                        ' nIndex is reused here as the parameter counter after serving as the hit
                        ' test's out value.
                        For nIndex = 0 To moExperiment.Count - 1
                            If nIndex > 0 Then sFooterText = sFooterText & "; "
                            fParam = moExperiment.mdtStatistics.Rows(nPoint).Item("Param " & nIndex)
                            If moExperiment.Parameter(nIndex).bTimeframe Then
                                ' A timeframe parameter's stored value is used as an index into
                                ' maoPeriods, and its description is shown instead of the number.
                                sParam = moExperiment.maoPeriods(fParam).Description
                            ElseIf moExperiment.Parameter(nIndex).nType = enuFieldType.enuFieldTypeBoolean Then
                                ' Booleans are stored as -1 for True, VB's numeric True; any other
                                ' value is shown as False.
                                sParam = IIf(fParam = -1, "True", "False")
                            Else
                                sParam = fParam.ToString
                            End If
                            sFooterText = sFooterText & moExperiment.Parameter(nIndex).ShortName() & ": " & sParam
                        Next
                    End If
                End If
            End If

            c1cOutput2D.Footer.Text = sFooterText

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

    ''' <summary>
    ''' The footer is updated only when both parameter lists have a selection within the
    ''' experiment's parameter count, because each list index is used as a parameter index.
    ''' </summary>
    Private Sub c1cOutput3D_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sND As String = String.Empty

        Dim sFooterText As String
        Dim x As Single
        Dim y, z As Single
        Dim sParamValue1, sParamValue2 As String

        Try
            If cmb3DParam1.SelectedIndex >= 0 Then
                If cmb3DParam1.SelectedIndex >= moExperiment.Count Then Exit Sub
                If cmb3DParam2.SelectedIndex < 0 Then Exit Sub
                If cmb3DParam2.SelectedIndex >= moExperiment.Count Then Exit Sub

                ' x and y come back in the units of the two selected parameters and z in the
                ' selected output. They are turned into text with the same timeframe, boolean and
                ' number rules as the 2D readout.
                If c1cOutput3D.ChartGroups(0).ChartData.CoordToDataCoord(e.X, e.Y, x, y, z) Then
                    If moExperiment.Parameter(cmb3DParam1.SelectedIndex).bTimeframe Then
                        sParamValue1 = moExperiment.maoPeriods(x).Description
                    ElseIf moExperiment.Parameter(cmb3DParam1.SelectedIndex).nType = enuFieldType.enuFieldTypeBoolean Then
                        sParamValue1 = IIf(x = -1, "True", "False")
                    Else
                        sParamValue1 = x.ToString
                    End If
                    If moExperiment.Parameter(cmb3DParam2.SelectedIndex).bTimeframe Then
                        sParamValue2 = moExperiment.maoPeriods(y).Description
                    ElseIf moExperiment.Parameter(cmb3DParam2.SelectedIndex).nType = enuFieldType.enuFieldTypeBoolean Then
                        sParamValue2 = IIf(y = -1, "True", "False")
                    Else
                        sParamValue2 = y.ToString
                    End If

                    ' Two-line footer: the two parameter values on the first line, and the output
                    ' name with its value on the second.
                    sFooterText = moExperiment.Parameter(cmb3DParam1.SelectedIndex).ShortName() & ": " & sParamValue1 & "; " & moExperiment.Parameter(cmb3DParam2.SelectedIndex).ShortName() & ": " & sParamValue2 & Chr(13) & Chr(10) & cmb3DOutput.Text & ": " & z.ToString
                Else
                    ' Outside the plotted data both lines are set blank, which clears the last
                    ' readout.
                    sFooterText = " " & Chr(13) & Chr(10) & " "
                End If

                c1cOutput3D.Footer.Text = sFooterText
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sND)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
             "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sND, True)
        End Try
    End Sub

#End Region

End Class
