' Edits one dynamic trend in a dialog. Initialize fills both period lists and copies each trend
' property into the controls, and the GetValues overload that takes a trend copies the controls
' back, converting text with CInt and CSng. OK and Save As both run ValidateInput first, so text
' reaching GetValues from those paths has passed the numeric checks. OK only sets DialogResult and
' leaves reading the values back to whoever shows the form. Save As uses the manager and name
' stored by Initialize, so Initialize must run first; it then builds a new trend from the controls
' and adds it to that manager.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' The ComClass attribute exposes the class to COM under fixed class and interface identifiers,
''' which COM clients depend on.
''' </summary>
<ComClass("6CF1A8DE-2E6B-458B-A79C-FCD791F85159", "4E7927CD-5BE1-43A4-9C91-5A11C2951A61")> _
Public Class frmDynamicTrendProperties

    'Trend Manager that is being used to track ProfitView objects
    Private moDynTrendMgr As CDynamicTrendManager

    'Name of the Trend that it being edited
    Private msTrendName As String

    'Initializes the form (only when displayed non-modally)
    Public Sub Initialize(ByVal oTrend As CDynamicTrend, _
        ByVal oDynamicTrendMgr As CDynamicTrendManager)

        ' FilterNativeException fills sError when the catch filter runs, and its text is appended
        ' to the logged stack trace.
        Dim sError As String = String.Empty
        Try

            'Set form caption and store Trend Node
            Me.Text = "ProfitView: " & oTrend.Name
            ' The name is kept apart from the trend so GetValues can write it back, and Save As
            ' can replace it with a new name.
            msTrendName = oTrend.Name
            moDynTrendMgr = oDynamicTrendMgr

            'Restore form position
            goGlobals.goIni.RestoreFormPosition(Me, Me.Location, Me.Size)

            'Clear lists
            Me.cmbPeriod.Items.Clear()

            'Add Indicator Periods
            Me.cmbPeriod.Items.Add("Current")
            ' Each item's position is the index stored as the trend's Timeframe: "Current +1" is
            ' 1, "5 Minutes" is 4 and "Weekly" is 9, so reordering or inserting items changes what
            ' saved values mean.
            Me.cmbPeriod.Items.Add("Current +1")
            Me.cmbPeriod.Items.Add("Current +2")
            Me.cmbPeriod.Items.Add("Current +3")
            Me.cmbPeriod.Items.Add("5 Minutes")
            Me.cmbPeriod.Items.Add("15 Minutes")
            Me.cmbPeriod.Items.Add("30 Minutes")
            Me.cmbPeriod.Items.Add("60 Minutes")
            Me.cmbPeriod.Items.Add("Daily")
            Me.cmbPeriod.Items.Add("Weekly")

            ' The segment list gets the same ten entries in the same order, because ValidateInput
            ' compares the two SelectedIndex values directly.
            Me.cmbSegmentPeriod.Items.Clear()

            'Make sure the time periods are similar (or the same)
            'The currently available timeframe options are: 0: "Current", 1: "Current+1", 2: "Current+2", 3: "Current+3", 4: "5 Minutes Ago", 5: "15 Minutes Ago", 6: "30 Minutes Ago", 7: "60 Minutes Ago", 8: "Daily", 9: "Weekly"
            Me.cmbSegmentPeriod.Items.Add("Current")
            Me.cmbSegmentPeriod.Items.Add("Current +1")
            Me.cmbSegmentPeriod.Items.Add("Current +2")
            Me.cmbSegmentPeriod.Items.Add("Current +3")
            Me.cmbSegmentPeriod.Items.Add("5 Minutes")
            Me.cmbSegmentPeriod.Items.Add("15 Minutes")
            Me.cmbSegmentPeriod.Items.Add("30 Minutes")
            Me.cmbSegmentPeriod.Items.Add("60 Minutes")
            Me.cmbSegmentPeriod.Items.Add("Daily")
            Me.cmbSegmentPeriod.Items.Add("Weekly")

            Me.txtFormula.Text = oTrend.Formula.ToString
            Me.chkUseSymbol.Checked = oTrend.UseSymbol
            Me.txtSymbol.Text = oTrend.Symbol.ToString

            ' The stored timeframes are used as list indices as they are; a value outside 0 to 9
            ' raises an exception here, and the controls below are left unset.
            Me.cmbPeriod.SelectedIndex = oTrend.Timeframe
            Me.cmbSegmentPeriod.SelectedIndex = oTrend.SegmentTimeframe
            Me.txtPeriodsPerSegment.Text = oTrend.Segments.ToString
            ' Each method value checks one of four option buttons; a value matching none leaves
            ' the options as they were.
            Select Case oTrend.Method
                Case CIndicatorLibBase.enuDynamicTrendMethod.dtrRecent
                    Me.optRecent.Checked = True
                Case CIndicatorLibBase.enuDynamicTrendMethod.dtrChange
                    Me.optChange.Checked = True
                Case CIndicatorLibBase.enuDynamicTrendMethod.dtrAverage
                    Me.optAverage.Checked = True
                Case CIndicatorLibBase.enuDynamicTrendMethod.dtrMedian
                    Me.optMedian.Checked = True
            End Select

            ' Range is set to the inverse of automatic scaling, so exactly one of the two scaling
            ' choices is checked.
            Me.optAutomaticRescaling.Checked = oTrend.AutomaticScaling
            Me.txtAutomaticBars.Text = oTrend.AutomaticBars.ToString
            Me.optRange.Checked = Not oTrend.AutomaticScaling
            Me.txtMinimum.Text = oTrend.MinimumValue.ToString
            Me.txtMaximum.Text = oTrend.MaximumValue.ToString
            ' The colours live only in these labels' BackColor, which cmdChangeColor_Click edits
            ' and GetValues reads back.
            Me.lblPickedLowColor.BackColor = oTrend.LowColor
            Me.lblPickedMiddleColor.BackColor = oTrend.MiddleColor
            Me.lblPickedHighColor.BackColor = oTrend.HighColor

            Me.chkDisplayNumericValues.Checked = oTrend.DisplayNumericValues
            Me.txtSegmentsToDisplay.Text = oTrend.SegmentsToDisplay.ToString
            Me.txtSegmentsToSortOn.Text = oTrend.SegmentsToSortOn.ToString

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
        End Try
    End Sub

    'This returns the trend collection ONLY when shown non-modally
    Public Sub GetValues(ByRef oTrendMgr As CDynamicTrendManager)

        Dim sError As String = String.Empty
        Try
            ' Hands back the same manager reference given to Initialize, including any trend that
            ' Save As added to it.
            oTrendMgr = moDynTrendMgr
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
        End Try
    End Sub

    'This returns the trend definition to the trend node being edited
    Public Sub GetValues(ByRef oTrend As CDynamicTrend)

        Dim sError As String = String.Empty
        Try

            'Set trend values
            oTrend.Name = msTrendName
            oTrend.Formula = Me.txtFormula.Text.ToString
            oTrend.UseSymbol = Me.chkUseSymbol.Checked
            oTrend.Symbol = Me.txtSymbol.Text.ToString
            oTrend.Timeframe = Me.cmbPeriod.SelectedIndex
            oTrend.SegmentTimeframe = Me.cmbSegmentPeriod.SelectedIndex
            ' CInt and CSng throw on non-numeric text; CInt also rounds, so "2.6" is stored as 3.
            oTrend.Segments = CInt(Me.txtPeriodsPerSegment.Text)
            ' Select Case True takes the first checked option in this order; if none is checked,
            ' Method is left unchanged.
            Select Case True
                Case optRecent.Checked
                    oTrend.Method = CIndicatorLibBase.enuDynamicTrendMethod.dtrRecent
                Case optChange.Checked
                    oTrend.Method = CIndicatorLibBase.enuDynamicTrendMethod.dtrChange
                Case optAverage.Checked
                    oTrend.Method = CIndicatorLibBase.enuDynamicTrendMethod.dtrAverage
                Case optMedian.Checked
                    oTrend.Method = CIndicatorLibBase.enuDynamicTrendMethod.dtrMedian
            End Select

            oTrend.AutomaticScaling = Me.optAutomaticRescaling.Checked
            oTrend.AutomaticBars = CInt(Me.txtAutomaticBars.Text)
            oTrend.MinimumValue = CSng(Me.txtMinimum.Text)
            oTrend.MaximumValue = CSng(Me.txtMaximum.Text)
            oTrend.LowColor = Me.lblPickedLowColor.BackColor
            oTrend.MiddleColor = Me.lblPickedMiddleColor.BackColor
            oTrend.HighColor = Me.lblPickedHighColor.BackColor
            oTrend.DisplayNumericValues = Me.chkDisplayNumericValues.Checked
            oTrend.SegmentsToDisplay = CInt(Me.txtSegmentsToDisplay.Text)
            ' The form position is saved only in this overload, so closing the form without
            ' reading values back does not store it.
            oTrend.SegmentsToSortOn = CInt(Me.txtSegmentsToSortOn.Text)
            'Save the form position
            goGlobals.goIni.SaveFormPosition(Me)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
        End Try
    End Sub

    'Handles homogenous validation of dialog input
    Private Function ValidateInput(ByRef sError As String) As Boolean
        'Validate

        '10011 - Make sure the time periods are similar (or the same)
        'The currently available timeframe options are: 0: "Current", 1: "Current+1", 2: "Current+2", 3: "Current+3", 4: "5 Minutes Ago", 5: "15 Minutes Ago", 6: "30 Minutes Ago", 7: "60 Minutes Ago", 8: "Daily", 9: "Weekly"
        If cmbPeriod.SelectedIndex < 4 And cmbSegmentPeriod.SelectedIndex > 3 Then
            ' Indices 0 to 3 are relative to the current period and 4 to 9 are absolute; a
            ' relative indicator period with an absolute segment period, such as "Current +1" (1)
            ' with "Daily" (8), is rejected here.
            sError = TL("'Indicator Period' and 'Segment Period' must both be specified relatively to the Current Period, or as an absolute value.")
            Return False
        ElseIf cmbPeriod.SelectedIndex > 3 And cmbSegmentPeriod.SelectedIndex < 4 Then
            ' This is the mirror case: an absolute indicator period with a relative segment
            ' period, such as "Daily" (8) with "Current" (0).
            sError = TL("'Indicator Period' and 'Segment Period' must both be specified relatively to the Current Period, or as an absolute value.")
            Return False
        Else
            'General case (apply always)
            If cmbPeriod.SelectedIndex > cmbSegmentPeriod.SelectedIndex Then
                ' Within one group, the indicator index may not exceed the segment index: "15
                ' Minutes" (5) with a "5 Minutes" (4) segment fails, while the reverse passes.
                sError = TL("'Indicator Period' must be greater or equal to 'Segment Period'.")
                Return False
            End If
        End If

        ' A symbol is required only when Use Symbol is checked; otherwise any symbol text, even
        ' empty, is accepted.
        If chkUseSymbol.Checked Then
            'Symbol is empty
            If txtSymbol.Text.Length = 0 Then
                sError = TL("Enter a valid 'Symbol'.")
                Return False
            End If
        End If

        ' OrElse keeps CInt from running on non-numeric text. IsNumeric accepts decimals, so "0.4"
        ' rounds to 0 and fails, while "2.4" becomes 2 and passes.
        If Not IsNumeric(txtPeriodsPerSegment.Text) OrElse CInt(txtPeriodsPerSegment.Text) <= 0 Then
            sError = TL("'Periods per Segment' must be a positive numeric value.")
            Return False
        End If

        If Not IsNumeric(txtAutomaticBars.Text) OrElse CInt(txtAutomaticBars.Text) <= 0 Then
            sError = TL("'Automatic Bars' must be a positive numeric value.")
            Return False
        End If

        ' Negative and decimal values are allowed for both range bounds; only their order is
        ' checked below.
        If Not IsNumeric(txtMinimum.Text) Then
            sError = TL("'Minimum Value' for the Rescaling range must be a numeric value.")
            Return False
        End If

        If Not IsNumeric(txtMaximum.Text) Then
            sError = TL("'Maximum Value' for the Rescaling range must be a numeric value.")
            Return False
        End If

        ' The minimum must be strictly below the maximum, so 5 and 5 are rejected.
        If CSng(txtMinimum.Text) >= CSng(txtMaximum.Text) Then
            sError = TL("'Maximum Value' for the Rescaling range must be greater than 'Minimum Value'.")
            Return False
        End If

        ' The accepted range is 1 to 25 inclusive, after CInt rounding.
        If Not IsNumeric(txtSegmentsToDisplay.Text) OrElse CInt(txtSegmentsToDisplay.Text) <= 0 OrElse CInt(txtSegmentsToDisplay.Text) > 25 Then
            sError = TL("'Segments to Display' must be a positive numeric value no greater than 25.")
            Return False
        End If

        If Not IsNumeric(txtSegmentsToSortOn.Text) OrElse CInt(txtSegmentsToSortOn.Text) <= 0 Then
            sError = TL("'Segments to Sort on' must be a positive numeric value.")
            Return False
        End If

        ' Equal counts pass: sorting on 5 of 5 displayed segments is accepted, while 6 of 5 fails.
        If CSng(txtSegmentsToSortOn.Text) > CSng(txtSegmentsToDisplay.Text) Then
            sError = TL("'Segments to Sort on' must be smaller then 'Segments to Display'.")
            Return False
        End If

        ' Checks stop at the first failure, and sError holds only that one message, translated
        ' through TL.
        Return True

    End Function

    ' Translate the form
    Protected Overrides sub TranslateForm()

        'Translate controls
        cmdOK.Text = TL("&Save")
        ' Only the three command buttons are translated here.
        cmdSaveAs.Text = TL("Save &As...")
        cmdCancel.Text = TL("&Cancel")

    End sub

    'Handles launching the change color dialog
    Private Sub cmdChangeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdChangeHighColor.Click, cmdChangeMiddleColor.Click, cmdChangeLowColor.Click

        Dim sError As String = String.Empty
        Try
            ' Change the color of the correspondig bar
            Dim bLow = sender Is cmdChangeLowColor
            Dim bMiddle = sender Is cmdChangeMiddleColor
            Dim bHigh = sender Is cmdChangeHighColor

            'Initialize Dialog
            If bLow Then
                dlgColor.Color = lblPickedLowColor.BackColor
            ElseIf bMiddle Then
                dlgColor.Color = lblPickedMiddleColor.BackColor
            ElseIf bHigh Then
                dlgColor.Color = lblPickedHighColor.BackColor
            End If

            'Display and process dialog
            Dim enuResult As DialogResult = dlgColor.ShowDialog(Me)
            ' Any result other than OK leaves the label's colour unchanged.
            If enuResult = Windows.Forms.DialogResult.OK Then
                'Set the selected color
                If bLow Then
                    lblPickedLowColor.BackColor = dlgColor.Color
                ElseIf bMiddle Then
                    lblPickedMiddleColor.BackColor = dlgColor.Color
                ElseIf bHigh Then
                    lblPickedHighColor.BackColor = dlgColor.Color
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, True)
        End Try
    End Sub

    'Handles launching the Formula dialog
    Private Sub cmdFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdFormula.Click

        Dim sError As String = String.Empty
        Try
            ' The builder opens in ProfitView mode; when Use Symbol is unchecked it is given an
            ' empty symbol.
            Dim oFrm As OTVBA2016.frmFormulaBuilder = New OTVBA2016.frmFormulaBuilder

            Dim sFormula As String = txtFormula.Text.ToString
            Dim sSymbol As String
            If chkUseSymbol.Checked Then
                sSymbol = txtSymbol.Text.ToString
            Else
                sSymbol = ""
            End If

            oFrm.Initialize(TL("Edit ProfitView Formula"), Editor.Enums.UserType.utProfitview)

            oFrm.ShowSaveToLibraryButton = False
            oFrm.FormulaText = sFormula
            oFrm.Symbol = sSymbol

            If oFrm.ShowDialog = DialogResult.OK Then
                txtFormula.Text = oFrm.FormulaText
                ' The returned symbol overwrites txtSymbol even when Use Symbol is unchecked, and
                ' the checkbox itself is never changed here.
                txtSymbol.Text = oFrm.Symbol
            End If

            oFrm.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, True)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdOK.Click

        Dim sError As String = String.Empty
        Dim sTemp As String
        Try

            ' On failure the message is shown and the dialog stays open; setting DialogResult to
            ' OK closes a modal form.
            If ValidateInput(sTemp) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                MsgBox(sTemp, MsgBoxStyle.Information, TL("Incorrect ProfitView Settings"))
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, True)
        End Try

    End Sub

    'Handles saving this trend with a new name
    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdSaveAs.Click

        Dim sError As String = String.Empty
        Dim oNewTrend As CDynamicTrend
        Dim sTemp As String
        Try

            ' InputBox returns an empty string on Cancel, so cancelling and entering nothing both
            ' end the Save As silently.
            Dim sName As String = InputBox(TL("Enter the ProfitView name:"), "Save ProfitView As")

            If sName = "" Then Exit Sub

            'Check to see if a profitview with that name already exists (or is invalid)
            If Not moDynTrendMgr.IsValidTrendName(sName) Then Exit Sub

            ' The name is checked before the settings, and a name the manager rejects ends the
            ' Save As without a message from this code.
            If Not ValidateInput(sTemp) Then
                MsgBox(sTemp, MsgBoxStyle.Information, TL("Incorrect ProfitView Settings"))
                Exit Sub
            End If

            'Insert into Trend Node Collection
            oNewTrend = New CDynamicTrend(sName)
            ' The name and caption are switched before GetValues so the new trend takes the new
            ' name; the trend passed to Initialize is not modified.
            msTrendName = sName
            Me.Text = "ProfitView: " & sName

            GetValues(oNewTrend)

            ' The copy is added to the manager that GetValues(oTrendMgr) returns; Close then runs
            ' without setting DialogResult, so a modal caller sees Cancel.
            moDynTrendMgr.Add(oNewTrend)

            Me.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, True)
        End Try
    End Sub

End Class
