' Keeps the output-file settings for one strategy run: a file name box, an automatic-naming check
' box, an append check box and a button that opens the output folder in Explorer. Initialize
' stores the section, strategy and experiment in fields and loads the controls; it should run
' before SetStrategy, because the automatic name and the message captions read those fields. While
' automatic naming is on, the file name is built from strategy and experiment, and the box and
' folder button are disabled. GetValues reads the three settings back, and ValidateUI checks them.
Imports DrasaDex
Imports OTUtility2016

Public Class ctlOutputSettings
    Private msSection As String
    Private msStrategy As String
    Private msExperiment As String

    ''' <summary>
    ''' Only the exact section text "Strategy Wizard" opens the StrategyWizard folder under the
    ''' application path; any other section, including an empty one, opens StrategyMaker.
    ''' </summary>
    Private Sub cmdOpenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenFolder.Click
        Dim sError As String = String.Empty

        Try

            Dim sFolder As String
            If msSection = "Strategy Wizard" Then
                sFolder = modAppUtils.AppPath & "\StrategyWizard"
            Else
                sFolder = modAppUtils.AppPath & "\StrategyMaker"
            End If
            Shell("explorer /e," & sFolder, AppWinStyle.NormalFocus)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            Dim sStack As String = ex.StackTrace
            sStack &= vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError
            modOTError.LogError(ex, Err.Number, Err.Description, sStack, True)
        End Try

    End Sub
    Private Sub chkAutomatic_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutomatic.CheckedChanged
        Dim sError As String = String.Empty

        Try

            ' Manual entry and folder browsing are allowed only while automatic naming is off.
            txtOutputFile.Enabled = Not chkAutomatic.Checked
            cmdOpenFolder.Enabled = Not chkAutomatic.Checked

            ' Turning automatic naming off keeps whatever name is already in the box.
            If chkAutomatic.Checked = False Then Return

            ' With strategy "Trend" and experiment "Exp1", the name "Trend Exp1.txt" is passed
            ' through TL.
            txtOutputFile.Text = DrasaDex.modLocalize.TL(msStrategy & " " & msExperiment & ".txt")
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            Dim sStack As String = ex.StackTrace
            sStack &= vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError
            modOTError.LogError(ex, Err.Number, Err.Description, sStack, True)
        End Try
    End Sub

    Public Sub Initialize(ByVal sSection As String, sStrategy As String, sExperiment As String, ByVal sOutputFile As String, ByVal bAutomatic As Boolean, ByVal bAppendToFile As Boolean)
        Dim sError As String = String.Empty

        Try

            ' The fields are set before the check box so that a CheckedChanged raised by the next
            ' lines already sees the new strategy and experiment.
            msSection = sSection
            msStrategy = sStrategy
            msExperiment = sExperiment
            txtOutputFile.Text = sOutputFile
            chkAutomatic.Checked = bAutomatic
            chkAppendToFile.Checked = bAppendToFile

            chkAutomatic.Visible = goSecurity.AuthorizedStrategyWizard3()
            ' Checked raises CheckedChanged only when its value changes, so the handler is called
            ' directly to refresh the name and enabled states; this call is skipped when the check
            ' box is hidden.
            If chkAutomatic.Visible Then chkAutomatic_CheckedChanged(Nothing, Nothing)
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            Dim sStack As String = ex.StackTrace
            sStack &= vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError
            modOTError.LogError(ex, Err.Number, Err.Description, sStack, False)
        End Try
    End Sub

    Public Sub GetValues(ByRef sOutputFile As String, ByRef bAutomatic As Boolean, ByRef bAppendToFile As Boolean)
        Dim sError As String = String.Empty

        Try

            sOutputFile = txtOutputFile.Text
            bAutomatic = chkAutomatic.Checked
            bAppendToFile = chkAppendToFile.Checked
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            Dim sStack As String = ex.StackTrace
            sStack &= vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError
            modOTError.LogError(ex, Err.Number, Err.Description, sStack, False)
        End Try
    End Sub
    Public Sub SetStrategy(ByVal sStrategy As String)
        Dim sError As String = String.Empty

        Try

            msStrategy = sStrategy
            ' Builds a new name only if automatic naming is checked; otherwise it just resets the
            ' enabled states.
            chkAutomatic_CheckedChanged(Nothing, Nothing)
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            Dim sStack As String = ex.StackTrace
            sStack &= vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError
            modOTError.LogError(ex, Err.Number, Err.Description, sStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' A name of only spaces counts as empty; bSilent suppresses the message box, whose caption is
    ''' the section passed to Initialize.
    ''' </summary>
    Friend Function ValidateUI(bSilent As Boolean) As Boolean
        If txtOutputFile.Text.Trim.Length = 0 Then
            If Not bSilent Then
                MsgBox(DrasaDex.modLocalize.TL("Please enter a valid output filename."), MsgBoxStyle.Exclamation, msSection)
            End If
            Return False
        End If
        Return True
    End Function
End Class
