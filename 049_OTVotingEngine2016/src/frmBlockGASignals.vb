' Provides the settings dialog for a GA-signals block: genes, training target, data-collection
' period, trading filters, rule constraints and GA tuning. The caller first calls Initialize,
' which copies the supplied GA into a private working instance (moGA) and fills the controls from
' it; the form is then shown, and Load queries which knowledge bases and samples already exist.
' While the user edits, the event handlers set two flags, mbDirty and mbNeedNewSamples. OK
' validates the input, asks before deleting stale knowledge bases or samples, compacts the
' database and closes with OK. The caller must then call GetValues, which writes the controls back
' into moGA and hands that instance back.
Option Strict Off
Option Explicit On
Friend Class frmBlockGASignals
    Inherits DrasaDex.frmBase
    ''' <summary>
    ''' Database path of the block. It is passed to the GA constructor, to DBCompact and to CIni,
    ''' and its file name without extension serves as the script name for the gene, target and
    ''' filter scripts.
    ''' </summary>
    Private msPath As String
    Private msUniqueID As String
    ''' <summary>
    ''' Prefix for the generated script names: "Gene", "Target", and "FilterLong" or "FilterShort"
    ''' are appended to it.
    ''' </summary>
    Private msVBABaseName As String
    ''' <summary>
    ''' Set by any handler whose change could invalidate existing knowledge bases; cmdOK uses it to
    ''' decide whether to offer deleting them.
    ''' </summary>
    Private mbDirty As Boolean
    ''' <summary>
    ''' Set only by handlers that change what data is collected (period, dynamic stepping, filters,
    ''' inputs), or by a dirty target control; it means existing samples no longer match. Every
    ''' handler that sets it also sets mbDirty.
    ''' </summary>
    Private mbNeedNewSamples As Boolean
    ''' <summary>
    ''' Working GA instance built in InitGA. The caller's object is not edited directly; GetValues
    ''' returns this instance instead.
    ''' </summary>
    Private moGA As OTGeneticAlgorithmSolver2016.CGeneticAlgorithm
    ''' <summary>
    ''' mbLong, mbShort and mbSamples are filled by CheckExistance from moGA.CheckKBs and record
    ''' whether long KBs, short KBs and collected samples currently exist.
    ''' </summary>
    Private mbLong As Boolean
    Private mbShort As Boolean
    Private mbSamples As Boolean
    ''' <summary>
    ''' When True, OK returns Cancel without validating or saving anything.
    ''' </summary>
    Private mbBlockReadOnly As Boolean
    ''' <summary>
    ''' Declared WithEvents so that ctlAIEditor1_AddNewInput can react when a gene input is added.
    ''' </summary>
    Friend WithEvents ctlAIEditor1 As New ctlAIEditor
    Friend ctlAITarget1 As New ctlAITarget

    ''' <summary>
    ''' Localized caption used as the title of this form's validation and confirmation message
    ''' boxes.
    ''' </summary>
    Private BLOCK As String = DrasaDex.modLocalize.TL("GA Signals Block", New String() {})

    ''' <summary>
    ''' Overrides the base form hook to replace captions and tooltips with localized text taken from
    ''' TL.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = DrasaDex.modLocalize.TL("GA Signals", New [String]() {})

        cmdOK.Text = DrasaDex.modLocalize.TL("&OK", New String() {})
        cmdCancel.Text = DrasaDex.modLocalize.TL("&Cancel", New String() {})


        ToolTip1.SetToolTip(optLongs, DrasaDex.modLocalize.TL("Train the GA for longs only.", New String() {}))
        ToolTip1.SetToolTip(optShorts, DrasaDex.modLocalize.TL("Train the GA for shorts only.", New String() {}))
        ToolTip1.SetToolTip(optBoth, DrasaDex.modLocalize.TL("Train the GA for both longs and shorts.", New String() {}))
        ToolTip1.SetToolTip(optBacktest, DrasaDex.modLocalize.TL("Use the baktest period for data collection.", New String() {}))
        ToolTip1.SetToolTip(optCustomDate, DrasaDex.modLocalize.TL("Use a custom data collection period.", New String() {}))
        ToolTip1.SetToolTip(txtBarsPriorTo, DrasaDex.modLocalize.TL("Number of bars used for data collection.", New String() {}))
        ToolTip1.SetToolTip(txtLastDate, DrasaDex.modLocalize.TL("Date of the last bar used for data collection.", New String() {}))
        ToolTip1.SetToolTip(chkProfit, DrasaDex.modLocalize.TL("Enable the Profit requirement for training.", New String() {}))
        ToolTip1.SetToolTip(chkHitRate, DrasaDex.modLocalize.TL("Enable the Hit Rate requirement for training.", New String() {}))
        ToolTip1.SetToolTip(chkAPR, DrasaDex.modLocalize.TL("Enable the APR requirement for training.", New String() {}))
        ToolTip1.SetToolTip(chkHits, DrasaDex.modLocalize.TL("Enable the Hits requirement for training.", New String() {}))
        ToolTip1.SetToolTip(txtProfit, DrasaDex.modLocalize.TL("Specify the minimum required Average Profit for rules.", New String() {}))
        ToolTip1.SetToolTip(txtHitRate, DrasaDex.modLocalize.TL("Specify the minimum required Average Hit Rate for rules.", New String() {}))
        ToolTip1.SetToolTip(txtMinProfit, DrasaDex.modLocalize.TL("Specify the minimum Profit required for successful hits.", New String() {}))
        ToolTip1.SetToolTip(txtAPR, DrasaDex.modLocalize.TL("Specify the minimum required Average APR for rules.", New String() {}))
        ToolTip1.SetToolTip(txtHits, DrasaDex.modLocalize.TL("Specify the minimum required number of Hits for rules.", New String() {}))
        ToolTip1.SetToolTip(txtUniqueness, DrasaDex.modLocalize.TL("Specify the minimum required Uniqueness for rules.", New String() {}))
        ToolTip1.SetToolTip(chkAutomatic, DrasaDex.modLocalize.TL("Automatically conifgure the GA.", New String() {}))
        ToolTip1.SetToolTip(chkDontCare, DrasaDex.modLocalize.TL("Allow Don't Care genes during training.", New String() {}))
        ToolTip1.SetToolTip(txtMinGenes, DrasaDex.modLocalize.TL("Specify the minimum number of active genes when Don't Care genes are allowed.", New String() {}))
        ToolTip1.SetToolTip(txtNumRules, DrasaDex.modLocalize.TL("Specify the number of surviving chromosomes at the end of each iteration.", New String() {}))
        ToolTip1.SetToolTip(txtDiscretization, DrasaDex.modLocalize.TL("Specify the number of intervals in which to discretize the continuous measurements.", New String() {}))
        ToolTip1.SetToolTip(txtPopSize, DrasaDex.modLocalize.TL("Specify the total number of population size.", New String() {}))
        ToolTip1.SetToolTip(txtMutation, DrasaDex.modLocalize.TL("Specify the percentage of chromosomes that undergo mutation at each iteration.", New String() {}))
        ToolTip1.SetToolTip(optManual, DrasaDex.modLocalize.TL("Manually stop the training session.", New String() {}))
        ToolTip1.SetToolTip(optMaxIter, DrasaDex.modLocalize.TL("Stop training after a set number of iterations.", New String() {}))
        ToolTip1.SetToolTip(txtIterations, DrasaDex.modLocalize.TL("Specify the total number of iterations.", New String() {}))
        ToolTip1.SetToolTip(txtReInitialize, DrasaDex.modLocalize.TL("Specify the number of iteration after which the population is randomly reinitialized.", New String() {}))
        ToolTip1.SetToolTip(chkRerun, DrasaDex.modLocalize.TL("Enable training.", New String() {}))
        ToolTip1.SetToolTip(cmdReset, DrasaDex.modLocalize.TL("Delete current Knowledge Bases and/or collected Samples.", New String() {}))
        ToolTip1.SetToolTip(cmdCancel, DrasaDex.modLocalize.TL("Cancel any changes made.", New String() {}))
        ToolTip1.SetToolTip(cmdOK, DrasaDex.modLocalize.TL("Accept the changes.", New String() {}))
    End Sub

    ''' <summary>
    ''' Base-form hook that sizes the two custom editors; each one receives its placeholder label
    ''' from the designer.
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()
        ctlAIEditor1.SetControlSize(lblctlAIEditor)
        ctlAITarget1.SetControlSize(Me.lblctlAITarget)
    End Sub

    ''' <summary>
    ''' Each handler wraps its body in a Try whose exception filter runs FilterNativeException
    ''' before the stack unwinds, so native details can be gathered into sNativeMessage. The
    ''' exception is caught and logged only when the filter returns True; otherwise it propagates.
    ''' </summary>
    Private Sub frmBlockGASignals_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sNativeMessage As String = String.Empty

        Try

            ' CheckExistance returns at once if moGA is still Nothing, so Load has an effect only
            ' when Initialize ran before the form was shown.
            CheckExistance()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' When the form closes, a CIni is opened for this block's path and ID and disposed at once.
    ''' Because Len returns 0 for a Nothing string, nothing happens if Initialize never ran.
    ''' </summary>
    Private Sub frmBlockGASignals_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim sNativeMessage As String = String.Empty

        Try

            If Len(msPath) > 0 And Len(msUniqueID) > 0 Then
                Dim ini As OTUtility2016.CIni = New OTUtility2016.CIni(msPath, msUniqueID)
                ini.Dispose()
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Validates the input, confirms deletion of data that the edits make stale, compacts the
    ''' database, and closes with OK. The settings themselves are copied into moGA later, by
    ''' GetValues.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sNativeMessage As String = String.Empty

        Try

            If mbBlockReadOnly Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Exit Sub
            End If

            Dim colGenes As Collection

            ' GetValues fills colGenes ByRef. The count it returns is the gene count checked by
            ' ValidateInput and stored into moGA.Genes below.
            ctlAIEditor1.GetValues(colGenes)

            Dim nInput As Integer = colGenes.Count

            ' With no genes the dialog stays open. The message box returns without setting
            ' DialogResult, so the user can keep editing.
            If nInput = 0 Then
                MsgBox(DrasaDex.modLocalize.TL("No genes were specified!", New String() {}), , BLOCK)
                Exit Sub
            End If
            ' Validation has to pass before GetValues is called, because GetSettings converts the
            ' text boxes with CSng, CInt and CShort, which would throw on non-numeric text.
            If Not ValidateInput(nInput) Then Exit Sub

            ' A changed target invalidates both the samples and the knowledge bases, so the target
            ' control's Dirty flag is merged into both flags.
            mbNeedNewSamples = mbNeedNewSamples Or ctlAITarget1.Dirty

            mbDirty = mbDirty Or ctlAITarget1.Dirty

            ' The prompt is built in two parts: this common opening plus a tail chosen by the
            ' branch below that matches what is about to be deleted.
            Dim sMessage As String = DrasaDex.modLocalize.TL("The changes you have made require that you delete the ", New String() {})

            ' First branch: new samples are needed, samples exist and at least one KB exists, so
            ' KBs, samples and both info tables are deleted together. For example, after a filter
            ' edit (which sets both flags), with long KBs and samples present, this branch runs.
            ' Answering No leaves the dialog open.
            If mbNeedNewSamples And mbSamples And mbDirty And (mbLong Or mbShort) Then
                sMessage &= DrasaDex.modLocalize.TL("knowledge bases and data samples. Are you sure?", New String() {})
                If MsgBox(sMessage, MsgBoxStyle.YesNo, BLOCK) = MsgBoxResult.Yes Then
                    moGA.DeleteKBs()
                    moGA.DeleteSamples()
                    moGA.DeleteInfoTable(True)
                    moGA.DeleteInfoTable(False)
                    chkRerun.Checked = True
                Else
                    Exit Sub
                End If
            ElseIf mbDirty And (mbLong Or mbShort) Then
                sMessage &= DrasaDex.modLocalize.TL("knowledge bases. Are you sure?", New String() {})
                If MsgBox(sMessage, MsgBoxStyle.YesNo, BLOCK) = MsgBoxResult.Yes Then
                    moGA.DeleteKBs()
                    moGA.DeleteInfoTable(True)
                    moGA.DeleteInfoTable(False)
                    chkRerun.Checked = True
                Else
                    Exit Sub
                End If
            ElseIf mbNeedNewSamples And mbSamples Then
                sMessage &= DrasaDex.modLocalize.TL("data samples. Are you sure?", New String() {})
                If MsgBox(sMessage, MsgBoxStyle.YesNo, BLOCK) = MsgBoxResult.Yes Then
                    moGA.DeleteSamples()
                    chkRerun.Checked = True
                Else
                    Exit Sub
                End If
            End If

            ' Compaction runs whether or not anything was deleted.
            OTUtility2016.modDBUtils.DBCompact(msPath)

            ' A GA that has no genes yet, or no minimum number of active genes, gets default
            ' settings before the new gene count is stored.
            If moGA.Genes = 0 Or moGA.ConstraintMinNumActiveGenes = 0 Then moGA.InitializeSettings(True)

            moGA.Genes = nInput

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim sNativeMessage As String = String.Empty

        Try

            Me.Close()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the reset dialog, deletes whatever the user selects, and then refreshes the existence
    ''' flags and captions.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Dim sNativeMessage As String = String.Empty

        Try
            Dim frmReset As OTGeneticAlgorithmSolver2016.frmGAReset = New OTGeneticAlgorithmSolver2016.frmGAReset()
            Dim bKBs, bSamples As Boolean

            ' The reset dialog is told whether any KB exists (long or short) and whether samples
            ' exist.
            frmReset.Initialize(mbLong Or mbShort, mbSamples)
            If frmReset.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                frmReset.GetValues(bKBs, bSamples)
                If bKBs Then
                    moGA.DeleteKBs()
                    moGA.DeleteInfoTable(True)
                    moGA.DeleteInfoTable(False)
                End If
                If bSamples Then moGA.DeleteSamples()
                ' Ticking Rerun after any deletion makes sure the block is trained again.
                If bKBs Or bSamples Then chkRerun.Checked = True
            End If
            frmReset.Dispose()

            ' Re-queried so that the Rerun caption and the Reset button reflect what was just
            ' deleted.
            CheckExistance()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Checking Automatic regenerates the GA tuning values and shows them; unchecking only enables
    ''' the tuning fields for manual entry. Either change marks the block dirty.
    ''' </summary>
    Private Sub chkAutomatic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomatic.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            ' moGA is Nothing until Initialize runs, and this event can fire before that.
            If (Not moGA Is Nothing) And chkAutomatic.Checked Then
                moGA.InitializeSettings(False)
                InitSettings(True)
            End If
            ' These enables are applied after InitSettings(True), which also sets them, so both
            ' paths leave the same state.
            chkDontCare.Enabled = Not chkAutomatic.Checked
            txtMinGenes.Enabled = Not chkAutomatic.Checked And chkDontCare.Checked
            txtNumRules.Enabled = Not chkAutomatic.Checked
            txtPopSize.Enabled = Not chkAutomatic.Checked
            txtDiscretization.Enabled = Not chkAutomatic.Checked
            txtMutation.Enabled = Not chkAutomatic.Checked
            mbDirty = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' The DontCare checkbox is also handled by GenericUIEvent, which sets mbDirty, so this handler
    ''' only adjusts which fields are enabled.
    ''' </summary>
    Private Sub chkDontCare_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDontCare.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtMinGenes.Enabled = Not chkAutomatic.Checked And chkDontCare.Checked
            If txtMinGenes.Enabled Then  'When true then minGenes must be at least 1 otherwise the GA will not run :)
                ' Inside this branch chkDontCare is always checked, since it is part of the
                ' Enabled condition, so the box is reset to 3 every time Don't Care is turned on
                ' with Automatic off.
                txtMinGenes.Text = IIf(chkDontCare.Checked, 3, 1)
            End If
            txtNumRules.Enabled = Not chkAutomatic.Checked
            txtPopSize.Enabled = Not chkAutomatic.Checked
            txtDiscretization.Enabled = Not chkAutomatic.Checked
            txtMutation.Enabled = Not chkAutomatic.Checked
            txtIterations.Enabled = Not optManual.Checked

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Each constraint checkbox enables its own value box and marks the rules dirty. Disabled
    ''' values are still kept in the text, but GetSettings does not copy them.
    ''' </summary>
    Private Sub chkProfit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProfit.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtProfit.Enabled = chkProfit.Checked
            mbDirty = True
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' The hit-rate constraint has two values: the required rate and the minimum profit that counts
    ''' as a hit. Both boxes follow this one checkbox.
    ''' </summary>
    Private Sub chkHitRate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHitRate.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtHitRate.Enabled = chkHitRate.Checked
            txtMinProfit.Enabled = chkHitRate.Checked
            mbDirty = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    Private Sub chkAPR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAPR.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtAPR.Enabled = chkAPR.Checked
            mbDirty = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    Private Sub chkHits_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHits.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtHits.Enabled = chkHits.Checked
            mbDirty = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    Private Sub chkUniqueness_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUniqueness.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtUniqueness.Enabled = chkUniqueness.Checked
            mbDirty = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try
    End Sub

    ''' <summary>
    ''' Handles both period options. Switching between them fires this twice (one option unchecks,
    ''' the other checks), and both calls leave the same state.
    ''' </summary>
    Private Sub optBacktest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomDate.CheckedChanged, optBacktest.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtBarsPriorTo.Enabled = optCustomDate.Checked
            txtLastDate.Enabled = optCustomDate.Checked
            mbDirty = True
            mbNeedNewSamples = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Handles both stop options; the iteration count is editable only when training stops after a
    ''' fixed number of iterations.
    ''' </summary>
    Private Sub optManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMaxIter.CheckedChanged, optManual.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            txtIterations.Enabled = optMaxIter.Checked

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Edits to the rule constraints and GA tuning affect only training, so they mark the block
    ''' dirty without requiring new samples.
    ''' </summary>
    Private Sub GenericUIEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinGenes.TextChanged, txtDiscretization.TextChanged, txtProfit.TextChanged, txtMinProfit.TextChanged, txtAPR.TextChanged, txtHits.TextChanged, txtHitRate.TextChanged, chkDontCare.CheckedChanged, txtUniqueness.TextChanged
        Dim sNativeMessage As String = String.Empty

        Try
            mbDirty = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Edits the long filter formula and its symbol in the formula builder. Cancelling leaves both
    ''' boxes unchanged; accepted text fires GenericUIEvent2, which marks new samples as needed.
    ''' </summary>
    Private Sub cmdLongFilter_Click(sender As Object, e As EventArgs) Handles cmdLongFilter.Click
        Dim sNativeMessage As String = String.Empty

        Try
            Dim frmFB As OTVBA2016.frmFormulaBuilder

            frmFB = New OTVBA2016.frmFormulaBuilder()

            frmFB.Initialize("Edit Long Filter", Editor.Enums.UserType.Standard)
            frmFB.ShowSaveToLibraryButton = False
            frmFB.ShowSymbolButton = True
            frmFB.ShowTimeframes = False

            frmFB.FormulaText = txtLongFilter.Text
            frmFB.Symbol = txtLongFilterSymbol.Text
            ' The formula is compiled later, by ValidateFilterFormula when OK is pressed, not
            ' here.
            If frmFB.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtLongFilter.Text = frmFB.FormulaText
                txtLongFilterSymbol.Text = frmFB.Symbol
            End If
            frmFB.Dispose()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    Private Sub cmdShortFilter_Click(sender As Object, e As EventArgs) Handles cmdShortFilter.Click
        Dim sNativeMessage As String = String.Empty

        Try
            Dim frmFB As OTVBA2016.frmFormulaBuilder

            frmFB = New OTVBA2016.frmFormulaBuilder()

            frmFB.Initialize("Edit Short Filter", Editor.Enums.UserType.Standard)
            frmFB.ShowSaveToLibraryButton = False
            frmFB.ShowSymbolButton = True
            frmFB.ShowTimeframes = False

            frmFB.FormulaText = txtShortFilter.Text
            frmFB.Symbol = txtShortFilterSymbol.Text
            If frmFB.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtShortFilter.Text = frmFB.FormulaText
                txtShortFilterSymbol.Text = frmFB.Symbol
            End If
            frmFB.Dispose()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Dynamic collection always uses a custom period: checking it forces Custom Date and locks the
    ''' Backtest option and the last-date box, and the step list becomes usable.
    ''' </summary>
    Private Sub optDynamic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDynamic.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            ' Checking optCustomDate here also fires optBacktest_CheckedChanged. That handler
            ' enables txtLastDate, and the line below then disables it again, so the order of
            ' these lines matters.
            If optDynamic.Checked Then optCustomDate.Checked = True
            optBacktest.Enabled = Not optDynamic.Checked
            lstDynamicStep.Enabled = optDynamic.Checked
            lblBarsPriorTo.Enabled = Not optDynamic.Checked
            txtLastDate.Enabled = Not optDynamic.Checked
            mbNeedNewSamples = True
            mbDirty = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Changes to the collection period, the filter formulas, symbols or timeframes change what
    ''' data the samples contain, so they set both flags.
    ''' </summary>
    Private Sub GenericUIEvent2(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarsPriorTo.TextChanged, txtLastDate.TextChanged, optDynamic.CheckedChanged, txtShortFilterSymbol.TextChanged, txtLongFilterSymbol.TextChanged, txtShortFilter.TextChanged, txtLongFilter.TextChanged, cmbLongFilterTimeframe.SelectedIndexChanged, cmbShortFilterTimeframe.SelectedIndexChanged, chkLongFilterTFDynamic.CheckedChanged, chkShortFilterTFDynamic.CheckedChanged
        Dim sNativeMessage As String = String.Empty

        Try
            mbDirty = True
            mbNeedNewSamples = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' When a gene input is added in Automatic mode, the GA tuning is regenerated for the new gene
    ''' count. New inputs always require new samples.
    ''' </summary>
    Private Sub ctlAIEditor1_AddNewInput() Handles ctlAIEditor1.AddNewInput
        Dim sNativeMessage As String = String.Empty

        Try
            Dim colInputs As Collection

            ' Genes is updated before InitializeSettings(False) runs, so that the regeneration
            ' uses the new count.
            If (Not moGA Is Nothing) And chkAutomatic.Checked Then
                ctlAIEditor1.GetValues(colInputs)
                moGA.Genes = colInputs.Count
                moGA.InitializeSettings(False)
                InitSettings(True)
            End If
            mbDirty = True
            mbNeedNewSamples = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeMessage)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeMessage, True)

        End Try

    End Sub

    ''' <summary>
    ''' Must be called before the form is shown. It stores the path, ID and prefix, initializes the
    ''' editors, builds the working GA, fills the controls, and finally clears the dirty flags.
    ''' </summary>
    Public Sub Initialize(ByVal sPath As String, ByVal sUniqueID As String, ByVal colInputs As Collection, ByVal oStopNBar As DrasaDex.CStopBase, ByVal oStopNPP As DrasaDex.CStopBase, ByVal oGA As OTGeneticAlgorithmSolver2016.CGeneticAlgorithm, ByVal sVBABaseName As String, ByVal sVBATargetLong As String, ByVal sVBATargetShort As String, ByVal sLongFilter As String, ByVal sShortFilter As String, ByVal sLongFilterSymbol As String, ByVal sShortFilterSymbol As String, ByVal nLongFilterTimeframe As Integer, ByVal nShortFilterTimeframe As Integer, ByVal bLongFilterTFDynamic As Boolean, ByVal bShortFilterTFDynamic As Boolean)
        msPath = sPath
        msUniqueID = sUniqueID
        msVBABaseName = sVBABaseName

        ' The step list has to be filled before InitSettings sets lstDynamicStep.SelectedIndex
        ' from moGA.DynamicStep. Index 0 is Daily, up to 5 for Yearly.
        lstDynamicStep.Items.Clear()
        lstDynamicStep.Items.Add(DrasaDex.modLocalize.TL("Daily", New String() {}))
        lstDynamicStep.Items.Add(DrasaDex.modLocalize.TL("Weekly", New String() {}))
        lstDynamicStep.Items.Add(DrasaDex.modLocalize.TL("Monthly", New String() {}))
        lstDynamicStep.Items.Add(DrasaDex.modLocalize.TL("Quarterly", New String() {}))
        lstDynamicStep.Items.Add(DrasaDex.modLocalize.TL("Biyearly", New String() {}))
        lstDynamicStep.Items.Add(DrasaDex.modLocalize.TL("Yearly", New String() {}))

        ctlAIEditor1.Initialize(colInputs, IO.Path.GetFileNameWithoutExtension(msPath), msVBABaseName & "Gene", False, OTUtility2016.modAITypes.enuAIType.eInput, False, True, False, Nothing)
        Dim nFitnessType As Integer
        ' The target editor receives the incoming GA's fitness type. The chosen type comes back
        ' later through ctlAITarget1.GetValues.
        ctlAITarget1.Initialize(IO.Path.GetFileNameWithoutExtension(msPath), msVBABaseName & "Target", oStopNBar, oStopNPP, oGA.FitnessType, True, False, nFitnessType, sVBATargetLong, sVBATargetShort, Nothing)
        ' The working GA copies the caller's settings only when there are inputs; with none it
        ' starts Automatic, and the next line gives it default settings.
        InitGA(sUniqueID, colInputs.Count, sPath, oGA)
        If colInputs.Count = 0 Then moGA.InitializeSettings(True)
        InitSettings(False)

        txtLongFilter.Text = sLongFilter
        txtShortFilter.Text = sShortFilter
        txtLongFilterSymbol.Text = sLongFilterSymbol
        txtShortFilterSymbol.Text = sShortFilterSymbol
        ' The combo index is the timeframe plus 2; GetValues subtracts 2. For example, timeframe
        ' -2 selects index 0 and timeframe 1 selects index 3.
        cmbLongFilterTimeframe.SelectedIndex = nLongFilterTimeframe + 2
        cmbShortFilterTimeframe.SelectedIndex = nShortFilterTimeframe + 2
        chkLongFilterTFDynamic.Checked = bLongFilterTFDynamic
        chkShortFilterTFDynamic.Checked = bShortFilterTFDynamic

        ' Setting the controls above raised change events that set mbDirty and mbNeedNewSamples.
        ' The flags are cleared last so that a freshly opened dialog counts as unchanged.
        chkRerun.Checked = oGA.ReRun
        mbDirty = False
        mbNeedNewSamples = False
    End Sub

    ''' <summary>
    ''' Builds moGA from the unique ID, gene count and path, then copies each setting from the
    ''' caller's GA. Later edits therefore reach the caller only through GetValues.
    ''' </summary>
    Private Sub InitGA(ByVal sUniqueID As String, ByVal nCount As Short, ByVal sPath As String, ByVal oGA As OTGeneticAlgorithmSolver2016.CGeneticAlgorithm)
        moGA = New OTGeneticAlgorithmSolver2016.CGeneticAlgorithm(sUniqueID, nCount, sPath)
        ' With zero inputs the copy is skipped entirely; only Automatic is set, and the defaults
        ' come from Initialize.
        If nCount = 0 Then
            moGA.Automatic = True
            Exit Sub
        End If
        moGA.Automatic = oGA.Automatic
        moGA.RunFor = oGA.RunFor
        moGA.Dynamic = oGA.Dynamic
        moGA.DynamicStep = oGA.DynamicStep
        moGA.DataPeriod = oGA.DataPeriod
        moGA.BarsPriorTo = oGA.BarsPriorTo
        moGA.LastDate = oGA.LastDate
        moGA.ConstraintMinProfitEnabled = oGA.ConstraintMinProfitEnabled
        moGA.ConstraintMinProfit = oGA.ConstraintMinProfit
        moGA.ConstraintMinAPREnabled = oGA.ConstraintMinAPREnabled
        moGA.ConstraintMinAPR = oGA.ConstraintMinAPR
        moGA.ConstraintMinHitsEnabled = oGA.ConstraintMinHitsEnabled
        moGA.ConstraintMinHits = oGA.ConstraintMinHits
        moGA.ConstraintMinHitRateEnabled = oGA.ConstraintMinHitRateEnabled
        moGA.ConstraintMinHitRate = oGA.ConstraintMinHitRate
        moGA.ConstraintMinHRProfit = oGA.ConstraintMinHRProfit
        moGA.ConstraintMinUniquenessEnabled = oGA.ConstraintMinUniquenessEnabled
        moGA.ConstraintMinUniqueness = oGA.ConstraintMinUniqueness
        moGA.Manual = oGA.Manual
        moGA.Iterations = oGA.Iterations
        moGA.Reinitialize = oGA.Reinitialize
        moGA.Genes = oGA.Genes
        moGA.Discretization = oGA.Discretization
        moGA.PopulationSize = oGA.PopulationSize
        moGA.NoOfRules = oGA.NoOfRules
        moGA.MutationRate = oGA.MutationRate
        moGA.DontCare = oGA.DontCare
        moGA.ConstraintMinNumActiveGenes = oGA.ConstraintMinNumActiveGenes
        ' Path is copied last and overrides whatever the constructor derived from sPath.
        moGA.Path = oGA.Path
    End Sub

    ''' <summary>
    ''' With bOnlyGASettings True, only the Automatic box and the GA tuning fields are refreshed;
    ''' that is what the Automatic handlers use after regenerating the settings. With False, the run
    ''' side, period, constraints and stop criteria are loaded as well.
    ''' </summary>
    Private Sub InitSettings(ByVal bOnlyGASettings As Boolean)
        ' If this changes the box to checked, chkAutomatic_CheckedChanged runs
        ' InitializeSettings(False) and InitSettings(True) before the fields below are loaded. The
        ' nested call sets the same value, so no further event fires.
        chkAutomatic.Checked = moGA.Automatic

        If Not bOnlyGASettings Then
            Select Case moGA.RunFor
                Case OTGeneticAlgorithmSolver2016.CGeneticAlgorithm.enuRunFor.enuBoth : optBoth.Select()
                Case OTGeneticAlgorithmSolver2016.CGeneticAlgorithm.enuRunFor.enuLongs : optLongs.Select()
                Case OTGeneticAlgorithmSolver2016.CGeneticAlgorithm.enuRunFor.enuShorts : optShorts.Select()
            End Select

            optStatic.Checked = Not moGA.Dynamic
            optDynamic.Checked = moGA.Dynamic
            ' Relies on Initialize having already added the six step items in order.
            lstDynamicStep.SelectedIndex = moGA.DynamicStep
            optBacktest.Checked = Not moGA.DataPeriod
            optCustomDate.Checked = moGA.DataPeriod

            ' optDynamic was set just above, so the last-date box ends up disabled for dynamic
            ' collection even when a custom period is used.
            txtBarsPriorTo.Enabled = moGA.DataPeriod
            txtLastDate.Enabled = moGA.DataPeriod And Not optDynamic.Checked
            txtBarsPriorTo.Text = moGA.BarsPriorTo
            txtLastDate.Text = moGA.LastDate
            chkProfit.Checked = moGA.ConstraintMinProfitEnabled
            txtProfit.Text = moGA.ConstraintMinProfit
            chkAPR.Checked = moGA.ConstraintMinAPREnabled
            txtAPR.Text = moGA.ConstraintMinAPR
            chkHits.Checked = moGA.ConstraintMinHitsEnabled
            txtHits.Text = moGA.ConstraintMinHits
            chkUniqueness.Checked = moGA.ConstraintMinUniquenessEnabled
            txtUniqueness.Text = moGA.ConstraintMinUniqueness
            chkHitRate.Checked = moGA.ConstraintMinHitRateEnabled
            txtHitRate.Text = moGA.ConstraintMinHitRate
            txtMinProfit.Text = moGA.ConstraintMinHRProfit

            txtProfit.Enabled = chkProfit.Checked
            txtAPR.Enabled = chkAPR.Checked
            txtHits.Enabled = chkHits.Checked
            txtUniqueness.Enabled = chkUniqueness.Checked
            txtHitRate.Enabled = chkHitRate.Checked
            txtMinProfit.Enabled = chkHitRate.Checked

            optManual.Checked = moGA.Manual
            optMaxIter.Checked = Not moGA.Manual
            txtIterations.Text = CStr(moGA.Iterations)
            txtReInitialize.Text = CStr(moGA.Reinitialize)
            txtIterations.Enabled = Not optManual.Checked
        End If

        ' Numeric GA values are assigned straight to Text; Option Strict Off converts them to
        ' strings.
        txtPopSize.Text = (moGA.PopulationSize)
        txtNumRules.Text = (moGA.NoOfRules)
        txtDiscretization.Text = (moGA.Discretization)
        txtMutation.Text = (moGA.MutationRate)
        chkDontCare.Checked = moGA.DontCare
        ' The box never shows less than 1: a stored minimum of 0 is displayed as 1, so saving
        ' writes 1 back.
        txtMinGenes.Text = Math.Max(moGA.ConstraintMinNumActiveGenes, 1)

        txtPopSize.Enabled = Not chkAutomatic.Checked
        txtNumRules.Enabled = Not chkAutomatic.Checked
        txtDiscretization.Enabled = Not chkAutomatic.Checked
        txtMutation.Enabled = Not chkAutomatic.Checked
        chkDontCare.Enabled = Not chkAutomatic.Checked
    End Sub

    ''' <summary>
    ''' Call after the dialog returns OK. The editors' values are returned through the ByRef
    ''' parameters, and oGA is replaced by the working instance filled from the controls.
    ''' </summary>
    Public Sub GetValues(ByRef colGenes As Collection, ByRef oStopNBar As DrasaDex.CStopBase, ByRef oStopNPP As DrasaDex.CStopBase, ByRef oGA As OTGeneticAlgorithmSolver2016.CGeneticAlgorithm, ByRef sVBATargetLong As String, ByRef sVBATargetShort As String, ByRef sLongFilter As String, ByRef sShortFilter As String, ByRef sLongFilterSymbol As String, ByRef sShortFilterSymbol As String, ByRef nLongFilterTimeframe As Integer, ByRef nShortFilterTimeframe As Integer, ByRef bLongFilterTFDynamic As Boolean, ByRef bShortFilterTFDynamic As Boolean)
        Dim nFitnessType As Integer
        Dim fMinProfitHR As Single
        ctlAIEditor1.GetValues(colGenes)
        ctlAITarget1.GetValues(oStopNBar, oStopNPP, nFitnessType, fMinProfitHR, sVBATargetLong, sVBATargetShort)

        ' oGA now refers to moGA, so FitnessType, ReRun and GetSettings write into the same object
        ' the form keeps.
        oGA = moGA
        oGA.FitnessType = nFitnessType
        oGA.ReRun = chkRerun.Checked
        GetSettings(oGA)

        sLongFilter = txtLongFilter.Text
        sShortFilter = txtShortFilter.Text
        ' Symbols are normalized, so " spy " is returned as "SPY". The formulas are returned as
        ' typed.
        sLongFilterSymbol = txtLongFilterSymbol.Text.Trim.ToUpper
        sShortFilterSymbol = txtShortFilterSymbol.Text.Trim.ToUpper
        ' This undoes the +2 offset applied in Initialize: index 0 gives timeframe -2.
        nLongFilterTimeframe = cmbLongFilterTimeframe.SelectedIndex - 2
        nShortFilterTimeframe = cmbShortFilterTimeframe.SelectedIndex - 2
        bLongFilterTFDynamic = chkLongFilterTFDynamic.Checked
        bShortFilterTFDynamic = chkShortFilterTFDynamic.Checked
    End Sub

    ''' <summary>
    ''' Copies the control values into oGA. The conversions assume ValidateInput has passed.
    ''' </summary>
    Private Sub GetSettings(ByVal oGA As OTGeneticAlgorithmSolver2016.CGeneticAlgorithm)
        Dim bTrue As Boolean = True

        oGA.Automatic = chkAutomatic.Checked

        ' Select Case True picks the first run option that is checked; if none is checked, the GA
        ' runs for both sides.
        Select Case bTrue
            Case optBoth.Checked : oGA.RunFor = OTGeneticAlgorithmSolver2016.CGeneticAlgorithm.enuRunFor.enuBoth
            Case optLongs.Checked : oGA.RunFor = OTGeneticAlgorithmSolver2016.CGeneticAlgorithm.enuRunFor.enuLongs
            Case optShorts.Checked : oGA.RunFor = OTGeneticAlgorithmSolver2016.CGeneticAlgorithm.enuRunFor.enuShorts
            Case Else : oGA.RunFor = OTGeneticAlgorithmSolver2016.CGeneticAlgorithm.enuRunFor.enuBoth
        End Select
        oGA.Dynamic = optDynamic.Checked
        oGA.DynamicStep = lstDynamicStep.SelectedIndex
        oGA.DataPeriod = optCustomDate.Checked

        ' The period values are only checked by ValidateInput when Custom Date is selected, so
        ' they are copied only when they parse; otherwise the previous values are kept.
        If IsNumeric(txtBarsPriorTo.Text) Then oGA.BarsPriorTo = CInt(txtBarsPriorTo.Text)
        If IsDate(txtLastDate.Text) Then oGA.LastDate = CDate(txtLastDate.Text)

        oGA.ConstraintMinProfitEnabled = chkProfit.Checked
        ' A disabled constraint keeps its previously stored value, so re-enabling it later
        ' restores that value in the dialog.
        If oGA.ConstraintMinProfitEnabled Then oGA.ConstraintMinProfit = CSng(txtProfit.Text)

        oGA.ConstraintMinAPREnabled = chkAPR.Checked
        If oGA.ConstraintMinAPREnabled Then oGA.ConstraintMinAPR = CSng(txtAPR.Text)

        oGA.ConstraintMinHitsEnabled = chkHits.Checked
        If oGA.ConstraintMinHitsEnabled Then oGA.ConstraintMinHits = CInt(txtHits.Text)

        oGA.ConstraintMinUniquenessEnabled = chkUniqueness.Checked
        If oGA.ConstraintMinUniquenessEnabled Then oGA.ConstraintMinUniqueness = CSng(txtUniqueness.Text)

        oGA.ConstraintMinHitRateEnabled = chkHitRate.Checked
        If oGA.ConstraintMinHitRateEnabled Then
            oGA.ConstraintMinHitRate = CSng(txtHitRate.Text)
            oGA.ConstraintMinHRProfit = CSng(txtMinProfit.Text)
        End If

        ' Iterations is validated only when the maximum-iterations option is selected, so in
        ' Manual mode a non-numeric value is skipped instead of converted.
        oGA.Manual = optManual.Checked
        If IsNumeric(txtIterations.Text) Then oGA.Iterations = CInt(txtIterations.Text)
        ' Reinitialize is always validated, so it is converted without a check.
        oGA.Reinitialize = CInt(txtReInitialize.Text)

        ' These text values are assigned straight to the GA properties; Option Strict Off converts
        ' them implicitly.
        oGA.PopulationSize = txtPopSize.Text
        oGA.NoOfRules = txtNumRules.Text
        oGA.Discretization = txtDiscretization.Text
        oGA.MutationRate = txtMutation.Text
        oGA.DontCare = chkDontCare.Checked

        ' ValidateInput has ensured this value is numeric and no greater than the gene count.
        oGA.ConstraintMinNumActiveGenes = CShort(txtMinGenes.Text)
    End Sub

    ''' <summary>
    ''' Checks the input in a fixed order and stops at the first failure, with one message box.
    ''' Every failure jumps to Done_Error, which returns False.
    ''' </summary>
    Private Function ValidateInput(ByVal nInput As Integer) As Boolean
        'This is just a UI validation, does not include validation from the BO point of view
        If Not ctlAITarget1.ValidateInput Then GoTo Done_Error       'Just to be conistent overall

        ' Both filters are compiled before any field is checked, so a compile error is reported
        ' even if later fields are also invalid.
        If Not ValidateFilterFormula(True) Then GoTo Done_Error
        If Not ValidateFilterFormula(False) Then GoTo Done_Error

        Dim sVal As Single
        Dim nVal As Integer
        If optCustomDate.Checked Then
            ' Each numeric field is tested with IsNumeric before its text is assigned to nVal or
            ' sVal; that assignment would throw on text that is not a number.
            If Not IsNumeric(txtBarsPriorTo.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Bars prior to' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
            nVal = txtBarsPriorTo.Text
            If nVal < 0 Then MsgBox(DrasaDex.modLocalize.TL("The 'Bars prior to' value needs to be a positive value.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
            If Not IsDate(txtLastDate.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'date' value needs to be a valid date!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        End If

        If chkProfit.Checked Then
            If Not IsNumeric(txtProfit.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Proft per Trade' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        End If

        If chkHitRate.Checked Then
            If Not IsNumeric(txtHitRate.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Hits' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
            sVal = txtHitRate.Text
            If sVal < 0 Then MsgBox(DrasaDex.modLocalize.TL("The 'HitRate' value needs to be a positive value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
            If Not IsNumeric(txtMinProfit.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Min Profit for Hit Rate' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        End If

        If chkAPR.Checked Then
            If Not IsNumeric(txtAPR.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Hit Rate' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        End If

        If chkHits.Checked Then
            If Not IsNumeric(txtHits.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Hits' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
            nVal = txtHits.Text
            If nVal < 1 Then MsgBox(DrasaDex.modLocalize.TL("The 'Hits' value needs to be at least 1!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        End If

        If chkUniqueness.Checked Then
            If Not IsNumeric(txtUniqueness.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Uniqueness' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
            sVal = txtUniqueness.Text
            If sVal < 0 OrElse sVal > 100 Then MsgBox(DrasaDex.modLocalize.TL("The 'Uniqueness' value needs to be between 0 and 100!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        End If

        If Not IsNumeric(txtMinGenes.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Min Active Genes' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        nVal = txtMinGenes.Text
        ' The minimum active genes must fit the gene count: with 5 genes, a value of 6 is
        ' rejected.
        If nVal > nInput Then MsgBox(DrasaDex.modLocalize.TL("The 'Min Active Genes' value cannot be greater than the number of genes specified!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        ' A value of 0 or less is rejected only when Don't Care genes are allowed.
        If nVal <= 0 And chkDontCare.Checked Then MsgBox(DrasaDex.modLocalize.TL("The 'Min Active Genes' value must be greater than zero!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error

        If Not IsNumeric(txtNumRules.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Number of Rules' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        nVal = txtNumRules.Text
        If nVal < 1 Then MsgBox(DrasaDex.modLocalize.TL("The 'Number of Rules' value needs to be a positive value.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        If Not IsNumeric(txtPopSize.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Population Size' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        nVal = txtPopSize.Text
        If nVal < 1 Then MsgBox(DrasaDex.modLocalize.TL("The 'Population Size' value needs to be a positive value.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        ' The number of rules must be strictly less than the population size: 20 rules with a
        ' population of 20 fails, and 19 passes.
        If CInt(txtNumRules.Text) >= CInt(txtPopSize.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Number of Rules' needs to be smaller than the 'Population Size'.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        If Not IsNumeric(txtDiscretization.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Discretization intervals' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        nVal = txtDiscretization.Text
        ' Discretization needs at least 3 intervals; the mutation rate below is a percentage from
        ' 0 to 100.
        If nVal < 3 Then MsgBox(DrasaDex.modLocalize.TL("The 'Discretization intervals' value needs to be greater than 2.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        If Not IsNumeric(txtMutation.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Mutation Rate' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        sVal = txtMutation.Text
        If sVal < 0 Or sVal > 100 Then MsgBox(DrasaDex.modLocalize.TL("The 'Mutation Rate' value needs to be between 0% and 100%.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error

        If optMaxIter.Checked Then
            If Not IsNumeric(txtIterations.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Convergence - Stops After' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
            nVal = txtIterations.Text
            If nVal < 1 Then MsgBox(DrasaDex.modLocalize.TL("The 'Convergence - Stops After' value needs to be a positive value.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        End If
        If Not IsNumeric(txtReInitialize.Text) Then MsgBox(DrasaDex.modLocalize.TL("The 'Reinitialize population' value needs to be a numeric value!", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error
        nVal = txtReInitialize.Text
        If nVal < 1 Then MsgBox(DrasaDex.modLocalize.TL("The 'Reinitialize population' value needs to be a positive value.", New String() {}), MsgBoxStyle.Exclamation, BLOCK) : GoTo Done_Error

        Return True

Done_Error:
        Return False
    End Function

    ''' <summary>
    ''' Compiles the long or short filter as a Boolean script function to catch errors before
    ''' saving. A blank formula counts as valid and is not compiled.
    ''' </summary>
    Private Function ValidateFilterFormula(ByVal bLong As Boolean) As Boolean
        Dim sCompileErrors, sMsg As String
        Dim sType As String = IIf(bLong, "Long", "Short")
        Dim sScriptName As String
        Dim sFormula As String
        Dim sFunctionBody As String

        sScriptName = IO.Path.GetFileNameWithoutExtension(msPath)
        If bLong Then
            sFormula = txtLongFilter.Text
        Else
            sFormula = txtShortFilter.Text
        End If
        If sFormula.Trim.Length = 0 Then Return True
        ' The formula is wrapped as "Return " & formula and saved under the prefix plus
        ' "FilterLong" or "FilterShort", so it has to be a single Boolean expression.
        sFunctionBody = OTVBA2016.CIDE.SaveScript(DrasaDex.enumVBAScriptType.enuBoolFunc, sScriptName, msVBABaseName & "Filter" & sType, "Return " & sFormula, True)
        ' The whole strategies project is compiled under this block's script name. Any error text
        ' comes back in sCompileErrors.
        OTVBA2016.CIDE.GetInstance.Compile(DrasaDex.enuVBACompileProject.enuCompileStrategies, sScriptName, False, False, False, True, Date.MinValue, sCompileErrors)
        ' On failure, the failed scripts are removed before the error list is turned into the text
        ' shown to the user.
        If Not sCompileErrors Is Nothing AndAlso sCompileErrors.Trim.Length > 0 Then
            Dim errors() As OTVBA2016.CIDE.VBAErrorMsg = OTVBA2016.CIDE.GetFailedFileVBAErrorMsg(sCompileErrors)
            OTVBA2016.CIDE.DeleteFailedScripts(errors, DrasaDex.enumVBAScriptType.enuBoolFunc, sScriptName)
            sMsg = OTVBA2016.CIDE.ConvertErrorMsgIntoString(errors, False, True, "AI")
            MsgBox(DrasaDex.modLocalize.TL("The " & sType & " filter has compiling errors: %1", New [String]() {vbCrLf & sMsg & vbCrLf}), MsgBoxStyle.Exclamation, DrasaDex.modLocalize.TL("Compile error", New [String]() {}))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Refreshes mbLong, mbShort and mbSamples from the GA and adjusts the Rerun caption and the
    ''' Reset button to match. cmdOK and cmdReset depend on these flags being current.
    ''' </summary>
    Private Sub CheckExistance()
        If moGA Is Nothing Then Return

        ' CheckKBs fills the three flags ByRef.
        moGA.CheckKBs(mbLong, mbShort, mbSamples)

        If Not mbLong And Not mbShort Then
            chkRerun.Text = DrasaDex.modLocalize.TL("Train GA", New String() {})
            ' With no knowledge base and no samples there is nothing to reset, so the Reset button
            ' is hidden.
            If Not mbSamples Then cmdReset.Visible = False
        Else
            chkRerun.Text = DrasaDex.modLocalize.TL("Resume training GA", New String() {})
        End If
    End Sub

End Class
