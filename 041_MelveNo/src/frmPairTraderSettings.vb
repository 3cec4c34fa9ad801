' Shows a dialog for pair-trading correlation and spread settings, fills its controls from a
' PairTraderSettings object, checks the input on OK and writes the values back into the same
' object. Initialize must run before GetSettings, because GetSettings parses the text boxes that
' Initialize filled. Between those calls, the radio and combo handlers enable each text box only
' while its option is selected. Validation runs only from the OK button, which is the only place
' that sets mbOK to True. The window position is restored on Load and saved on both OK and Cancel.
Imports DrasaDex
Imports DrasaDex.modLocalize
Imports OTToolbars2016.modDLL
Imports OTUtility2016.modUtilityMain


Public Class frmPairTraderSettings
    Inherits DrasaDex.frmBase

#Region "Interface Methods"

    ''' <summary>
    ''' Set to True only after Validation passes on OK, and reset to False on Cancel; nothing in
    ''' this class reads it.
    ''' </summary>
    Private mbOK As Boolean

    ''' <summary>
    ''' Fills every control from oSettings; the Starter Pack branch below can also change
    ''' oSettings.nRatioType in place.
    ''' </summary>
    Public Sub Initialize(ByVal nParentHandle As Integer, ByVal oSettings As PairTraderSettings)

        Dim sNative As String = String.Empty

        ' The Catch uses an exception filter: FilterNativeException runs with the exception
        ' pointers before the stack unwinds and fills sNative; only when it returns True is the
        ' exception logged here, otherwise it propagates to the caller.
        Try

            ' Passes the caller's window handle to SetWindowLong with index -8 before any control
            ' is filled.
            Call SetWindowLong(Me.Handle.ToInt32, -8, nParentHandle)

            'init ratio method
            InitRatioMethod()

            ' The combo items must exist before SelectedIndex is assigned below; a stored
            ' nRatioMethod above 2 makes that assignment throw ArgumentOutOfRangeException,
            ' because only three items are present.
            With oSettings
                ' The Starter Pack profile hides the dynamic spread option and its lookback box. A
                ' stored Dynamic would leave no visible spread option checked, so it is switched
                ' to Current. This changes oSettings itself, not only the controls.
                If goProfile.ProfileType = enuProfileType.enuStarterPack Then
                    optRatioDynamic.Visible = False
                    lblSpreadRatioLookback.Visible = False
                    txtSpreadRatioLookback.Visible = False

                    'switch back and forth in demo
                    If .nRatioType = enuPairRatioDateType.Dynamic Then
                        .nRatioType = enuPairRatioDateType.Current
                    End If
                End If

                'ratio method
                cmbRatioMethod.SelectedIndex = .nRatioMethod 'set ratio method
                ' Setting SelectedIndex above may already have raised SelectedIndexChanged, which
                ' tests index 1. This test uses BetaRatio, so the two agree only while
                ' BetaRatio equals 1.
                If .nRatioMethod = enuSymPairRatioMethod.BetaRatio Then
                    Me.txtRatioPeriod.Enabled = True
                Else
                    Me.txtRatioPeriod.Enabled = False
                End If

                'corr normalized
                chkCorrNormalized.Checked = .bCorrNormalized
                chkCorrAbsolute.Checked = .bCorrAbsolute

                'min corr or avg
                optCorrAvg.Checked = Not .bUseMinCorr
                optCorrMin.Checked = .bUseMinCorr

                'correlation date - default today
                Me.txtCorrDateFloat.Enabled = False
                ' Any value other than BacketestEnd or Current, including Float, falls to the
                ' Specific Date option.
                If .nCorrEndDateType = PairTraderSettings.enuCorrEndDateType.BacketestEnd Then
                    Me.optCorrDateBacktest.Checked = True
                ElseIf .nCorrEndDateType = PairTraderSettings.enuCorrEndDateType.Current Then
                    Me.optCorrDateCurrent.Checked = True
                Else
                    Me.optCorrDateFloat.Checked = True
                    Me.txtCorrDateFloat.Enabled = True
                End If
                ' The date text is filled whatever option is chosen, so switching to Specific Date
                ' later shows the stored date; the implicit Date-to-String conversion uses the
                ' current culture, which IsDate and CDate also use when the text is read back.
                Me.txtCorrDateFloat.Text = .dCorrEndDateFloat

                'corr period
                Me.txtCorrPeriod.Text = .nCorrPeriod.ToString()

                'num of segments
                Me.txtSegments.Text = .nCorrSegment.ToString()

                'beta ratio period
                Me.txtRatioPeriod.Text = .nDetrendPeriod.ToString

                'dynamic spread ratio lookback
                Me.txtSpreadRatioLookback.Text = .nSpreadRatioLookback.ToString

                'beta ratio date - default today
                Me.txtRatioDateFloat.Enabled = False
                ' Both date-dependent boxes are disabled first and only the chosen branch enables
                ' its own box; setting Checked on a radio that is already checked raises no
                ' CheckedChanged, so the handlers cannot be relied on to do this.
                Me.txtSpreadRatioLookback.Enabled = False
                If .nRatioType = enuPairRatioDateType.BacketestEnd Then
                    Me.optRatioBacktestEndDate.Checked = True
                ElseIf .nRatioType = enuPairRatioDateType.Current Then
                    Me.optRatioCurrent.Checked = True
                ElseIf .nRatioType = enuPairRatioDateType.Dynamic Then
                    Me.optRatioDynamic.Checked = True
                    Me.txtSpreadRatioLookback.Enabled = True
                Else
                    ' FloatDate and any unrecognised value both land here.
                    Me.optRatioDateFloat.Checked = True
                    Me.txtRatioDateFloat.Enabled = True
                End If
                Me.txtRatioDateFloat.Text = .dRatioDate

                'Max and Limit
                Me.txtLimit.Text = .nCorrlimit
                Me.txtMaxPairs.Text = .nMaxpairs
            End With
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            'Handle user-filtered unhandled exceptions
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try
    End Sub

    ''' <summary>
    ''' The insert positions give the indexes that GetSettings stores as nRatioMethod, so the order
    ''' must match that enum. Each call adds three more items at the front, so a second call would
    ''' leave six. Selecting index 0 raises SelectedIndexChanged, which disables txtRatioPeriod.
    ''' </summary>
    Private Sub InitRatioMethod()

        With cmbRatioMethod.Items
            .Insert(0, "Price Ratio(unweighted)")
            .Insert(1, "Price Ratio(beta-weighted)")
            .Insert(2, "Price Ratio(A/B)")
        End With
        cmbRatioMethod.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Copies every control into oSettings and sets bSettingChanged to True at the first difference
    ''' found; it never sets it back to False. Once the flag is True, the remaining comparisons are
    ''' skipped but every value is still assigned, so a caller that passes True gets no comparisons
    ''' at all. CInt and CDate throw on text that does not parse, so Validation must have passed
    ''' first.
    ''' </summary>
    Public Sub GetSettings(ByRef oSettings As PairTraderSettings, ByRef bSettingChanged As Boolean)

        Dim sNative As String = String.Empty

        Try

            Dim nTemp As PairTraderSettings.enuCorrEndDateType
            Dim nRatioTemp As enuPairRatioDateType

            With oSettings

                'corr option
                If Not bSettingChanged Then
                    ' Not optCorrAvg.Checked is the new bUseMinCorr value. For example, stored
                    ' True with Average now chosen gives True <> False, which sets the flag.
                    If .bUseMinCorr <> Not optCorrAvg.Checked Then
                        bSettingChanged = True
                    End If
                End If
                .bUseMinCorr = Not optCorrAvg.Checked
                ' These two values are copied without a comparison, so changing only them leaves
                ' bSettingChanged as it was.
                .bCorrNormalized = chkCorrNormalized.Checked
                .bCorrAbsolute = chkCorrAbsolute.Checked

                'correlation end date
                nTemp = .nCorrEndDateType
                ' nTemp keeps the old end-date type so the comparison after this choice can see
                ' whether it moved.
                If optCorrDateBacktest.Checked = True Then
                    .nCorrEndDateType = PairTraderSettings.enuCorrEndDateType.BacketestEnd
                ElseIf optCorrDateCurrent.Checked = True Then
                    .nCorrEndDateType = PairTraderSettings.enuCorrEndDateType.Current
                Else
                    .nCorrEndDateType = PairTraderSettings.enuCorrEndDateType.Float
                End If
                If Not bSettingChanged Then
                    If nTemp <> .nCorrEndDateType Then
                        bSettingChanged = True
                    End If
                End If

                If Not bSettingChanged Then
                    ' The date is compared only while Specific Date is chosen; an edit under
                    ' another option does not set the flag, yet the assignment after this block
                    ' still stores the text.
                    If optCorrDateFloat.Checked = True Then
                        If .dCorrEndDateFloat <> CDate(Me.txtCorrDateFloat.Text) Then
                            bSettingChanged = True
                        End If
                    End If
                End If
                .dCorrEndDateFloat = CDate(Me.txtCorrDateFloat.Text)

                'corr number of period
                If Not bSettingChanged Then
                    If .nCorrPeriod <> CInt(Me.txtCorrPeriod.Text) Then
                        bSettingChanged = True
                    End If
                End If
                .nCorrPeriod = CInt(Me.txtCorrPeriod.Text)

                'corr segment
                If Not bSettingChanged Then
                    If .nCorrSegment <> CInt(Me.txtSegments.Text) Then
                        bSettingChanged = True
                    End If
                End If
                .nCorrSegment = CInt(Me.txtSegments.Text)

                'corr limit
                If Not bSettingChanged Then
                    If .nCorrlimit <> CInt(txtLimit.Text) Then
                        bSettingChanged = True
                    End If
                End If
                .nCorrlimit = CInt(txtLimit.Text)

                'max pair
                If Not bSettingChanged Then
                    If .nMaxpairs <> CInt(Me.txtMaxPairs.Text) Then
                        bSettingChanged = True
                    End If
                End If
                .nMaxpairs = CInt(Me.txtMaxPairs.Text)

                'detrend method
                If Not bSettingChanged Then
                    ' SelectedIndex is stored directly as the ratio method, so the combo order and
                    ' the enum numbering must agree.
                    If .nRatioMethod <> Me.cmbRatioMethod.SelectedIndex Then
                        bSettingChanged = True
                    End If
                End If
                .nRatioMethod = cmbRatioMethod.SelectedIndex

                'Detrend Symbol - In this version, it has to be same as corr symbol
                .sBetarefSymbol = "$SPX"

                'ratio date
                nRatioTemp = .nRatioType
                ' FloatDate is the fallback whenever none of the other three ratio options is
                ' checked.
                If optRatioBacktestEndDate.Checked = True Then
                    .nRatioType = enuPairRatioDateType.BacketestEnd
                ElseIf optRatioCurrent.Checked = True Then
                    .nRatioType = enuPairRatioDateType.Current
                ElseIf optRatioDynamic.Checked = True Then
                    .nRatioType = enuPairRatioDateType.Dynamic
                Else
                    .nRatioType = enuPairRatioDateType.FloatDate
                End If
                If Not bSettingChanged Then
                    If nRatioTemp <> .nRatioType Then
                        bSettingChanged = True
                    End If
                End If

                'dynamic consider
                If Not bSettingChanged Then
                    ' The lookback is compared only while Dynamic is chosen, but it is parsed and
                    ' stored in every case.
                    If optRatioDynamic.Checked = True Then
                        If .nSpreadRatioLookback <> CInt(Me.txtSpreadRatioLookback.Text) Then
                            bSettingChanged = True
                        End If
                    End If
                End If
                .nSpreadRatioLookback = CInt(Me.txtSpreadRatioLookback.Text)

                If Not bSettingChanged Then
                    If optRatioDateFloat.Checked = True Then
                        If .dRatioDate <> CDate(Me.txtRatioDateFloat.Text) Then
                            bSettingChanged = True
                        End If
                    End If
                End If
                .dRatioDate = CDate(Me.txtRatioDateFloat.Text)

                'ratio number of period
                If Not bSettingChanged Then
                    ' The detrend period is compared and stored whatever ratio method is chosen,
                    ' even though its box is enabled only for index 1.
                    If .nDetrendPeriod <> CInt(Me.txtRatioPeriod.Text) Then
                        bSettingChanged = True
                    End If
                End If
                .nDetrendPeriod = CInt(txtRatioPeriod.Text)

            End With

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            'Handle user-filtered unhandled exceptions
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try

    End Sub
