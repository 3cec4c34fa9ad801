' Shows the Strategy Maker settings dialog, which combines four settings controls: search method,
' output statistics, fast-search settings and output settings. Initialize passes each control its
' slice of the caller's values under the section "Strategy Maker". GetValues collects the values
' back into ByRef parameters. The fast-search control is enabled only while exhaustive search is
' not selected. Its state is set in Initialize and kept in step by the SelectionChanged event.
' That enabled state also decides whether the control is validated and whether its values are read
' back.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports DrasaDex.modLocalize

Friend Class frmMakerSettings
    Inherits DrasaDex.frmBase

    Private ctlOutputSettings As New ctlOutputSettings
    Private ctlOutputStats As New ctlOutputStats
    ''' <summary>
    ''' Declared WithEvents so that ctlSearchMethod_SelectionChanged receives its SelectionChanged
    ''' event.
    ''' </summary>
    Private WithEvents ctlSearchMethod As New ctlSearchMethod
    Private ctlFastSearchSettings As New ctlFastSearchSettings

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sNativeInfo As String = String.Empty

        Try
            If ValidateUI(False) Then DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim sNativeInfo As String = String.Empty

        Try
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' sStrategy and sExperiment only feed ctlOutputSettings and have no counterpart in GetValues.
    ''' </summary>
    Friend Sub Initialize(ByVal tFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings,
            ByVal bExhaustive As Boolean,
            ByVal bPerformanceStats As Boolean,
            ByVal sSimulationMethod As String,
            ByVal sOutputFile As String,
            ByVal bAutomatic As Boolean,
            ByVal bAppendToFile As Boolean,
            ByVal sStrategy As String,
            ByVal sExperiment As String)

        ctlSearchMethod.Initialize("Strategy Maker", bExhaustive, tFastSearchSettings)
        ctlOutputStats.Initialize("Strategy Maker", bPerformanceStats, sSimulationMethod)
        ctlFastSearchSettings.Initialize("Strategy Maker", tFastSearchSettings)
        ctlOutputSettings.Initialize("Strategy Maker", sStrategy, sExperiment, sOutputFile, bAutomatic, bAppendToFile)

        ' Sets the same enabled state that ctlSearchMethod_SelectionChanged applies on later
        ' changes.
        ctlFastSearchSettings.Enabled = Not bExhaustive
    End Sub

    Friend Sub GetValues(ByRef tFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings,
            ByRef bExhaustive As Boolean,
            ByRef bPerformanceStats As Boolean,
            ByRef sSimulationMethod As String,
            ByRef sOutputFile As String,
            ByRef bAutomatic As Boolean,
            ByRef bAppendToFile As Boolean)

        ' Order matters here. ctlSearchMethod is given tFastSearchSettings first and sets
        ' bExhaustive. Only when the result is non-exhaustive does ctlFastSearchSettings then fill
        ' tFastSearchSettings, so its values come last. For example, with bExhaustive True the
        ' fast-search control is not read at all.
        ctlSearchMethod.GetValues(bExhaustive, tFastSearchSettings)
        ctlOutputStats.GetValues(bPerformanceStats, sSimulationMethod)
        If Not bExhaustive Then ctlFastSearchSettings.GetValues(tFastSearchSettings)
        ctlOutputSettings.GetValues(sOutputFile, bAutomatic, bAppendToFile)
    End Sub

    Private Function ValidateUI(ByVal bSilent As Boolean) As Boolean

        ' A disabled fast-search control counts as valid because of the If(...) fallback to True.
        ' AndAlso stops at the first failing control. For example, if fast search fails, the stats
        ' and output controls are not validated. ctlSearchMethod takes no part in this check.
        If CBool(If(ctlFastSearchSettings.Enabled, ctlFastSearchSettings.ValidateUI(bSilent), True)) AndAlso _
                ctlOutputStats.ValidateUI(bSilent) AndAlso _
                ctlOutputSettings.ValidateUI(bSilent) _
                                                                Then
            Return True
        Else
            Return False
        End If
    End Function

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Strategy Maker Settings")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
    End Sub

    ''' <summary>
    ''' Disables the fast-search control whenever exhaustive search is chosen. This also removes the
    ''' control from ValidateUI and GetValues.
    ''' </summary>
    Private Sub ctlSearchMethod_SelectionChanged(ByVal bExhaustive As Boolean) Handles ctlSearchMethod.SelectionChanged
        Dim sNativeInfo As String = String.Empty

        Try
            ctlFastSearchSettings.Enabled = Not bExhaustive
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each runtime control copies its placeholder label's parent and layout properties, so it
    ''' occupies the label's spot and resizes the same way.
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()
        ' add custom control to it's place
        ctlOutputSettings.Parent = lblctlOutputSettings.Parent
        ctlOutputSettings.Name = "lblctlOutputSettings"
        ctlOutputSettings.Anchor = lblctlOutputSettings.Anchor
        ctlOutputSettings.Size = lblctlOutputSettings.Size
        ctlOutputSettings.Location = lblctlOutputSettings.Location
        ctlOutputSettings.Dock = lblctlOutputSettings.Dock
        ctlOutputStats.Parent = lblctlOutputStats.Parent
        ctlOutputStats.Name = "lblctlOutputStats"
        ctlOutputStats.Anchor = lblctlOutputStats.Anchor
        ctlOutputStats.Size = lblctlOutputStats.Size
        ctlOutputStats.Location = lblctlOutputStats.Location
        ctlOutputStats.Dock = lblctlOutputStats.Dock
        ctlSearchMethod.Parent = lblctlSearchMethod.Parent
        ctlSearchMethod.Name = "lblctlSearchMethod"
        ctlSearchMethod.Anchor = lblctlSearchMethod.Anchor
        ctlSearchMethod.Size = lblctlSearchMethod.Size
        ctlSearchMethod.Location = lblctlSearchMethod.Location
        ctlSearchMethod.Dock = lblctlSearchMethod.Dock
        ctlFastSearchSettings.Parent = lblctlFastSearchSettings.Parent
        ctlFastSearchSettings.Name = "lblctlFastSearchSettings"
        ctlFastSearchSettings.Anchor = lblctlFastSearchSettings.Anchor
        ctlFastSearchSettings.Size = lblctlFastSearchSettings.Size
        ctlFastSearchSettings.Location = lblctlFastSearchSettings.Location
        ctlFastSearchSettings.Dock = lblctlFastSearchSettings.Dock
    End Sub

End Class
