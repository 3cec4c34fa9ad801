' Collects the start date and starting cash balance for a Lab Mode session in a modal dialog.
' GetLabmodeOptions writes the caller's current values into the text boxes, shows the form, and on
' OK parses the edited text back into the same ByRef arguments. cmdOK_Click sets the OK result,
' which closes the form, only after both fields pass validation, so the parsing that follows works
' on checked text.
Imports DrasaDex


''' <summary>
''' Form to Start Labmode Transaction
''' </summary>
<ComClass("B4AF8005-C832-409D-88F4-F77BCDD86BEA", "45E15ACF-F16A-4B19-A428-9A0A3793A703")> Public Class frmLabmodeBegin
    Inherits DrasaDex.frmBase


    ''' <summary>
    ''' Get User Options
    ''' </summary>
    Public Function GetLabmodeOptions(ByRef dStartDate As Date, ByRef dBalance As Double) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            txtLabMarketDate.Text = dStartDate.ToString
            ' C0 formats the value as currency with no decimals, so 2500 shows as 2,500 with the
            ' current culture's currency sign; CDbl reads this text back later if the user leaves
            ' it unchanged.
            txtBalance.Text = String.Format("{0:C0}", dBalance)

            ' Any result other than OK returns False and leaves both arguments as they were passed
            ' in.
            If Me.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Return False
            Else
                dStartDate = CDate(txtLabMarketDate.Text)
                dBalance = CDbl(txtBalance.Text)
                Return True
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' OK
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sNativeInfo As String = String.Empty

        Try
            Dim dDate As Date

            ' Each failed check shows a message and exits without setting DialogResult, so the
            ' dialog stays open for the user to correct the entry.
            If Not Date.TryParse(txtLabMarketDate.Text, dDate) Then
                MsgBox(TL("Please enter a valid date!"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, TL("Invalid date"))
                Exit Sub
            End If

            If Not IsNumeric(txtBalance.Text) Then
                MsgBox(TL("Please enter a valid starting balance!"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, TL("Invalid balance"))
                Exit Sub
            End If

            ' Accepts 0 through 1,000,000,000 inclusive, so 0 passes while -1 or 1000000001 is
            ' rejected.
            If CDbl(txtBalance.Text) < 0 Or CDbl(txtBalance.Text) > 1000000000.0# Then
                MsgBox(TL("Please enter a valid starting balance!"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, TL("Invalid balance"))
                Exit Sub
            End If

            DialogResult = System.Windows.Forms.DialogResult.OK

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Lab Mode Startup")
        lblStartDate.Text = TL("Start Date:")
        lblBalance.Text = TL("Start Balance:")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
    End Sub
End Class