#End Region

#Region "Ctrl Events"
    ''' <summary>
    ''' Checks run in order and stop at the first failure, which shows a message and returns False.
    ''' MaxLength caps typed input at four digits or fewer, so CInt cannot overflow on typed values.
    ''' A date box in use is checked for a date that parses.
    ''' </summary>
    Private Function Validation() As Boolean

        ' Only the date whose option is chosen is checked here, and IsDate uses the current
        ' culture.
        If optCorrDateFloat.Checked AndAlso Not IsDate(txtCorrDateFloat.Text) Then
            MsgBox(TL("Please enter a date"), MsgBoxStyle.Information, TL("Enter Date"))
            Return False
        End If


        ' OrElse stops before CInt when IsNumeric fails. CInt rounds halves to even, so "0.4"
        ' becomes 0 and is rejected, while "2.5" becomes 2, passes, and is stored as 2 by
        ' GetSettings.
        If Not IsNumeric(txtCorrPeriod.Text) OrElse CInt(txtCorrPeriod.Text) <= 0 Then
            MsgBox(TL("Please set correlation period"), MsgBoxStyle.Information, TL("Invalid Value"))
            Return False
        End If

        If Not IsNumeric(txtSegments.Text) OrElse CInt(txtSegments.Text) <= 0 Then
            MsgBox(TL("Please set the segments"), MsgBoxStyle.Information, TL("Invalid Value"))
            Return False
        End If

        ' Only numeric form is checked for the limit, so zero, negative and fractional values
        ' pass; CInt later rounds a fraction such as "0.75" to 1.
        If Not IsNumeric(txtLimit.Text) Then
            MsgBox(TL("Please set the limit of correlation"), MsgBoxStyle.Information, TL("No Correlation Limit Set"))
            Return False
        End If

        If Not IsNumeric(txtMaxPairs.Text) OrElse CInt(txtMaxPairs.Text) <= 0 Then
            MsgBox(TL("Please set the max pairs"), MsgBoxStyle.Information, TL("No Max Pairs Set"))
            Return False
        End If

        'ratio period validation
        If optRatioDateFloat.Checked AndAlso Not IsDate(txtRatioDateFloat.Text) Then
            MsgBox(TL("Please enter a date"), MsgBoxStyle.Information, TL("Enter Date"))
            Return False
        End If

        ' The lookback is checked only under Dynamic, so an invalid value in the disabled box
        ' passes here.
        If optRatioDynamic.Checked Then
            If Not IsNumeric(txtSpreadRatioLookback.Text) OrElse CInt(txtSpreadRatioLookback.Text) <= 0 Then
                MsgBox(TL("Please set the lookback period"), MsgBoxStyle.Information, TL("Invalid Value"))
                Return False
            End If
        End If

        ' This runs whatever ratio method is chosen, so even a disabled period box must hold a
        ' positive number.
        If Not IsNumeric(txtRatioPeriod.Text) OrElse CInt(txtRatioPeriod.Text) <= 0 Then
            MsgBox(TL("Please set the detrend period"), MsgBoxStyle.Information, TL("Invalid Value"))
            Return False
        End If

        Return True

    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim sNative As String = String.Empty

        Try

            ' On a failed check the message has already been shown, the dialog stays open and mbOK
            ' keeps its value; on success the position is saved before Close.
            If Validation() = True Then
                'set back OK - ok is only set here
                mbOK = True

                'save postion
                goGlobals.goIni.SaveFormPosition(Me)

                'close
                Me.Close()
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            ' The final LogError argument is True in the event handlers, while Initialize and
            ' GetSettings pass False.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try

    End Sub

    ''' <summary>
    ''' Closes without touching any settings object; the position is saved here too, so Load
    ''' restores it whichever button closed the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Dim sNative As String = String.Empty

        Try

            'set back false
            mbOK = False

            'save postion
            goGlobals.goIni.SaveFormPosition(Me)

            'close
            Me.Close()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try

    End Sub
