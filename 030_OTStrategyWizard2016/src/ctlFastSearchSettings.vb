' Shows the settings of a fast search in a form control and lets the user edit them. Initialize
' fills two fitness-function combo boxes and the text boxes from a TypeFastSearchSettings value.
' ValidateUI checks the boxes, and GetValues copies them back into the structure, so the calls are
' expected in that order. The section name passed to Initialize is kept in msSection and becomes
' the title of each validation message box. Fitness choices are stored as combo list positions, so
' where an item sits in either list is the value saved in nFitness or nDeviationFunction.
Imports DrasaDex

Public Class ctlFastSearchSettings

    ''' <summary>
    ''' Set by Initialize and read only as the MsgBox title in ValidateUI.
    ''' </summary>
    Private msSection As String
    ''' <summary>
    ''' Initialize takes this value type ByVal and does not store it, and GetValues fills it ByRef,
    ''' so the control holds no copy between calls.
    ''' </summary>
    Structure TypeFastSearchSettings
        Dim nPopulationSize As Integer  'Max number of Candidates
        Dim nRandomization As Integer   'How much we randomize the initial population
        Dim nMutation As Integer        'How much we peturb the results every iteration

        Dim bManualStop As Boolean      'do we stop manually or automatically
        Dim nMaxIterations As Integer  'maximum number of iterations / scans

        ''' <summary>
        ''' Together with nDeviationFunction, this holds the SelectedIndex of its combo box cast to
        ''' the enum, not a value chosen from the enum by name.
        ''' </summary>
        Dim nFitness As CStatistics.enuFitnessType           'What do we maxmize on !
        Dim nMinTrades As Integer       'minimum numberr of trades in the backtest.
        Dim fMaxDrawdown As Single      'maximum draw down
        Dim nDeviationFunction As CStatistics.enuFitnessType
        Dim fMaxDeviation As Single     'maximum difference in results between the two periods (in %)
        Dim nReinitialize As Integer
    End Structure

    ''' <summary>
    ''' Rebuilds both combo lists and loads every box from the given settings, then sets the
    ''' captions, so it must run before ValidateUI or GetValues.
    ''' </summary>
    Friend Sub Initialize(ByVal sSection As String, ByVal tFastSearchSettings As TypeFastSearchSettings)
        Dim nIndex As CStatistics.enuFitnessType
        msSection = sSection

        ' Clearing first lets Initialize run again without doubling the items.
        cmbFunction.Items.Clear()
        cmbDeviationFunction.Items.Clear()
        ' Items are added in the order of the loop values, not in the order of the Case branches,
        ' and both combos get the same items, so one index scheme serves both lists.
        For nIndex = CStatistics.enuFitnessType.enuPPT To 7
            Select Case nIndex
                Case CStatistics.enuFitnessType.enuROIWDD
                    Call cmbFunction.Items.Add("ROI / WDD")
                    Call cmbDeviationFunction.Items.Add("ROI / WDD")

                Case CStatistics.enuFitnessType.enuROI
                    Call cmbFunction.Items.Add("ROI")
                    Call cmbDeviationFunction.Items.Add("ROI")

                Case CStatistics.enuFitnessType.enuPPT
                    Call cmbFunction.Items.Add("PPT")
                    Call cmbDeviationFunction.Items.Add("PPT")

                Case CStatistics.enuFitnessType.enuHR
                    Call cmbFunction.Items.Add("HR")
                    Call cmbDeviationFunction.Items.Add("HR")

                Case CStatistics.enuFitnessType.enuAvgWin
                    Call cmbFunction.Items.Add("Avg Win")
                    Call cmbDeviationFunction.Items.Add("Avg Win")

                Case CStatistics.enuFitnessType.enuAvgWinAvgLoss
                    Call cmbFunction.Items.Add("Avg Win / Avg Loss")
                    Call cmbDeviationFunction.Items.Add("Avg Win / Avg Loss")

                Case CStatistics.enuFitnessType.enuProfitFactor
                    ' When this returns False, Profit Factor is left out of both lists, which
                    ' keeps the two lists the same length.
                    If goSecurity.AuthorizedStrategyWizard3() Then
                        Call cmbFunction.Items.Add("Profit Factor")
                        Call cmbDeviationFunction.Items.Add("Profit Factor")
                    End If
            End Select
        Next

        ' A stored value past the last item that was added (for example a saved Profit Factor when
        ' the check above fails) selects the first item instead.
        cmbFunction.SelectedIndex = If(CInt(tFastSearchSettings.nFitness) < cmbFunction.Items.Count, CInt(tFastSearchSettings.nFitness), 0)
        cmbDeviationFunction.SelectedIndex = If(CInt(tFastSearchSettings.nDeviationFunction) < cmbDeviationFunction.Items.Count, CInt(tFastSearchSettings.nDeviationFunction), 0)

        txtCandidates.Text = tFastSearchSettings.nPopulationSize.ToString()
        txtRandomization.Text = tFastSearchSettings.nRandomization.ToString()
        txtMutation.Text = tFastSearchSettings.nMutation.ToString()

        ' Only optManual is set from bManualStop, and GetValues reads the flag back from optManual
        ' alone.
        optManual.Checked = tFastSearchSettings.bManualStop
        txtIterations.Text = tFastSearchSettings.nMaxIterations.ToString()

        txtMinTrades.Text = tFastSearchSettings.nMinTrades.ToString()
        ' Single.ToString uses the current culture's decimal separator, which matches the culture
        ' that CType uses when GetValues reads the value back.
        txtMaxDrawDown.Text = tFastSearchSettings.fMaxDrawdown.ToString()
        txtMaxDeviation.Text = tFastSearchSettings.fMaxDeviation.ToString()
        txtReinitialize.Text = tFastSearchSettings.nReinitialize.ToString()
        Call TranslateForm()
    End Sub

    ''' <summary>
    ''' Call ValidateUI first, because CType throws InvalidCastException on non-numeric text.
    ''' ValidateUI checks that every box read here holds numeric text.
    ''' </summary>
    Friend Sub GetValues(ByRef tFastSearchSettings As TypeFastSearchSettings)
        ' CType to Integer rounds fractional text to even, so "12.5" is stored as 12 and "13.5" as
        ' 14.
        tFastSearchSettings.nPopulationSize = CType(txtCandidates.Text, Integer)
        tFastSearchSettings.nRandomization = CType(txtRandomization.Text, Integer)
        tFastSearchSettings.nMutation = CType(txtMutation.Text, Integer)
        ' This is the reverse of the mapping in Initialize: the list position is stored directly
        ' as the fitness enum value.
        tFastSearchSettings.nFitness = cmbFunction.SelectedIndex
        tFastSearchSettings.nMinTrades = CType(txtMinTrades.Text, Integer)
        tFastSearchSettings.fMaxDrawdown = CType(txtMaxDrawDown.Text, Single)
        tFastSearchSettings.nDeviationFunction = cmbDeviationFunction.SelectedIndex
        tFastSearchSettings.fMaxDeviation = CType(txtMaxDeviation.Text, Single)

        tFastSearchSettings.nReinitialize = CType(txtReinitialize.Text, Integer)

        tFastSearchSettings.bManualStop = optManual.Checked
        tFastSearchSettings.nMaxIterations = CType(txtIterations.Text, Integer)
    End Sub

    ''' <summary>
    ''' Checks the boxes in a fixed order and returns at the first failure, so at most one message
    ''' appears per call. With bSilent True, no message is shown and only the result comes back. The
    ''' combo boxes are not checked.
    ''' </summary>
    Friend Function ValidateUI(ByVal bSilent As Boolean) As Boolean
        Dim nValue As Integer

        ' txtMutation is the box the form calls Randomization Rate, and txtRandomization is the
        ' Search Randomization Rate. The captions, tooltips and messages all keep this pairing.
        If IsNumeric(txtMutation.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Randomization Rate' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If
        ' IsNumeric has passed, but fractional text is rounded before the range test, so "100.4"
        ' becomes 100 and passes while "100.6" becomes 101 and fails.
        nValue = CType(txtMutation.Text, Integer)
        If nValue < 0 Or nValue > 100 Then
            If bSilent = False Then
                MsgBox(TL("The 'Randomization Rate' value needs to be between 0% and 100%."), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If

        ' Candidates, reinitialization and maximum iterations all need at least 1, so 0 and
        ' negative values fail.
        If IsNumeric(txtCandidates.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Candidates' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If
        nValue = CType(txtCandidates.Text, Integer)
        If nValue < 1 Then
            If bSilent = False Then
                MsgBox(TL("The 'Candidates' value needs to be a positive value."), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If

        If IsNumeric(txtRandomization.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Search Randomization Rate' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If
        nValue = CType(txtRandomization.Text, Integer)
        If nValue < 0 Or nValue > 100 Then
            If bSilent = False Then
                MsgBox(TL("The 'Search Randomization Rate' value needs to be between 0% and 100%."), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If

        If IsNumeric(txtReinitialize.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Number of iterations before reinitalization' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If
        nValue = CType(txtReinitialize.Text, Integer)
        If nValue < 1 Then
            If bSilent = False Then
                MsgBox(TL("The 'Number of iterations before reinitalization' value needs to be a positive value."), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If

        If IsNumeric(txtIterations.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Maximum number of iterations' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If
        nValue = CType(txtIterations.Text, Integer)
        If nValue < 1 Then
            If bSilent = False Then
                MsgBox(TL("The 'Maximum number of iterations' value needs to be a positive value."), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If

        ' The last three boxes are only checked for numeric text, with no range, so zero or
        ' negative values pass and reach GetValues.
        If IsNumeric(txtMinTrades.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Min. Number of Trades' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If

        If IsNumeric(txtMaxDrawDown.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Max. Draw Down' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If

        If IsNumeric(txtMaxDeviation.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Max FT/BT Deviation' value needs to be a numeric value!"), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If


        ' Reached only when all eight boxes that GetValues converts have passed their checks.
        Return True
    End Function

    ''' <summary>
    ''' Sets each caption and tooltip from a TL call. Because Initialize ends with this call, the
    ''' texts are refreshed every time the control is initialized.
    ''' </summary>
    Private Sub TranslateForm()
        Me.Text = TL("Fast Search Settings")
        fraGASettings.Text = TL("Fast Search Settings")
        lblFunction.Text = TL("Search Function:")
        lblRandomizationRate.Text = TL("Randomization Rate (%):")
        lblSearchRandomization.Text = TL("Search Randomization Rate (%):")
        lblCandidates.Text = TL("Candidates:")
        lblReInitialize.Text = TL("Reinitialize Search every:")
        lblIterations.Text = TL("iterations.")
        lblStop.Text = TL("Stop")
        ' This button means manual stop (see its tooltip and bManualStop).
        optManual.Text = TL("Manually")
        ' optManual and optMaxIter are the two stop choices, and txtIterations gives the count for
        ' the "After ... iterations." choice.
        optMaxIter.Text = TL("After")
        lblIter.Text = TL("iterations.")

        lblMinNumTrades.Text = TL("Min. Number of Trades:")
        lblMaxDrawdown.Text = TL("Max. Draw Down (%):")
        lblDeviationFunction.Text = TL("Deviation Function:")
        lblMaxDeviation.Text = TL("Max FT/BT Deviation (%):")

        ' Tooltips are set on the input controls themselves, not on their labels.
        ToolTip1.SetToolTip(cmbFunction, TL("Select the search function to use."))
        ToolTip1.SetToolTip(txtMutation, TL("Enter the randomization rate:"))
        ToolTip1.SetToolTip(txtRandomization, TL("Enter the search randomization rate."))
        ToolTip1.SetToolTip(txtCandidates, TL("Enter the number of candidates."))
        ToolTip1.SetToolTip(txtReinitialize, TL("How often to reinitialize the search."))
        ToolTip1.SetToolTip(optManual, TL("Stop the search manually."))
        ToolTip1.SetToolTip(optMaxIter, TL("Stop the search after a set number of iterations."))
        ToolTip1.SetToolTip(txtIterations, TL("Number of iterations after which the search is stopped."))
        ToolTip1.SetToolTip(txtMinTrades, TL("Minimum required number of trades."))
        ToolTip1.SetToolTip(txtMaxDrawDown, TL("Maximum allowed draw down."))
        ToolTip1.SetToolTip(cmbDeviationFunction, TL("Select which function to use as deviation constraint."))
        ToolTip1.SetToolTip(txtMaxDeviation, TL("Maximum deviation between forwardtest and backtest results."))
    End Sub

End Class
