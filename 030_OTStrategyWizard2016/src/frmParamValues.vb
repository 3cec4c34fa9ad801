' Implements a dialog for choosing how one parameter is handled during optimization: a linear
' range (min, max, increment), a comma-separated custom list, or a fixed value, which is a
' Checked/Unchecked choice for boolean parameters. The caller runs Initialize with the parameter
' before showing the form. The three option buttons drive which inputs are enabled through one
' shared handler. OK is accepted only after ValidateInput passes, after which the caller reads the
' result through one of the two GetValues overloads. The mbCustomShown flag links Initialize to
' TranslateForm, which picks the label for the linear choice from it.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports DrasaDex
Imports OTVotingEngine2016
Imports OTReportingEngine2016

Friend Class frmParamValues
    Inherits System.Windows.Forms.Form

    ' False once Initialize hides the custom choice; Visible cannot be read before the form is shown.
    Private mbCustomShown As Boolean = True

    ''' <summary>
    ''' Closes without setting DialogResult, so a caller using ShowDialog gets Cancel and should not
    ''' read GetValues. The catch runs only when the filter function returns True, and sMessage is
    ''' handed to it and then appended to the logged stack text.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Const msDEFAULT_CATCH_STRING As String = vbNullString
        Dim sMessage As String = msDEFAULT_CATCH_STRING


        Try



            Me.Close()


        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sMessage)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMessage, True)
        End Try

    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Const msDEFAULT_CATCH_STRING As String = vbNullString
        Dim sMessage As String = msDEFAULT_CATCH_STRING


        Try



            'Validate Input
            If Me.ValidateInput() = True Then
                ' DialogResult is set only on a passing validation; on failure ValidateInput has
                ' already shown its message and the dialog stays open for correction.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If


        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sMessage)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMessage, True)
        End Try

    End Sub
    ''' <summary>
    ''' Handles all three option buttons, so it also fires for the button being unchecked. Every
    ''' enable state is recomputed from the current Checked values rather than from the sender, so
    ''' any order of events ends in the same state.
    ''' </summary>
    Private Sub CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFixedValue.CheckedChanged, optCustom.CheckedChanged, optOptimize.CheckedChanged
        Const msDEFAULT_CATCH_STRING As String = vbNullString
        Dim sMessage As String = msDEFAULT_CATCH_STRING


        Try


            lblMin.Enabled = optOptimize.Checked
            lblMax.Enabled = optOptimize.Checked
            lblIncrement.Enabled = optOptimize.Checked
            txtMin.Enabled = optOptimize.Checked
            txtMax.Enabled = optOptimize.Checked
            txtIncrement.Enabled = optOptimize.Checked

            txtCustom.Enabled = optCustom.Checked
            pnlBoolean.Enabled = optFixedValue.Checked
            txtDefault.Enabled = optFixedValue.Checked


        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sMessage)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMessage, True)
        End Try

    End Sub
    ''' <summary>
    ''' bEdit False means a new parameter and defaults to linear optimization. bValuesLocked only
    ''' matters for a stored linear method, where it disables the range boxes.
    ''' </summary>
    Public Sub Initialize(ByVal oParam As CParam, ByVal bEdit As Boolean, ByVal bValuesLocked As Boolean)

        Dim bBoolean As Boolean
        bBoolean = (oParam.nType = enuFieldType.enuFieldTypeBoolean)

        pnlOptimizeBool.Visible = bBoolean
        pnlBoolean.Visible = bBoolean
        txtDefault.Visible = (Not bBoolean)

        If Not bEdit Then
            optOptimize.Checked = True
        Else
            ' A usable stored range selects linear even when nMethod says otherwise. For example,
            ' fMin 1, fMax 10 and fIncrement 1 check optOptimize before nMethod is consulted.
            If oParam.fMax > oParam.fMin AndAlso oParam.fIncrement > 0 Then
                optOptimize.Checked = True
            Else
                optOptimize.Checked = (oParam.nMethod = enuOptimizationMethod.enuLinear)
            End If
        End If
        optCustom.Checked = (oParam.nMethod = enuOptimizationMethod.enuCustom)
        ' Fixed value is forced on only when neither other choice ended up checked, so at least
        ' one option is always selected. Otherwise it follows the stored method.
        If optOptimize.Checked OrElse optCustom.Checked Then
            optFixedValue.Checked = (oParam.nMethod = enuOptimizationMethod.enuFixedValue)
        Else
            optFixedValue.Checked = True
        End If

        If bEdit Then
            Select Case oParam.nMethod
                Case enuOptimizationMethod.enuLinear
                    txtMin.Text = oParam.fMin.ToString
                    txtMax.Text = oParam.fMax.ToString
                    txtIncrement.Text = oParam.fIncrement.ToString
                    If bValuesLocked Then
                        ' make them read-only for multi-version runs
                        txtMin.Enabled = False
                        txtMax.Enabled = False
                        txtIncrement.Enabled = False
                    End If
                Case enuOptimizationMethod.enuCustom
                    txtCustom.Text = oParam.sCustomValues
                Case enuOptimizationMethod.enuFixedValue
                    txtDefault.Text = oParam.fValue.ToString
                    ' A stored value of 0 maps to Unchecked and any other value maps to Checked.
                    ' The Boolean overload of GetValues reverses this mapping.
                    optFalse.Checked = (oParam.fValue = 0)
                    optTrue.Checked = Not optFalse.Checked
            End Select
        End If

        ' The custom choice is removed for boolean parameters and when the security check fails.
        ' The form then shrinks by the hidden controls' heights plus a 5-pixel gap.
        If bBoolean OrElse (Not goSecurity.AuthorizedStrategyWizard3()) Then
            ' A stored custom choice falls back to linear so one option stays checked.
            If optCustom.Checked Then
                optOptimize.Checked = True
            End If
            optCustom.Checked = False
            optCustom.Visible = False
            mbCustomShown = False
            txtCustom.Visible = False
            ' shrink form
            Me.Height = Me.Height - (optCustom.Height + txtCustom.Height + 5)
        End If

        ' TranslateForm has to run after mbCustomShown is settled, because it picks the caption
        ' for the linear option from that flag.
        TranslateForm()

        ' Replaces the generic title set by TranslateForm with the last entry of asParam. An empty
        ' array would index -1 and throw.
        Me.Text = oParam.asParam(oParam.asParam.Length - 1)

    End Sub
    '--------------------------------------------------------------------------------
    ' notes:
    '--------------------------------------------------------------------------------
    Public Sub GetValues(ByRef nMethod As enuOptimizationMethod, ByRef fDefault As Single, _
                    ByRef sCustomValues As String, ByRef fMin As Single, ByRef fMax As Single, _
                    ByRef fIncrement As Single)

        ' Select Case True takes the first checked option. Only the outputs belonging to that
        ' method are assigned, and the other ByRef arguments keep whatever the caller passed in.
        Select Case True
            Case (optOptimize.Checked = True)
                nMethod = enuOptimizationMethod.enuLinear
                ' CSng parses with the current culture. ValidateInput has already checked these
                ' boxes as numeric whenever they are visible.
                fMin = CSng(txtMin.Text)
                fMax = CSng(txtMax.Text)
                fIncrement = CSng(txtIncrement.Text)

            Case (optCustom.Checked = True)
                nMethod = enuOptimizationMethod.enuCustom
                sCustomValues = txtCustom.Text

            Case (optFixedValue.Checked = True)
                nMethod = enuOptimizationMethod.enuFixedValue
                fDefault = CSng(txtDefault.Text)
        End Select

    End Sub
    '--------------------------------------------------------------------------------
    ' notes:
    '--------------------------------------------------------------------------------
    Public Sub GetValues(ByRef nMethod As enuOptimizationMethod, ByRef bDefault As Boolean)

        ' Any choice other than fixed value is reported as linear, and bDefault is left untouched
        ' in that case.
        If optFixedValue.Checked Then
            ' if boolean, only set default if optimization method is a fixed value
            nMethod = enuOptimizationMethod.enuFixedValue
            bDefault = optTrue.Checked
        Else
            nMethod = enuOptimizationMethod.enuLinear
        End If

    End Sub
    '--------------------------------------------------------------------------------
    ' notes:
    '--------------------------------------------------------------------------------
    Private Function ValidateInput() As Boolean

        Dim asCustom() As String
        Dim fValue As Single
        Dim fPrevious As Single
        Dim lStep As Integer

        Select Case True
            Case (optFixedValue.Checked = True)
                ' txtDefault is hidden for boolean parameters, which have no numeric text to
                ' check.
                If txtDefault.Visible Then
                    If Not IsNumeric(txtDefault.Text) Then
                        MsgBox(TL("Fixed value needs to be numeric!"), vbExclamation, TL("Invalid value"))
                        Exit Function
                    End If
                End If
            Case (optOptimize.Checked = True)
                ' make sure this panel isn't covering us up
                If pnlOptimizeBool.Visible = False Then
                    If txtMin.Visible Then
                        If Not IsNumeric(txtMin.Text) Then
                            MsgBox(TL("Minimum value needs to be numeric!"), vbExclamation, TL("Invalid value"))
                            Exit Function
                        End If
                    End If
                    If txtMax.Visible Then
                        If Not IsNumeric(txtMax.Text) Then
                            MsgBox(TL("Maximum value needs to be numeric!"), vbExclamation, TL("Invalid value"))
                            Exit Function
                        ElseIf CSng(txtMax.Text) < CSng(txtMin.Text) Then
                            MsgBox(TL("Maximum value needs to greater than Minimum value!"), vbExclamation, TL("Invalid value"))
                            Exit Function
                        End If
                    End If
                    If txtIncrement.Visible Then
                        If Not IsNumeric(txtIncrement.Text) Then
                            MsgBox(TL("Increment value needs to be numeric!"), vbExclamation, TL("Invalid value"))
                            Exit Function
                        ElseIf CSng(txtIncrement.Text) < 0 Then
                            MsgBox(TL("Increment value needs to be positive!"), vbExclamation, TL("Invalid value"))
                            Exit Function
                        ElseIf (CDbl(txtMax.Text) - CDbl(txtMin.Text)) / CDbl(txtIncrement.Text) >= (2 ^ 31 - 1) Then
                            MsgBox(TL("The number of steps is too large!" & vbCrLf & "Increase the Minimum or Increment values, or decrease the Maximum value."), vbExclamation, TL("Invalid value"))
                            Exit Function
                        End If
                    End If
                End If
            Case (optCustom.Checked)
                ' Split always returns at least one element, so empty text yields one empty entry,
                ' which IsNumeric rejects. For example, "1,2,2" fails at the third entry, and
                ' "5,3" fails at the second.
                asCustom = txtCustom.Text.Split(",".ToCharArray)
                If asCustom.Length > 0 Then
                    For lStep = 0 To asCustom.Length - 1
                        If Not IsNumeric(asCustom(lStep)) Then
                            MsgBox(TL("Custom Optimization values must be numeric!"), vbExclamation, TL("Invalid Custom Optimization"))
                            Exit Function
                        Else
                            If lStep > 0 Then
                                fValue = CSng(asCustom(lStep))
                                ' The comparison is strict, so duplicate values fail as well as
                                ' descending ones.
                                If fValue <= fPrevious Then
                                    MsgBox(TL("Custom Optimization values must be expressed in ascending numerical order!"), vbExclamation, TL("Invalid Custom Optimization"))
                                    Exit Function
                                Else
                                    fPrevious = fValue
                                End If
                            Else
                                ' The first entry only seeds fPrevious; comparisons begin at the
                                ' second entry.
                                fPrevious = CSng(asCustom(lStep))
                            End If
                        End If
                    Next lStep
                End If
        End Select

        ValidateInput = True

    End Function

    Private Sub TranslateForm()

        Me.Text = TL("Parameter Values")

        lblMin.Text = TL("Min")
        lblMax.Text = TL("Max")
        lblIncrement.Text = TL("Increment")

        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")

        ' Without the custom choice, "Linear" has nothing to contrast with, so the option uses the
        ' plainer caption. This depends on Initialize having already set mbCustomShown.
        If goSecurity.AuthorizedStrategyWizard3() AndAlso mbCustomShown Then
            optOptimize.Text = TL("Linear Optimization:")
        Else
            optOptimize.Text = TL("Optimize Value:")
        End If
        optCustom.Text = TL("Custom Optimization:")
        optFixedValue.Text = TL("Fixed Value:")

        optTrue.Text = TL("Checked")
        optFalse.Text = TL("Unchecked")

        ' Translate tooltips
        ToolTip1.SetToolTip(cmdOK, TL("Accept the changes."))
        ToolTip1.SetToolTip(cmdCancel, TL("Cancel any changes made."))

        ToolTip1.SetToolTip(txtCustom, TL("Specify the values to search in ascending numerical order, separated by commas."))

        ToolTip1.SetToolTip(txtMin, TL("Minimum value to optimize with."))
        ToolTip1.SetToolTip(txtMax, TL("Maximum value to optimize with."))
        ToolTip1.SetToolTip(txtIncrement, TL("Value to increment with while optimizing."))

        ToolTip1.SetToolTip(txtDefault, TL("Fixed value to use."))

        ToolTip1.SetToolTip(optOptimize, TL("Use Linear Optimization for this parameter."))
        ToolTip1.SetToolTip(optCustom, TL("Use Custom Optimization for this parameter."))
        ToolTip1.SetToolTip(optFixedValue, TL("Use a fixed value for this parameter."))

        ToolTip1.SetToolTip(optTrue, TL("Use 'True' for this parameter."))
        ToolTip1.SetToolTip(optFalse, TL("Use 'False' for this parameter."))

    End Sub

End Class