#End Region

#Region "Load Method"
    ''' <summary>
    ''' Puts back the position stored by SaveFormPosition, passing the form's current Location and
    ''' Size with it.
    ''' </summary>
    Private Sub frmPairTraderSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sNative As String = String.Empty

        Try

            'Restore from registry
            goGlobals.goIni.RestoreFormPosition(Me, Me.Location, Me.Size)


        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try

    End Sub

#End Region

#Region "Control Events"
    ''' <summary>
    ''' Clearing this option raises the event with Checked False, which disables the date box;
    ''' checking it enables the box again.
    ''' </summary>
    Private Sub optCorrDateFloat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCorrDateFloat.CheckedChanged

        Dim sNative As String = String.Empty

        Try

            If CType(sender, System.Windows.Forms.RadioButton).Checked Then
                txtCorrDateFloat.Enabled = True
            Else
                txtCorrDateFloat.Enabled = False
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for the ratio date box: enabled only while Specific Date is the chosen ratio
    ''' option.
    ''' </summary>
    Private Sub optRatioDateFloat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRatioDateFloat.CheckedChanged

        Dim sNative As String = String.Empty

        Try

            If CType(sender, System.Windows.Forms.RadioButton).Checked Then
                txtRatioDateFloat.Enabled = True
            Else
                txtRatioDateFloat.Enabled = False
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try

    End Sub

    ''' <summary>
    ''' The lookback box follows the Dynamic option; the box stays hidden for the Starter Pack but
    ''' is still enabled or disabled here.
    ''' </summary>
    Private Sub optRatioDynamic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRatioDynamic.CheckedChanged

        Dim sNative As String = String.Empty

        Try

            If CType(sender, System.Windows.Forms.RadioButton).Checked Then
                txtSpreadRatioLookback.Enabled = True
            Else
                txtSpreadRatioLookback.Enabled = False
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try

    End Sub

    ''' <summary>
    ''' Index 1 is the beta-weighted item from InitRatioMethod, and it is the only method that
    ''' enables the period box.
    ''' </summary>
    Private Sub cmbRatioMethod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRatioMethod.SelectedIndexChanged

        Dim sNative As String = String.Empty

        Try

            If cmbRatioMethod.SelectedIndex = 1 Then
                Me.txtRatioPeriod.Enabled = True
            Else
                Me.txtRatioPeriod.Enabled = False
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Sets the caption and tooltip of each control from fixed English text passed through TL.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        Me.Text = TL("Pair Trader Settings")

        Me.fraCorrelation.Text = TL("Correlation")
        Me.lblCalculateCorrelation.Text = TL("Calculate Correlation on:")
        Me.optCorrDateBacktest.Text = TL("Backtest End Date")
        Me.optCorrDateFloat.Text = TL("Specific Date:")
        Me.optCorrDateCurrent.Text = TL("Today")
        Me.lblCalculationMethod.Text = TL("Correlation to Use:")
        Me.optCorrAvg.Text = TL("Average")
        Me.optCorrMin.Text = TL("Minimum")
        Me.lblOver.Text = TL("Calculate correlation over")
        Me.lblBarsin.Text = TL("bars in")
        Me.lblSegment.Text = TL("historical segments.")
        Me.lblLimit.Text = TL("LIMITS: Correlation >")
        Me.lblMax.Text = TL("Max Pairs:")

        Me.fraRatio.Text = TL("Spread")
        Me.lblRatioCalculationmethod.Text = TL("Calculate Spread on:")
        Me.lblRatioMethod.Text = TL("Calculate Using:")
        Me.lblRatioPeriod.Text = TL("Beta Periods:")
        Me.lblSpreadRatioLookback.Text = TL("Dynamic Lookback Period:")
        Me.optRatioBacktestEndDate.Text = TL("Backtest End Date")
        Me.optRatioCurrent.Text = TL("Today")
        Me.optRatioDateFloat.Text = TL("Specific Date:")
        Me.optRatioDynamic.Text = TL("Dynamic")

        '------------------
        Me.ToolTip1.SetToolTip(Me.optCorrDateBacktest, TL("Calculate correlation on the backtest end date."))
        Me.ToolTip1.SetToolTip(Me.optCorrDateFloat, TL("Calculate correlation on the specified date."))
        Me.ToolTip1.SetToolTip(Me.txtCorrDateFloat, TL("Date to calculate the correlation on."))
        Me.ToolTip1.SetToolTip(Me.optCorrDateCurrent, TL("Calculate correlation on today's data."))
        Me.ToolTip1.SetToolTip(Me.txtCorrPeriod, TL("Enter the number of periods to calculate the correlation over."))
        Me.ToolTip1.SetToolTip(Me.txtSegments, TL("Enter the number of segments to calculate the correlation for."))
        Me.ToolTip1.SetToolTip(Me.optCorrAvg, TL("Use the average correlation of the different segments."))
        Me.ToolTip1.SetToolTip(Me.optCorrMin, TL("Use the minimum correlation of the different segments."))
        Me.ToolTip1.SetToolTip(Me.txtMaxPairs, TL("Max pairs in the pair list"))
        Me.ToolTip1.SetToolTip(Me.txtLimit, TL("Correlation filter for pairs"))

        Me.ToolTip1.SetToolTip(Me.txtRatioPeriod, TL("Periods to use for calculating the pair ratio."))
        Me.ToolTip1.SetToolTip(Me.optRatioBacktestEndDate, TL("Calculate price ratio on the backtest end date."))
        Me.ToolTip1.SetToolTip(Me.optRatioDateFloat, TL("Calculate price ratio on the specified date."))
        Me.ToolTip1.SetToolTip(Me.txtRatioDateFloat, TL("Date to price ratio the correlation on."))
        Me.ToolTip1.SetToolTip(Me.optRatioCurrent, TL("Calculate price ratio on today's data."))
        Me.ToolTip1.SetToolTip(Me.optRatioDynamic, TL("Calculate price ratio dynamically on each bar."))
        ' A ToolTip holds one text per control, so this second SetToolTip for txtRatioPeriod
        ' replaces the text set a few lines above.
        Me.ToolTip1.SetToolTip(Me.txtRatioPeriod, TL("Calculate price ratio dynamically on each bar with lookback period"))
        Me.ToolTip1.SetToolTip(Me.txtSpreadRatioLookback, TL("Enter the lookback period for the spread ratio."))

        Me.ToolTip1.SetToolTip(Me.cmdOK, TL("Accept the changes made."))
        Me.ToolTip1.SetToolTip(Me.cmdCancel, TL("Cancel the changes."))

    End Sub

End Class
