' Runs a genetic-algorithm rule search over stored signal data, separately for the long and short
' sides, and plots fitness and rule counts per iteration. Run locks the settings, counts each
' side's genes and, for one data window or one per dynamic window, loads that side's data through
' GetDataSet, rescales it, prepares tables and hands it to RunGA. RunGA loops evolve, fitness,
' ordering and saving, and redraws through PlotCurve. The Stop and Reset buttons and the closing
' handler reach the loop only through mbStop and mbQuit. ShowResults is a separate read-only path
' that plots the stored history of a finished run.
Imports DrasaDex
Imports OTUtility2016

Public Class frmGARun
    Inherits frmBase

    ''' <summary>
    ''' Shows the long and short curves together and is redrawn on every plotted iteration.
    ''' </summary>
    Private ctlCurvePlot1 As New ctlCurvePlot

    ''' <summary>
    ''' Set by Reset, by closing during a run, and by Run just before closing. When it is still set
    ''' after RunGA's loop, RunGA deletes both sides' tables and Run leaves its window loop.
    ''' </summary>
    Private mbQuit As Boolean
    ''' <summary>
    ''' Set by Stop, Reset and closing. It ends RunGA's loop after the current iteration, and Run
    ''' clears it again after each side unless mbQuit is also set.
    ''' </summary>
    Private mbStop As Boolean

    ''' <summary>
    ''' Iteration count of the last long pass, kept so a later short-side plot can draw the long
    ''' curve beside it.
    ''' </summary>
    Private mnLongIterations As Integer
    ''' <summary>
    ''' Long-side average fitness per iteration, indexed by iteration number, filled by RunGA or
    ''' ShowResults and read by PlotCurve for the short-side plot.
    ''' </summary>
    Private mafAvgFittestLong() As Single
    ''' <summary>
    ''' Long-side rule count per iteration, with the same indexing and lifetime as
    ''' mafAvgFittestLong.
    ''' </summary>
    Private manNumRulesLong() As Integer

    Protected Overrides Sub InitializeNSComponents()
        ' The plot control takes its size from the label lblctlCurvePlot1.
        ctlCurvePlot1.SetControlSize(Me.lblctlCurvePlot1)
    End Sub

    Protected Overrides Sub TranslateForm()
        ' Sets every caption through TL. Text that is built later, such as status messages, is
        ' passed through TL where it is set.
        Me.fraGenRules.Text = TL("Generate Rules for")
        Me.optLongs.Text = TL("Long")
        Me.optShorts.Text = TL("Short")
        Me.optBoth.Text = TL("Both")
        Me.fraConstraints.Text = TL("Minimum Requirements")
        Me.chkProfit.Text = TL("Profit per Trade")
        Me.chkHitRate.Text = TL("Hit Rate")
        Me.chkAPR.Text = TL("APR")
        Me.chkHits.Text = TL("Hits")
        Me.fraDataPeriod.Text = TL("Data Collection Period")
        Me.optBackTest.Text = TL("Use backtest period")
        Me.lblBarsPriorTo.Text = TL("bars prior to")
        Me.fraGASettings.Text = TL("Genetic Algorithm Settings")
        Me.chkAutomatic.Text = TL("Automatic")
        Me.lblNumRules.Text = TL("Number of Rules:")
        Me.lblPopSize.Text = TL("Population Size:")
        Me.fraConvergence.Text = TL("Convergence Settings")
        Me.lblStop.Text = TL("Stop")
        Me.chkDontCare.Text = TL("Allow Don't Care Genes")
        Me.lblDuscretization.Text = TL("Discretization intervals:")
        Me.lblMutation.Text = TL("Mutation Rate:")
        Me.optManual.Text = TL("Manually")
        Me.optMaxIter.Text = TL("After")
        Me.lblIter.Text = TL("iterations")
        Me.lblReinitialize.Text = TL("Reinitialize population every")
        Me.lblIterations2.Text = TL("iterations")
        Me.cmdStopGA.Text = TL("Stop")
        Me.cmdReset.Text = TL("Reset")
    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Dim sStack As String = [String].Empty

        Try
            Dim sMessage As String = TL("Do you want to stop training and discard the current rules?")

            ' Nothing changes unless the user answers Yes. Both flags are then set, so the running
            ' loop ends after its current iteration and RunGA deletes the grid, rules and info
            ' tables.
            If (MsgBox(sMessage, MsgBoxStyle.YesNo, TL("Reset")) = MsgBoxResult.Yes) Then
                Me.sbMainStatus.Panels(0).Text = TL("Wait please...")
                Me.sbMainStatus.Panels(1).Text = TL("")

                mbQuit = True
                mbStop = True
            End If
        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub cmdStopGA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStopGA.Click
        Dim sStack As String = [String].Empty

        Try
            Me.sbMainStatus.Panels(0).Text = TL("Wait please...")
            Me.sbMainStatus.Panels(1).Text = TL("")

            ' Only mbStop is set, so the current side's loop ends but its tables are kept, and Run
            ' clears the flag again so the next side or window can still run.
            mbStop = True
        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub chkProfit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProfit.CheckedChanged
        Dim sStack As String = [String].Empty

        Try
            ' Unchecking resets the value to "0" so that a disabled constraint never keeps an old
            ' threshold in the box. The following handlers repeat this pattern for their own
            ' fields.
            If Me.chkProfit.Checked = True Then
                Me.txtProfit.Enabled = True
            Else
                Me.txtProfit.Enabled = False
                Me.txtProfit.Text = "0"
            End If

        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub chkAPR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAPR.CheckedChanged
        Dim sStack As String = [String].Empty

        Try
            If Me.chkAPR.Checked = True Then
                Me.txtAPR.Enabled = True
            Else
                Me.txtAPR.Enabled = False
                Me.txtAPR.Text = "0"
            End If

        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub chkRewardRisk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRewardRisk.CheckedChanged
        Dim sStack As String = [String].Empty

        Try
            If Me.chkRewardRisk.Checked = True Then
                Me.txtRewardRisk.Enabled = True
            Else
                Me.txtRewardRisk.Enabled = False
                Me.txtRewardRisk.Text = "0"
            End If

        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub chkHits_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHits.CheckedChanged
        Dim sStack As String = [String].Empty

        Try
            If Me.chkHits.Checked = True Then
                Me.txtHits.Enabled = True
            Else
                Me.txtHits.Enabled = False
                ' The hits threshold falls back to "1" rather than "0" when it is disabled.
                Me.txtHits.Text = "1"
            End If

        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub cchkUniqueness_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUniqueness.CheckedChanged
        Dim sStack As String = [String].Empty

        Try
            If Me.chkUniqueness.Checked = True Then
                Me.txtUniqueness.Enabled = True
            Else
                Me.txtUniqueness.Enabled = False
                Me.txtUniqueness.Text = "0"
            End If

        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub chkHitRate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHitRate.CheckedChanged
        Dim sStack As String = [String].Empty

        Try
            If Me.chkHitRate.Checked = True Then
                Me.txtHitRate.Enabled = True
                ' The hit-rate checkbox also governs the minimum-profit box, and both are enabled
                ' or reset together.
                Me.txtMinProfit.Enabled = True
            Else
                Me.txtHitRate.Enabled = False
                Me.txtMinProfit.Enabled = False
                Me.txtHitRate.Text = "0"
                Me.txtMinProfit.Text = "0"
            End If

        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub frmGARun_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim sStack As String = [String].Empty

        Try
        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub

    Private Sub frmGARun_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim sStack As String = [String].Empty

        Try
            Dim sMessage As String = TL("This run is being be aborted!")

            ' The message appears only while a run is active and not yet stopped. Run sets mbQuit
            ' before it calls Close, so a normal finish closes silently. The close is not
            ' cancelled here; the flags make RunGA finish its iteration, delete the tables and let
            ' Run leave its loop.
            If ((Not mbQuit) And (Not mbStop)) Then
                MsgBox(sMessage, MsgBoxStyle.OkOnly, TL("Reset"))

                Me.sbMainStatus.Panels(0).Text = TL("Wait please...")
                Me.sbMainStatus.Panels(1).Text = TL("")

                mbQuit = True
                mbStop = True
            End If
        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)
        End Try
    End Sub


    ''' <summary>
    ''' Copies every stored setting into the controls, for both the live Run path and the read-only
    ''' ShowResults path. Each radio button is set from a comparison, so exactly one of each boolean
    ''' pair is checked.
    ''' </summary>
    Private Sub DisplaySettings(ByVal oGeneticAlg As CGeneticAlgorithm)
        Dim sName As String

        sName = oGeneticAlg.Name

        txtGenes.Text = TL(oGeneticAlg.Genes)
        txtIterations.Text = TL(oGeneticAlg.Iterations)
        txtReinitialize.Text = TL(oGeneticAlg.Reinitialize)
        chkAutomatic.Checked = oGeneticAlg.Automatic
        chkDontCare.Checked = oGeneticAlg.DontCare
        chkProfit.Checked = oGeneticAlg.ConstraintMinProfitEnabled
        txtProfit.Text = TL(oGeneticAlg.ConstraintMinProfit)
        chkAPR.Checked = oGeneticAlg.ConstraintMinAPREnabled
        txtAPR.Text = TL(oGeneticAlg.ConstraintMinAPR)
        txtRewardRisk.Text = TL(oGeneticAlg.ConstraintMinRewardRisk)
        chkHits.Checked = oGeneticAlg.ConstraintMinHitsEnabled
        txtHits.Text = TL(oGeneticAlg.ConstraintMinHits)
        chkUniqueness.Checked = oGeneticAlg.ConstraintMinUniquenessEnabled
        txtUniqueness.Text = TL(oGeneticAlg.ConstraintMinUniqueness)
        chkHitRate.Checked = oGeneticAlg.ConstraintMinHitRateEnabled
        txtHitRate.Text = TL(oGeneticAlg.ConstraintMinHitRate)
        txtMinProfit.Text = TL(oGeneticAlg.ConstraintMinHRProfit)
        txtNumRules.Text = TL(oGeneticAlg.NoOfRules)
        txtMinGenes.Text = TL(oGeneticAlg.ConstraintMinNumActiveGenes)
        txtDiscretization.Text = TL(oGeneticAlg.Discretization)
        txtPopSize.Text = TL(oGeneticAlg.PopulationSize)
        txtMutation.Text = TL(oGeneticAlg.MutationRate)
        ' If RunFor holds a value other than these three, none of the buttons is checked.
        optBoth.Checked = (oGeneticAlg.RunFor = CGeneticAlgorithm.enuRunFor.enuBoth)
        optLongs.Checked = (oGeneticAlg.RunFor = CGeneticAlgorithm.enuRunFor.enuLongs)
        optShorts.Checked = (oGeneticAlg.RunFor = CGeneticAlgorithm.enuRunFor.enuShorts)

        optStatic.Checked = (oGeneticAlg.Dynamic = False)
        optDynamic.Checked = (oGeneticAlg.Dynamic = True)
        ' The list must already hold its six items, Daily through Yearly, so that DynamicStep
        ' values 0 to 5 select them. Run fills the list just before it calls this method.
        lstDynamicStep.SelectedIndex = oGeneticAlg.DynamicStep

        optBackTest.Checked = (oGeneticAlg.DataPeriod = False)
        optCustomDate.Checked = (oGeneticAlg.DataPeriod = True)
        txtBarsPriorTo.Text = TL(oGeneticAlg.BarsPriorTo)
        txtLastDate.Text = TL(oGeneticAlg.LastDate)

        optManual.Checked = oGeneticAlg.Manual
        optMaxIter.Checked = (oGeneticAlg.Manual = False)
    End Sub

    ''' <summary>
    ''' Shows the stored per-iteration history of both sides for dEndDate, with the run controls
    ''' hidden. Long data goes into the module fields and short data into locals, and both are
    ''' handed to the plot in one call.
    ''' </summary>
    Private Sub ShowResults(ByVal oGeneticAlg As CGeneticAlgorithm, ByVal dEndDate As Date)
        Dim nIterationsLong As Integer
        Dim nIterationsShort As Integer
        Dim afAvgFittestShort() As Single = Nothing
        Dim anNumRulesShort() As Integer = Nothing
        Dim afNumRulesLongDisplay() As Single = Nothing
        Dim afNumRulesShortDisplay() As Single = Nothing
        Dim sMode As String

        Me.Show()

        Me.Text = TL("Run Genetic Algorithm")
        ' Only dynamic runs have a distinct window, so only they show its end date in the title.
        If oGeneticAlg.Dynamic = True Then Me.Text = TL(Me.Text & " - End Date: " & dEndDate)

        Call DisplaySettings(oGeneticAlg)
        Me.cmdStopGA.Visible = False
        Me.cmdReset.Visible = False

        ' Fills nIterationsLong through its ByRef argument with the stored iteration count for the
        ' long side up to dEndDate.
        oGeneticAlg.GetNoOfIterations(True, dEndDate, nIterationsLong)

        ' With fewer than two iterations there is no curve to draw, so that side's arrays stay
        ' Nothing.
        If nIterationsLong > 1 Then
            ' ReDim n gives n+1 slots, 0 to n, so iteration k lands at index k, matching how RunGA
            ' fills its arrays.
            ReDim mafAvgFittestLong(nIterationsLong)
            ReDim manNumRulesLong(nIterationsLong)

            oGeneticAlg.GetInfo(True, dEndDate, mafAvgFittestLong, manNumRulesLong)

            ' CopyTo widens each Integer count to Single because the plot takes Single series.
            ' Three iterations give four slots, 0 to 3, on both arrays.
            ReDim afNumRulesLongDisplay(manNumRulesLong.Length - 1)
            manNumRulesLong.CopyTo(afNumRulesLongDisplay, 0)
        End If

        oGeneticAlg.GetNoOfIterations(False, dEndDate, nIterationsShort)

        If nIterationsShort > 1 Then
            ReDim afAvgFittestShort(nIterationsShort)
            ReDim anNumRulesShort(nIterationsShort)

            oGeneticAlg.GetInfo(False, dEndDate, afAvgFittestShort, anNumRulesShort)

            ReDim afNumRulesShortDisplay(anNumRulesShort.Length - 1)
            anNumRulesShort.CopyTo(afNumRulesShortDisplay, 0)
        End If

        ' Chooses the fitness-axis label from FitnessType; any value not listed shows "?".
        ' PlotCurve repeats the same mapping.
        Select Case oGeneticAlg.FitnessType
            Case CGeneticAlgorithm.enuFitnessType.enuProfit
                sMode = TL("Profit per Trade")

            Case CGeneticAlgorithm.enuFitnessType.enuAPR
                sMode = TL("APR")

            Case CGeneticAlgorithm.enuFitnessType.enuHitRate
                sMode = TL("Hit Rate")

            Case CGeneticAlgorithm.enuFitnessType.enuSignalToNoise
                sMode = TL("Signal To Noise Ratio")

            Case CGeneticAlgorithm.enuFitnessType.enuExcursion
                sMode = TL("Profit vs. Excursion")

            Case CGeneticAlgorithm.enuFitnessType.enuWildersRisk
                sMode = TL("Signal vs. Wilders Risk")

            Case CGeneticAlgorithm.enuFitnessType.enuOmniLanguageFormula
                sMode = TL("OmniLanguage Formula")

            Case Else
                sMode = "?"

        End Select

        ' The long and short series are passed in one call with their own iteration counts, so the
        ' plot can draw both sides on shared axes.
        ctlCurvePlot1.Initialize(sMode, TL("Rules Found"), TL("Iterations"), 0, False, nIterationsLong, Nothing, _
         afNumRulesLongDisplay, mafAvgFittestLong, nIterationsShort, afNumRulesShortDisplay, afAvgFittestShort, False)
    End Sub

    ''' <summary>
    ''' anSigTypes and abRequired are read at indexes 1 to Genes, and index 0 is never read. atGA is
    ''' read only in dynamic mode, one entry per data window. bResume continues stored runs instead
    ''' of creating new tables.
    ''' </summary>
    Public Sub Run(ByVal oGeneticAlg As CGeneticAlgorithm, ByVal atGA() As CDynamicGA, ByVal anSigTypes() As Integer, _
            ByVal abRequired() As Boolean, ByVal bResume As Boolean)
        Dim sStack As String = [String].Empty

        Try
            ' Paired with PauseQueue(False) in the inner Finally, so the queue resumes even when
            ' the run throws.
            Call goProcess.PauseQueue(True)

            Dim nLabel As Integer

            Try
                Dim nNumLongs As Integer
                Dim nNumShorts As Integer

                Dim dStartDate As Date
                Dim dEndDate As Date
                Dim afProfitLong() As Single
                Dim aafDataSet(,) As Single
                Dim afAPRLong() As Single
                Dim anBarsInTradeLong() As Integer
                Dim afSNRLong() As Single
                Dim afExcursionLong() As Single
                Dim afWildersRiskLong() As Single
                Dim afVBATargetLong() As Single
                Dim adDates() As Date
                Dim anSignalCounter As Integer
                Dim lNumLongRecs As Long
                Dim lNumShortRecs As Long
                Dim abLongRequired() As Boolean
                Dim abShortRequired() As Boolean
                Dim nIdx As Integer
                Dim afTempData() As Single
                Dim nNumGenes As Integer
                Dim nNumMainLoops As Integer

                Call goProcess.DoEvents(True)

                ' Filled before DisplaySettings, which selects an entry of this list by index.
                lstDynamicStep.Items.Clear()
                lstDynamicStep.Items.Add(TL("Daily"))
                lstDynamicStep.Items.Add(TL("Weekly"))
                lstDynamicStep.Items.Add(TL("Monthly"))
                lstDynamicStep.Items.Add(TL("Quarterly"))
                lstDynamicStep.Items.Add(TL("Biyearly"))
                lstDynamicStep.Items.Add(TL("Yearly"))

                Call DisplaySettings(oGeneticAlg)

                ' nLabel records how far Run got, and the inner Catch logs it when an exception
                ' escapes.
                nLabel = 1

                ' Locks every settings frame while the run lasts and exposes only Stop and Reset,
                ' which act through the flags.
                Me.fraGenRules.Enabled = False
                Me.fraConstraints.Enabled = False
                Me.fraDataPeriod.Enabled = False
                Me.fraGASettings.Enabled = False
                Me.fraConvergence.Enabled = False
                Me.fraTrain.Enabled = False
                Me.cmdStopGA.Visible = True
                Me.cmdReset.Visible = True
                Me.cmdStopGA.Enabled = True
                Me.cmdReset.Enabled = True
                Me.Refresh()

                nLabel = 2

                nNumGenes = oGeneticAlg.Genes

                ' Type 0 genes count for both sides, 1 for long only and 2 for short only. For
                ' types 0, 2, 1, 0 this gives three longs and three shorts. Any other value counts
                ' for neither side.
                For nIdx = 1 To nNumGenes
                    Select Case anSigTypes(nIdx)
                        Case 0
                            nNumLongs = nNumLongs + 1
                            nNumShorts = nNumShorts + 1
                        Case 1
                            nNumLongs = nNumLongs + 1
                        Case 2
                            nNumShorts = nNumShorts + 1
                    End Select
                Next nIdx

                ' A static run makes a single pass and never assigns dStartDate or dEndDate. Both
                ' stay at the default Date, so GetDataSet adds no date filter for it.
                If oGeneticAlg.Dynamic = True Then
                    nNumMainLoops = atGA.Length
                Else
                    nNumMainLoops = 1
                End If

                For nIdx = 0 To nNumMainLoops - 1
                    If oGeneticAlg.Dynamic = True Then
                        dStartDate = atGA(nIdx).StartDataCollection
                        dEndDate = atGA(nIdx).EndDataCollection
                        Me.Text = TL("Run Genetic Algorithm - End Date: " & dEndDate)
                    End If

                    nLabel = 3

                    ' The long pass runs only if some gene applies to longs and the run is not set
                    ' to shorts only.
                    If ((nNumLongs > 0) And (oGeneticAlg.RunFor <> CGeneticAlgorithm.enuRunFor.enuShorts)) Then
                        ' Keeps the required flag of each non-short gene in gene order, the same
                        ' order GetDataSet uses for data columns, so slot k matches column k.
                        ' Types 0, 2, 1, 0 with flags T, F, F, T give T, F, T.
                        ReDim abLongRequired(nNumLongs - 1)

                        anSignalCounter = 0

                        For nScanner As Integer = 1 To oGeneticAlg.Genes
                            If (anSigTypes(nScanner) <> 2) Then
                                abLongRequired(anSignalCounter) = abRequired(nScanner)
                                anSignalCounter = anSignalCounter + 1
                            End If
                        Next nScanner

                        Me.txtNoGenes.Text = TL(nNumLongs)

                        Me.sbMainStatus.Panels(0).Text = TL("Loading Long Data Samples.")
                        Me.Refresh()

                        ' GetDataSet returns the number of rows read, so one less is passed on as
                        ' the record count. An empty data set makes GetDataSet return 0, which
                        ' gives -1 here.
                        lNumLongRecs = GetDataSet(oGeneticAlg, anSigTypes, aafDataSet, afProfitLong, afAPRLong, anBarsInTradeLong, _
                         afSNRLong, afExcursionLong, afWildersRiskLong, afVBATargetLong, adDates, nNumLongs, True, dStartDate, dEndDate) - 1

                        Me.sbMainStatus.Panels(0).Text = TL("Rescaling and Discretizing Long Data Samples.")
                        Me.Refresh()

                        nLabel = 4

                        ' After the subtraction this needs at least two rows read; otherwise the
                        ' long pass is skipped.
                        If lNumLongRecs > 0 Then
                            ReDim afTempData(lNumLongRecs - 1)

                            ' When rescaling reports False, no tables are prepared and the GA is
                            ' not run for this side.
                            If oGeneticAlg.RescaleDataSet(nNumLongs, lNumLongRecs, aafDataSet, True) = True Then
                                nLabel = 5

                                Me.sbMainStatus.Panels(0).Text = TL("Running Genetic Algorithm for Longs.")
                                Me.Refresh()

                                ' A new run saves a grid for each window, but it creates the info
                                ' and rules tables only for the first window, so later windows add
                                ' to the same tables. Resuming reuses whatever tables already
                                ' exist.
                                If bResume = False Then
                                    oGeneticAlg.SaveGrid(nNumLongs, True, dEndDate)

                                    If nIdx = 0 Then
                                        oGeneticAlg.CreateInfoTable(True)
                                        oGeneticAlg.CreateRulesTable(True, nNumLongs)
                                    End If
                                End If

                                Call RunGA(oGeneticAlg, dStartDate, dEndDate, aafDataSet, afProfitLong, afAPRLong, anBarsInTradeLong, _
                                 afSNRLong, afExcursionLong, afWildersRiskLong, afVBATargetLong, adDates, lNumLongRecs, True, nNumLongs, _
                                 bResume, anSigTypes, abLongRequired)

                                ' RunGA leaves mbStop set after any Stop, so it is cleared here so
                                ' that the short pass and later windows can run. After Reset,
                                ' mbQuit keeps both flags set.
                                If mbQuit = False Then mbStop = False
                            End If

                            nLabel = 6
                        End If
                    End If

                    ' mbStop is still set here only after a Reset or a close, and then the short
                    ' pass is skipped.
                    If ((nNumShorts > 0) And (oGeneticAlg.RunFor <> CGeneticAlgorithm.enuRunFor.enuLongs) And _
                            (mbStop = False)) Then
                        ' Same packing as for longs, keeping every gene that is not long-only.
                        ReDim abShortRequired(nNumShorts - 1)

                        anSignalCounter = 0

                        For nScanner As Integer = 1 To oGeneticAlg.Genes
                            If (anSigTypes(nScanner) <> 1) Then
                                abShortRequired(anSignalCounter) = abRequired(nScanner)
                                anSignalCounter = anSignalCounter + 1
                            End If
                        Next nScanner

                        Me.txtNoGenes.Text = TL(nNumShorts)

                        Me.sbMainStatus.Panels(0).Text = TL("Loading Short Data Samples.")
                        Me.Refresh()

                        ' The same arrays, despite their Long names, are reused to hold the
                        ' short-side data, and GetDataSet redimensions them all.
                        lNumShortRecs = GetDataSet(oGeneticAlg, anSigTypes, aafDataSet, afProfitLong, afAPRLong, anBarsInTradeLong, _
                         afSNRLong, afExcursionLong, afWildersRiskLong, afVBATargetLong, adDates, nNumShorts, False, dStartDate, _
                         dEndDate) - 1

                        nLabel = 7

                        Me.sbMainStatus.Panels(0).Text = TL("Rescaling and Discretizing Short Data Samples.")
                        Me.Refresh()

                        ' Needs at least two rows, as on the long side.
                        If lNumShortRecs > 0 Then
                            ReDim afTempData(lNumShortRecs - 1)

                            If oGeneticAlg.RescaleDataSet(nNumShorts, lNumShortRecs, aafDataSet, False) = True Then
                                nLabel = 8

                                Me.sbMainStatus.Panels(0).Text = TL("Running Genetic Algorithm for Shorts.")
                                Me.Refresh()

                                If bResume = False Then
                                    oGeneticAlg.SaveGrid(nNumShorts, False, dEndDate)

                                    If nIdx = 0 Then
                                        oGeneticAlg.CreateInfoTable(False)
                                        oGeneticAlg.CreateRulesTable(False, nNumShorts)
                                    End If
                                End If

                                Call RunGA(oGeneticAlg, dStartDate, dEndDate, aafDataSet, afProfitLong, afAPRLong, anBarsInTradeLong, _
                                 afSNRLong, afExcursionLong, afWildersRiskLong, afVBATargetLong, adDates, lNumShortRecs, False, nNumShorts, _
                                 bResume, anSigTypes, abShortRequired)

                                ' As after the long pass, a plain Stop ends only this side.
                                If mbQuit = False Then mbStop = False

                                nLabel = 9
                            End If
                        End If
                    End If

                    ' A Reset or close ends all remaining dynamic windows. A plain Stop only ends
                    ' the current side.
                    If mbQuit = True Then Exit For
                Next nIdx

                nLabel = 10

                ' mbQuit is set before Close so that the closing handler sees a finished run and
                ' shows no abort message.
                Call goProcess.DoEvents(True)

                Me.sbMainStatus.Dispose()
                mbQuit = True
                Me.Close()

                nLabel = 11
            Catch ex As Exception
                ' Logs the label reached and whether the algorithm object was missing, then wraps
                ' the error with the current Err values and throws it on.
                Call modOTError.Log("frmGARun.Run Label: {0}; {1}", nLabel, (oGeneticAlg Is Nothing))
                Throw New CException(Err.Number, Err.Description, ex)
            Finally
                ' Runs on every exit from the inner block, success or failure.
                Call goProcess.PauseQueue(False)
            End Try
        Catch ex As Exception When (modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStack))
            ' The When filter decides whether the wrapped exception is logged here. If the filter
            ' returns False, the exception goes on to Run's caller.
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + _
             "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one side's data set into the ByRef arrays and returns the number of rows read. It
    ''' returns 0 when the expected size is zero or less, or when the query returns no table. Genes
    ''' go into afData rows in gene order, keeping type 0 plus this side's type.
    ''' </summary>
    Private Function GetDataSet(ByVal oGeneticAlg As CGeneticAlgorithm, ByVal anSigTypes() As Integer, ByRef afData(,) As Single, ByRef afProfit() As Single, _
            ByRef afAPR() As Single, ByRef anBarsInTrade() As Integer, ByRef afSNR() As Single, ByRef afExcursion() As Single, _
            ByRef afWildersRisk() As Single, ByRef afVBATarget() As Single, ByRef adDates() As Date, ByVal nNumGenes As Integer, _
            ByVal bLong As Boolean, ByVal dStartDate As Date, ByVal dEndDate As Date) As Integer
        Dim sSubRun As String
        Dim sSQL As String
        Dim dtXResult As DataTable
        Dim nIdx As Integer
        Dim nGeneCounter As Integer
        Dim lCounter As Integer
        Dim nDatasetSize As Integer

        sSubRun = IIf(bLong, "Long", "Short")
        ' The expected size, taken before the query, sets the length of every output array.
        nDatasetSize = oGeneticAlg.GetDataSetSize(IIf(bLong, CGeneticAlgorithm.enuRunFor.enuLongs, _
         CGeneticAlgorithm.enuRunFor.enuShorts), dStartDate, dEndDate, False)

        ' Nothing in an Integer function returns 0, and the ByRef arrays are left as they were.
        If nDatasetSize <= 0 Then Return Nothing

        ' afData is gene-major: the first index is the packed gene slot and the second is the
        ' record.
        ReDim afData(nNumGenes - 1, nDatasetSize - 1)

        ReDim afProfit(nDatasetSize - 1)
        ReDim afAPR(nDatasetSize - 1)
        ReDim anBarsInTrade(nDatasetSize - 1)
        ReDim afSNR(nDatasetSize - 1)
        ReDim afExcursion(nDatasetSize - 1)
        ReDim afWildersRisk(nDatasetSize - 1)
        ReDim afVBATarget(nDatasetSize - 1)
        ReDim adDates(nDatasetSize - 1)

        Dim sDataTable = oGeneticAlg.Name & "_Data"

        ' Rows for genes of both sides (type 0) plus this side's own type are selected. Longs use
        ' type 1 and shorts type 2.
        sSQL = "SELECT * FROM [" & sDataTable & "] WHERE ([SignalType] = 0 OR [SignalType] = " & _
         IIf(bLong, 1, 2) & ")"

        sSQL = sSQL & " AND Filter" & sSubRun & " = True"

        ' The date filter applies only when dEndDate is set. The row date must be on or after the
        ' start, and this side's target date must fall strictly before the end, written as Jet #
        ' literals in US format.
        If dEndDate <> Nothing Then sSQL = sSQL & " AND DATE >= #" & modDBUtils.DateFormatToUS(dStartDate) & "# AND TargetDate" & sSubRun & _
         " < #" & modDBUtils.DateFormatToUS(dEndDate) & "#"

        ' Opens the algorithm's own database file at oGeneticAlg.Path through the Jet OLEDB
        ' provider, in a shared mode.
        Dim Connection1 As New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" & oGeneticAlg.Path)
        Connection1.Open()

        Try
        dtXResult = Connection1.GetDataTable(sSQL, sDataTable)

        ' A missing table closes the connection here and the function falls through, returning 0.
        If dtXResult Is Nothing Then
            Connection1.Close()
            Connection1.Dispose()
            Connection1 = Nothing
        Else
            For lCounter = 0 To dtXResult.Rows.Count - 1
                ' Each side-specific metric is read from the column with the matching Long or
                ' Short suffix.
                afProfit(lCounter) = dtXResult.Rows(lCounter)(IIf(bLong, "ProfitLong", "ProfitShort"))
                afAPR(lCounter) = dtXResult.Rows(lCounter)(IIf(bLong, "APRLong", "APRShort"))
                anBarsInTrade(lCounter) = dtXResult.Rows(lCounter)(IIf(bLong, "BarsInTradeLong", "BarsInTradeShort"))
                afSNR(lCounter) = dtXResult.Rows(lCounter)(IIf(bLong, "SNRLong", "SNRShort"))
                afExcursion(lCounter) = dtXResult.Rows(lCounter)(IIf(bLong, "ExcursionLong", "ExcursionShort"))
                afWildersRisk(lCounter) = dtXResult.Rows(lCounter)(IIf(bLong, "WildersRiskLong", "WildersRiskShort"))
                afVBATarget(lCounter) = dtXResult.Rows(lCounter)(IIf(bLong, "VBATargetLong", "VBATargetShort"))
                adDates(lCounter) = dtXResult.Rows(lCounter)("Date")

                nGeneCounter = 0

                ' Uses the same gene filter as the required-flag packing in Run, so column
                ' nGeneCounter of afData lines up with abRequired slot nGeneCounter.
                For nIdx = 1 To oGeneticAlg.Genes
                    If ((anSigTypes(nIdx) = 0) Or CBool(IIf(bLong, _
                     (anSigTypes(nIdx) = 1), (anSigTypes(nIdx) = 2)))) Then
                        afData(nGeneCounter, lCounter) = dtXResult.Rows(lCounter)("Gene" & CStr(nIdx))
                        nGeneCounter = nGeneCounter + 1
                    End If
                Next nIdx

                ' Updates the progress text only every 250 rows. For example, row 500 of a
                ' 2000-row set shows 25.0.
                If lCounter Mod 250 = 0 Then
                    Me.sbMainStatus.Panels(0).Text = TL("Loading " & IIf(bLong, "Long", "Short") & " Data Samples (%1%).", _
                     Format(lCounter / nDatasetSize * 100, "#.0"))
                End If
            Next lCounter

            dtXResult.Dispose()
            dtXResult = Nothing

            Connection1.Close()
            Connection1.Dispose()
            Connection1 = Nothing

            ' After a completed For loop the counter is one past the last index, so this returns
            ' the number of rows read.
            Return lCounter
        End If
        Finally
            ' Guards the early Nothing-table path and any exception during the read. Connection1
            ' is set to Nothing after each close, so it is never closed twice.
            If Connection1 IsNot Nothing Then
                Connection1.Close()
                Connection1.Dispose()
                Connection1 = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs the evolve, fitness and ordering loop for one side until Stop or the iteration budget
    ''' ends it. It records each iteration through SaveInfo and in the local arrays, and also in the
    ''' module fields for longs. It clears both flags on entry, so a click matters only while this
    ''' loop runs.
    ''' </summary>
    Private Sub RunGA(ByVal oGeneticAlg As CGeneticAlgorithm, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef anDataSet(,) As Single, _
            ByVal afProfit() As Single, ByVal afAPR() As Single, ByVal anBarsInTrade() As Integer, ByVal afSNR() As Single, _
            ByVal afExcursion() As Single, ByVal afWildersRisk() As Single, ByVal afVBATarget() As Single, ByVal adDates() As Date, _
            ByVal lNumRecs As Long, ByVal bLong As Boolean, ByVal nGenes As Integer, ByVal bResume As Boolean, _
            ByVal anSignalTypes() As Integer, ByVal abRequired() As Boolean)

        Dim afAvgFittestLong() As Single = Nothing
        Dim anNumRulesLong() As Integer = Nothing
        Dim nNumRules As Integer
        Dim nIterations As Integer
        Dim sngPct As Single
        Dim nStartIterations As Integer = 0

        mbQuit = False
        mbStop = False

        ' The first argument is True only here; the periodic reinitialization in the loop passes
        ' False.
        Call oGeneticAlg.InitializePopulation(True, nGenes, bLong, abRequired)

        ' When resuming, the stored history up to dEndDate is loaded and numbering continues after
        ' it.
        If bResume = True Then
            Me.sbMainStatus.Panels(0).Text = TL("Loading existing " & IIf(bLong, "Long", "Short") & " Rules.")
            oGeneticAlg.GetNoOfIterations(bLong, dEndDate, nIterations)

            If nIterations > 0 Then
                ReDim afAvgFittestLong(nIterations)
                ReDim anNumRulesLong(nIterations)

                oGeneticAlg.GetInfo(bLong, dEndDate, afAvgFittestLong, anNumRulesLong)

                ' Stored good rules are loaded only if the last recorded iteration had found any
                ' rules.
                If anNumRulesLong(nIterations) > 0 Then
                    oGeneticAlg.LoadGoodRules(bLong, dEndDate, nGenes)
                End If
            End If

            ' The iteration budget counts from the resumed point. Resuming at 40 with Iterations =
            ' 100 runs up to iteration 140.
            nStartIterations = nIterations
        End If

        ' Draws the starting state, which is the loaded history when resuming and otherwise
        ' Nothing arrays at iteration 0.
        PlotCurve(oGeneticAlg, bLong, nIterations, anNumRulesLong, afAvgFittestLong)

        Do
            nIterations = nIterations + 1

            ' Both arrays grow by one slot per iteration and keep earlier values, so index k
            ' always holds iteration k.
            ReDim Preserve afAvgFittestLong(nIterations)
            ReDim Preserve anNumRulesLong(nIterations)

            ' The order is required: evolve the population, score it against this side's data,
            ' then rank it. OrderByFitness returns the average fitness and fills nNumRules and
            ' sngPct through ByRef arguments.
            oGeneticAlg.Evolve(bLong, nGenes, abRequired)

            oGeneticAlg.CalculateFitness(anDataSet, afProfit, afAPR, anBarsInTrade, afSNR, afExcursion, afWildersRisk, _
             afVBATarget, adDates, lNumRecs, nGenes)

            afAvgFittestLong(nIterations) = oGeneticAlg.OrderByFitness(nNumRules, bLong, dStartDate, dEndDate, nGenes, sngPct, _
             abRequired)

            anNumRulesLong(nIterations) = nNumRules

            ' IEEERemainder is 0 when the count is a multiple of Reinitialize, so with 50 the
            ' population restarts at 50, 100 and so on. A Reinitialize of 0 gives NaN, so the
            ' population never restarts.
            If Math.IEEERemainder(nIterations, oGeneticAlg.Reinitialize) = 0 Then
                Call oGeneticAlg.InitializePopulation(False, nGenes, bLong, abRequired)
            End If

            ' Only the long pass copies its values into the fields, which the later short-side
            ' plot reads.
            If bLong = True Then
                ReDim Preserve mafAvgFittestLong(nIterations)
                mafAvgFittestLong(nIterations) = afAvgFittestLong(nIterations)

                ReDim Preserve manNumRulesLong(nIterations)
                manNumRulesLong(nIterations) = anNumRulesLong(nIterations)

                mnLongIterations = nIterations
            End If

            ' Progress is written only while the status bar still belongs to a form.
            If (Me.sbMainStatus.FindForm Is Nothing) = False Then
                Me.sbMainStatus.Panels(0).Text = TL("Running GA for " & IIf(bLong, "Longs", "Shorts") & " - Iteration: " & _
                 nIterations & ". Fitness: " & Math.Round(afAvgFittestLong(nIterations), 2) & " %.")
                Me.sbMainStatus.Panels(1).Text = TL("%1 rules found (%2).", nNumRules, Format(sngPct, "#.00"))
            End If

            ' A single point is not plotted; the curve is redrawn only from the second iteration
            ' on.
            If nIterations > 1 Then
                PlotCurve(oGeneticAlg, bLong, nIterations, anNumRulesLong, afAvgFittestLong)
            End If

            Call oGeneticAlg.SaveInfo(bLong, nIterations, dEndDate, afAvgFittestLong(nIterations), nNumRules, anSignalTypes)

            ' Do...Loop While runs at least one iteration. The flags are checked right after this
            ' call, so a Stop or Reset taken during it ends the loop here. In Manual mode only the
            ' flags end the loop.
            Call goProcess.DoEvents(True)
        Loop While Not mbStop And (oGeneticAlg.Manual Or nIterations < (nStartIterations + oGeneticAlg.Iterations))

        ' After a Reset or close, the grid, rules and info tables of both sides are deleted, not
        ' just this side's.
        If mbQuit = True Then
            oGeneticAlg.DeleteGridTable(True)
            oGeneticAlg.DeleteGridTable(False)
            oGeneticAlg.DeleteRulesTable(True)
            oGeneticAlg.DeleteRulesTable(False)
            oGeneticAlg.DeleteInfoTable(True)
            oGeneticAlg.DeleteInfoTable(False)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the plot for the side being run. A long pass shows only the long series. A short
    ''' pass shows the stored long series from the module fields beside the short one.
    ''' </summary>
    Private Sub PlotCurve(ByVal oGeneticAlg As CGeneticAlgorithm, ByVal bLong As Boolean, ByVal nIterations As Integer, ByVal anNumRules() As Integer, ByVal afAvgFitness() As Single)
        Dim sMode As String
        Dim anNumRulesLongDisplay() As Single = Nothing

        Select Case oGeneticAlg.FitnessType
            Case CGeneticAlgorithm.enuFitnessType.enuProfit
                sMode = TL("Profit per Trade")

            Case CGeneticAlgorithm.enuFitnessType.enuAPR
                sMode = TL("APR")

            Case CGeneticAlgorithm.enuFitnessType.enuHitRate
                sMode = TL("Hit Rate")

            Case CGeneticAlgorithm.enuFitnessType.enuSignalToNoise
                sMode = TL("Signal To Noise Ratio")

            Case CGeneticAlgorithm.enuFitnessType.enuExcursion
                sMode = TL("Profit vs. Excursion")

            Case CGeneticAlgorithm.enuFitnessType.enuWildersRisk
                sMode = TL("Signal vs. Wilders Risk")

            Case CGeneticAlgorithm.enuFitnessType.enuOmniLanguageFormula
                sMode = TL("OmniLanguage Formula")

            Case Else
                sMode = "?"

        End Select

        ' The rule counts are widened to Single for the plot, and a Nothing input is passed on as
        ' Nothing.
        If bLong = True Then
            If anNumRules Is Nothing = False Then
                ReDim anNumRulesLongDisplay(anNumRules.Length - 1)
                anNumRules.CopyTo(anNumRulesLongDisplay, 0)
            End If

            ctlCurvePlot1.Initialize(sMode, TL("Rules Found"), TL("Iterations"), 0, False, nIterations, Nothing, _
             anNumRulesLongDisplay, afAvgFitness, 0, Nothing, Nothing, False)
        Else
            ' Uses the long history stored during the earlier long pass. If no long pass ran in
            ' this session, the long series stays Nothing.
            If manNumRulesLong Is Nothing = False Then
                ReDim anNumRulesLongDisplay(manNumRulesLong.Length - 1)
                manNumRulesLong.CopyTo(anNumRulesLongDisplay, 0)
            End If

            Dim afTemp() As Single = Nothing

            If anNumRules Is Nothing = False Then
                ReDim afTemp(anNumRules.Length - 1)
                anNumRules.CopyTo(afTemp, 0)
            End If

            ' mnLongIterations gives the length of the long series, and nIterations gives the
            ' length of the short one.
            ctlCurvePlot1.Initialize(sMode, TL("Rules Found"), TL("Iterations"), 0, False, mnLongIterations, Nothing, _
             anNumRulesLongDisplay, mafAvgFittestLong, nIterations, afTemp, afAvgFitness, False)
        End If

        ' Refresh repaints the control at once with the new series.
        Me.ctlCurvePlot1.Refresh()
    End Sub

End Class
