' Shows a modal message window that sizes itself to its text and closes when OK is pressed or
' after a set number of seconds. Activate_Form does all the layout, records the start time in
' mfTimer, enables tmrElapsed and then blocks in ShowDialog. The tick handler reads mfTimer and
' mnTimeoutNumSec to count down in lblElapsed and to close the form. The shared busy pointer
' goMouse shows an hourglass during the dialog and is released after it returns.
Option Strict Off
Option Explicit On


Friend Class frmMsgBox
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------
    '    File         : modMsgBox.vb
    '    Contains     : Enhanced version of the Msgbox statement
    '--------------------------------------------------------------------------------

    Private mnTimeoutNumSec As Short
    ''' <summary>
    ''' Timeout in seconds and the DateAndTime.Timer reading, in seconds since midnight, at which
    ''' the countdown began; both are set in Activate_Form before the timer is enabled and are read
    ''' on every tick.
    ''' </summary>
    Private mfTimer As Double

    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Errors from building the controls are logged rather than rethrown, so the caller
            ' still gets a form object.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try
    End Sub

    Public Sub Activate_Form(ByVal sTitle As String, ByVal sCaption As String, ByVal nTimeout As Short)
        Try

            Dim g As Graphics = CreateGraphics()
            Dim sz As SizeF

            Text = sTitle

            sz = g.MeasureString(sCaption, Font)

            Dim fCharHeight As Single = g.MeasureString("A", Font).Height
            Dim fBarHeight As Single = System.Windows.Forms.SystemInformation.CaptionHeight

            ' Counting starts at two lines as a margin. Each carriage return, and each point where
            ' the text since the last break grows wider than lblMessage, adds one line, and having
            ' any break adds one more. Example: a caption with one return and no wrapping gives 2
            ' + 1 + 1 = 4 lines.
            Dim nNumLines As Integer = 2
            Dim nLastReturn As Integer = 0

            For lnCtr As Integer = 1 To Len(sCaption)
                If Asc(Mid(sCaption, lnCtr, 1)) = 13 Then
                    nNumLines = nNumLines + 1
                    nLastReturn = lnCtr
                Else
                    ' Only the text since the last break is measured, so a long line wraps again
                    ' each time it passes the label width.
                    If g.MeasureString(Mid(sCaption, nLastReturn + 1, lnCtr - nLastReturn), Font).Width > lblMessage.Width Then
                        nNumLines = nNumLines + 1
                        nLastReturn = lnCtr
                    End If
                End If
            Next lnCtr

            If nLastReturn > 0 Then
                nNumLines = nNumLines + 1
            End If

            lblMessage.Text = sCaption
            lblMessage.Height = nNumLines * fCharHeight

            ' The label only ever shrinks: down to the text width, but never below twice the OK
            ' button width, so the button still fits.
            If sz.Width < lblMessage.Width Then
                If sz.Width < (cmdOK.Width * 2) Then
                    lblMessage.Width = cmdOK.Width * 2
                Else
                    lblMessage.Width = sz.Width
                End If
            End If

            Width = lblMessage.Left + lblMessage.Width
            ' The button is centred and placed one button height below the label, and the form
            ' height adds the caption bar plus 20 percent.
            cmdOK.Left = (ClientRectangle.Width - cmdOK.Width) / 2
            cmdOK.Top = lblMessage.Top + lblMessage.Height + cmdOK.Height
            Height = (fBarHeight + cmdOK.Top + cmdOK.Height) * 1.2

            ' lblElapsed is pinned to the bottom-right corner and sized for up to three digits.
            sz = g.MeasureString("000", Font)

            lblElapsed.Left = ClientRectangle.Width - sz.Width
            lblElapsed.Top = ClientRectangle.Height - sz.Height

            mnTimeoutNumSec = nTimeout
            mfTimer = DateAndTime.Timer
            tmrElapsed.Enabled = True

            If Not goMouse Is Nothing Then
                goMouse.Pointer = DrasaDex.enuMousePointers.enuHourGlass
            End If
            TopMost = True
            ' ShowDialog blocks until the button or the timer closes the form, so the pointer is
            ' restored only after that.
            ShowDialog()

            If Not goMouse Is Nothing Then
                goMouse.done()
            End If

        Catch ex As Exception
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim lsMsg As String = String.Empty

        Try
            Try
                ' Closing here ends the ShowDialog call in Activate_Form.
                Close()
                Exit Sub
            Catch ex As Exception
                Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, True)
                Exit Sub
            End Try

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), lsMsg)
            ' Reached only when FilterNativeException accepts the exception; it fills lsMsg with
            ' native details, which are appended after the stack trace.
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMsg, True)
        End Try

    End Sub

    Private Sub tmrElapsed_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrElapsed.Tick
        Dim lfInterval As Double
        Dim lsMsg As String = String.Empty

        Try
            Try
                ' Abs keeps the interval non-negative before it is compared with the timeout.
                lfInterval = Math.Abs(DateAndTime.Timer - mfTimer)

                If lfInterval > mnTimeoutNumSec Then
                    Close()
                    Exit Sub
                End If

                ' Shows the whole seconds left. With a 10-second timeout and 3.7 seconds elapsed,
                ' Fix gives 3 and the label shows 7. The form closes once the interval exceeds 10.
                lblElapsed.Text = mnTimeoutNumSec - Fix(lfInterval)
                Exit Sub
            Catch ex As Exception
                Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, True)
                Exit Sub
            End Try

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), lsMsg)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMsg, True)
        End Try

    End Sub

End Class
