' Lets the user choose between performance statistics and one portfolio simulation method.
' Initialize fills the combo with the names of the enabled simulation methods, which a CEquity
' object loads from the profile INI, then sets the option buttons and the saved method. GetValues
' returns an empty method when performance statistics is chosen. ValidateUI requires a selected
' method only while the simulation option is checked.
Imports DrasaDex
Imports OTUtility2016

Public Class ctlOutputStats
    Private msSection As String
    Public Sub Initialize(ByVal sSection As String, ByVal bPerformanceStats As Boolean, ByVal sSimulationMethod As String)
        Dim sError As String = String.Empty

        Try

            msSection = sSection

            InitPortfolioSimulationMethod()

            optPerformanceStats.Checked = bPerformanceStats
            optPortfolioSimulation.Checked = Not bPerformanceStats
            ' A saved method that no longer matches an item leaves SelectedIndex below zero, so
            ' the block below selects the first method instead.
            cmbPortfolioSimulation.Text = sSimulationMethod

            If cmbPortfolioSimulation.Items.Count > 0 AndAlso cmbPortfolioSimulation.SelectedIndex < 0 Then
                'Default first simulation method
                cmbPortfolioSimulation.SelectedIndex = 0
            End If
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            Dim sStack As String = ex.StackTrace
            sStack &= vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError
            modOTError.LogError(ex, Err.Number, Err.Description, sStack, False)
        End Try
    End Sub
    Public Sub GetValues(ByRef bPerformanceStats As Boolean, ByRef sSimulationMethod As String)
        Dim sError As String = String.Empty

        Try

            bPerformanceStats = optPerformanceStats.Checked

            ' Cleared first so that callers get "" and not a stale value when performance
            ' statistics is chosen.
            sSimulationMethod = ""
            If Not bPerformanceStats Then
                sSimulationMethod = cmbPortfolioSimulation.Text
            End If
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            Dim sStack As String = ex.StackTrace
            sStack &= vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError
            modOTError.LogError(ex, Err.Number, Err.Description, sStack, False)
        End Try
    End Sub
    Private Sub InitPortfolioSimulationMethod()
        Dim iniSimulations As CIni
        Dim rsTemp As DataTable
        Dim Simulation As CSimulationMethodBase
        Dim Equity As OTReportingEngine2016.CEquity

        ' Created before the Try so that the Finally block always has an object to dispose.
        iniSimulations = New CIni(goProfile.ProfileDatabase, "INI")
        Try

        cmbPortfolioSimulation.Items.Clear()

        ' The DSS results database is used when the profile processes DSS; otherwise the normal
        ' results database is used.
        Equity = New OTReportingEngine2016.CEquity(IIf(goProfile.ProcessDSS, goDBResultsDSS, goDBResults))

        Equity.LoadEquityParameters(iniSimulations, "EquityParameters", rsTemp)

        ' Disabled methods are left out; enabled ones keep the order of SimulationMethods.
        For Each Simulation In Equity.SimulationMethods
            If Simulation.Enabled Then
                cmbPortfolioSimulation.Items.Add(Simulation.Name)
            End If
        Next Simulation

        Finally
            iniSimulations.Dispose()
        End Try
    End Sub
    Friend Function ValidateUI(bSilent As Boolean) As Boolean
        ' With performance statistics chosen, no combo selection is needed.
        If optPortfolioSimulation.Checked = True Then
            If cmbPortfolioSimulation.SelectedIndex < 0 Then
                If Not bSilent Then
                    MsgBox(DrasaDex.modLocalize.TL("Please select a portfolio simulation method, or select 'Performance Statistics'"), MsgBoxStyle.Exclamation, msSection)
                End If
                Return False
            End If
        End If
        Return True
    End Function
End Class
