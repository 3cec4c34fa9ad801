' Shows a dialog that hosts a ctlFastSearchSettings control. The control is put in place of the
' designer's placeholder label, receives the initial settings and hands them back. A caller runs
' Initialize before showing the dialog and GetValues after it closes. OK sets DialogResult to OK,
' which closes the dialog, only when the control's validation passes.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports DrasaDex.modLocalize

Friend Class frmFastSearchSettings
    Inherits DrasaDex.frmBase

    Private ctlFastSearchSettings As New ctlFastSearchSettings

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sNativeInfo As String = String.Empty

        Try
            ' If validation fails, DialogResult stays unset, so the dialog stays open for the user
            ' to correct the input.
            If ctlFastSearchSettings.ValidateUI(False) Then DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Friend Sub Initialize(ByVal sSection As String, ByVal tFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings)
        ctlFastSearchSettings.Initialize(sSection, tFastSearchSettings)
    End Sub

    Friend Sub GetValues(ByRef tFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings)
        ctlFastSearchSettings.GetValues(tFastSearchSettings)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Fast Search Settings")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
        ToolTip1.SetToolTip(cmdOK, TL("Accept the changes."))
        ToolTip1.SetToolTip(cmdCancel, TL("Cancel the changes."))
    End Sub

    ''' <summary>
    ''' Copies the placeholder label's parent and layout properties so the control created at run
    ''' time takes the label's place and size. The control also takes over the label's name.
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()
        ' add custom control to it's place
        ctlFastSearchSettings.Parent = lblctlFastSearchSettings.Parent
        ctlFastSearchSettings.Name = "lblctlFastSearchSettings"
        ctlFastSearchSettings.Anchor = lblctlFastSearchSettings.Anchor
        ctlFastSearchSettings.Size = lblctlFastSearchSettings.Size
        ctlFastSearchSettings.Location = lblctlFastSearchSettings.Location
        ctlFastSearchSettings.Dock = lblctlFastSearchSettings.Dock
    End Sub

End Class
