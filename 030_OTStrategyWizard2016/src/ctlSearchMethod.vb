' Lets the user pick between an exhaustive search and the optGA search, and holds a copy of the
' fast-search settings. Initialize must run first to store the section, set the option buttons and
' seed the settings; GetValues reads the choice back. Editing opens a modal settings form seeded
' from the stored copy; on OK it overwrites that copy and raises SettingsChanged. Toggling the
' options raises SelectionChanged.
Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class ctlSearchMethod

    Public Event SettingsChanged(tSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings)
    Public Event SelectionChanged(bExhaustive As Boolean)

    Private msSection As String
    Private mtFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings

    Private Sub optGA_CheckedChanged(sender As Object, e As EventArgs) Handles optGA.CheckedChanged

        Const METHOD As String = "optGA_CheckedChanged"

        Dim sError As String = String.Empty

        Try

            ' This handler runs on both check and uncheck of optGA, so the button follows either
            ' change.
            cmdEditSettings.Enabled = Not optExhaustive.Checked
            RaiseEvent SelectionChanged(optExhaustive.Checked)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, True)
        End Try

    End Sub

    Private Sub cmdEditSettings_Click(sender As Object, e As EventArgs) Handles cmdEditSettings.Click

        Const METHOD As String = "cmdEditSettings_Click"

        Dim sError As String = String.Empty

        Try

            Dim fSettings As New frmFastSearchSettings()

            fSettings.Initialize(msSection, mtFastSearchSettings)

            ' On Cancel the stored settings stay as they were and no event is raised.
            If fSettings.ShowDialog() = Windows.Forms.DialogResult.OK Then
                fSettings.GetValues(mtFastSearchSettings)
                RaiseEvent SettingsChanged(mtFastSearchSettings)
            End If

            fSettings.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, True)
        End Try

    End Sub

    Friend Sub Initialize(sSection As String, bExhaustive As Boolean, tFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings)

        msSection = sSection
        mtFastSearchSettings = tFastSearchSettings

        ' If this changes optGA's state, the CheckedChanged handler runs and raises
        ' SelectionChanged during initialization.
        optExhaustive.Checked = bExhaustive
        optGA.Checked = Not bExhaustive

        cmdEditSettings.Visible = sSection = "Strategy Wizard"

        ' Set directly because the handler does not run when the checked state is unchanged.
        cmdEditSettings.Enabled = Not bExhaustive

    End Sub

    Friend Sub GetValues(ByRef bExhaustive As Boolean, ByRef tFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings)

        bExhaustive = optExhaustive.Checked

        ' In exhaustive mode the caller's settings argument is left as it was passed in.
        If Not bExhaustive Then
            tFastSearchSettings = mtFastSearchSettings
        End If

    End Sub

End Class
