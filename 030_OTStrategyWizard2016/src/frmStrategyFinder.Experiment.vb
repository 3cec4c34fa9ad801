' Sets up and maintains a strategy-optimisation experiment in the finder form: picking parameters,
' loading, saving and clearing experiment files, and stopping a run. The user picks a strategy,
' and the settings editor calls back into AddParam. AddParam opens frmParamValues, writes the
' chosen range into a CParam held by moExperiment, saves, and rebuilds the list through
' DisplayExperiment. The status bar then shows the new permutation count. lstExperiment mirrors
' moExperiment's parameters position for position, with a timeframe parameter kept as the last
' entry and switched by the two radio buttons. Every handler runs inside a Try whose filter
' gathers native exception details for LogError.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports C1.Win.C1Chart
Imports OTUtility2016
Imports OTVotingEngine2016
Imports DrasaDex.CStrategyBlockBase

Partial Friend Class frmStrategyFinder
	Inherits DrasaDex.frmBase

    ''' <summary>
    ''' The experiment being edited and run, shared by every handler here; its Path decides where
    ''' saves and UI state go.
    ''' </summary>
    Private moExperiment As CExperiment
    ''' <summary>
    ''' While True, optTimeframe_CheckedChanged returns at once, so setting the radio buttons from
    ''' code does not add or remove the timeframe parameter.
    ''' </summary>
    Private mbInitialing As Boolean
    Private a As Date

    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents sbMainStatus As System.Windows.Forms.StatusBar
    Friend WithEvents cmbStrategy As System.Windows.Forms.ComboBox
    Friend WithEvents lstExperiment As System.Windows.Forms.ListBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents optOptimizeTimeframe As System.Windows.Forms.RadioButton
    Friend WithEvents optTimeframe As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Stops the run and clears any pause, so a paused run cannot resume, then saves and cancels
    ''' the process held by goMouse.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "cmdStop_Click"

        Dim sError As String = String.Empty

        Try

            cmdRun.Text = TL("Run")

            moExperiment.Stopped = True
            moExperiment.Paused = False

            ' The controls are re-enabled only when the Run button is currently enabled.
            If cmdRun.Enabled = True Then EnableControls("Ready.")

            ' Called with False here, unlike the edit handlers, which all pass True.
            moExperiment.SaveExperiment(False)

            DirectCast(goMouse, IOTProcessStatus).CancelProcess()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Switches the form to another experiment file, refreshing the info, charts, grid and UI
    ''' state.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "cmdLoad_Click"

        Dim sError As String = String.Empty

        Try

            Dim sFileName As String
            Dim oIni As CIni

            OpenFileDialog1.InitialDirectory = AppPath() & "\StrategyWizard\"
            OpenFileDialog1.FileName = System.IO.Path.GetFileName(moExperiment.Path)
            OpenFileDialog1.Filter = "Results files (*.otd)|*.otd"
            OpenFileDialog1.AddExtension = True
            OpenFileDialog1.DefaultExt = ".otd"
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.ShowReadOnly = False
            OpenFileDialog1.ValidateNames = True
            OpenFileDialog1.Title = TL("Select the file to load the results from.")

            If OpenFileDialog1.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            sFileName = OpenFileDialog1.FileName

            ' An existing file is first opened as a CIni with the "Ini" section; if that
            ' constructor throws, the user sees the reason and nothing is loaded. The Finally
            ' disposes the probe either way.
            If System.IO.File.Exists(sFileName) Then
                Try
                    oIni = New CIni(sFileName, "Ini")
                Catch exc As Exception
                    MsgBox(TL("The file '%1' cannot be used to load results from (%2).", sFileName, exc.Message), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Invalid file format"))
                    Exit Sub
                Finally
                    If Not oIni Is Nothing Then oIni.Dispose()
                End Try
            End If

            ' UI state is saved under the old path before SetPath changes it; swapping these steps
            ' would write the current layout into the newly chosen file.
            SaveUI(moExperiment.Path)
            Me.Text = TL("StrategyWizard: %1", sFileName)

            moExperiment.SetPath(sFileName)
            moExperiment.LoadExperiment()

            SetExperimentInfo()
            Initialize2DChartUI()
            Initialize3DChartUI()

            ' LoadUI runs after LoadExperiment and the chart setup, so the restored UI state
            ' applies to the new experiment's data.
            LoadUI()
            InitGrid()

            UpdateUI()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the experiment and UI state to a file the user chooses, after the same CIni check as
    ''' loading when the file already exists.
    ''' </summary>
    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "cmdSaveAs_Click"

        Dim sError As String = String.Empty

        Try

            Dim sFileName As String
            Dim oIni As CIni

            SaveFileDialog1.InitialDirectory = AppPath() & "\StrategyWizard\"
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.Filter = "Results files (*.otd)|*.otd"
            SaveFileDialog1.AddExtension = True
            SaveFileDialog1.DefaultExt = ".otd"
            SaveFileDialog1.CheckPathExists = True
            SaveFileDialog1.Title = TL("Select the file to save the results to.")

            If SaveFileDialog1.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            sFileName = SaveFileDialog1.FileName

            If System.IO.File.Exists(sFileName) Then
                Try
                    oIni = New CIni(sFileName, "Ini")
                Catch exc As Exception
                    MsgBox(TL("The file '%1' cannot be used to save results to (%2).", sFileName, exc.Message), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Invalid file format"))
                    Exit Sub
                Finally
                    If Not oIni Is Nothing Then oIni.Dispose()
                End Try
            End If

            ' Both SaveUI and SaveExperiment get the new name explicitly.
            SaveUI(sFileName)
            moExperiment.SaveExperiment(True, sFileName)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the experiment with a new empty one after confirmation, then resets the list, radio
    ''' buttons, permutation count, charts and grid.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "cmdClear_Click"

        Dim sError As String = String.Empty

        Try

            ' Both No and Cancel abort; only Yes proceeds.
            If MsgBoxResult.Yes <> MsgBox(TL("Do you really want to clear the experiment, and remove all parameters?"), MsgBoxStyle.YesNoCancel, TL("Clear Confirmation")) Then Exit Sub

            NewExperiment()
            SetExperimentInfo()
            moExperiment.SaveExperiment(True)

            ' The list is cleared before optTimeframe is checked. Should
            ' optTimeframe_CheckedChanged run as a result, it finds no trailing "Timeframe" entry
            ' and leaves the new experiment untouched.
            lstExperiment.Items.Clear()
            optTimeframe.Checked = True

            sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations

            Initialize2DChartUI()
            Initialize3DChartUI()
            InitGrid()

            UpdateUI()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected parameter. This relies on list position N being parameter N in
    ''' moExperiment.
    ''' </summary>
    Private Sub cmdDeleteParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "cmdDeleteParam_Click"

        Dim sError As String = String.Empty

        Try

            Dim nIndex As Integer

            If lstExperiment.SelectedIndices.Count = 1 Then
                nIndex = lstExperiment.SelectedIndex
                lstExperiment.Items.RemoveAt(nIndex)
                ' The timeframe flag is read before moExperiment.Delete. Removing a timeframe
                ' parameter checks optTimeframe so the radio buttons match the experiment again.
                If moExperiment.Parameter(nIndex).bTimeframe = True Then
                    optTimeframe.Checked = True
                End If
                moExperiment.Delete(nIndex)

                moExperiment.SaveExperiment(True)

                sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations

            Else
                MsgBox(TL("Select one variable to delete!"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Strategy Wizard")
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Double-clicking an entry behaves like the Edit button.
    ''' </summary>
    Private Sub lstExperiment_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "lstExperiment_DoubleClick"

        Dim sError As String = String.Empty

        Try

            cmdEditParam_Click(sender, e)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reopens the editor for exactly one selected parameter. The timeframe parameter goes to the
    ''' timeframe dialog; any other parameter is edited in place through AddParam with bEdit True.
    ''' </summary>
    Private Sub cmdEditParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "cmdEditParam_Click"

        Dim sError As String = String.Empty

        Try

            If lstExperiment.SelectedIndices.Count <> 1 Then
                MsgBox(TL("Select one variable to edit!"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Strategy Wizard")
                Exit Sub
            End If

            Dim nIndex As Integer = lstExperiment.SelectedIndex
            Dim oParam As CParam = moExperiment.Parameter(nIndex)

            If oParam.bTimeframe Then
                cmdOptimizeTimeframes_Click(Nothing, Nothing)
            Else
                AddParam(oParam, True, True)
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Asks the voting engine's settings editor to pick a parameter from the selected strategy's
    ''' .ots file; the editor reports each choice through the AddParam callback.
    ''' </summary>
    Private Sub cmdAddParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "cmdAddParam_Click"

        Dim sError As String = String.Empty

        Try

            'Disable adding more params, due to the 50 limit in the inifile
            If Not moExperiment Is Nothing AndAlso Not moExperiment.maoParameters Is Nothing AndAlso moExperiment.maoParameters.Length > 50 Then
                MsgBox("Maximum number of parameters reached.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If cmbStrategy.SelectedIndex < 0 Then
                MsgBox("Please select a strategy first.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' AddressOf binds to the AddParam overload whose signature matches the editor's
            ' callback. That overload wraps the values in a new CParam.
            goVote.EditSettingsEx(goProfile.Name, AppPath & "\Strategies\" & cmbStrategy.Text & ".ots", AddressOf AddParam, Nothing)

            'Bring form to the front.
            Me.BringToFront()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps a single timeframe parameter in step with the "optimize timeframe" choice. The
    ''' parameter is always treated as the last list entry and recognised by its text starting with
    ''' "Timeframe".
    ''' </summary>
    Private Sub optTimeframe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Const sFunctionName As String = "optTimeframe_CheckedChanged"

        Dim sError As String = String.Empty

        Dim bTimeframeExists As Boolean
        Dim nTimeframeIndex As Integer

        Try

            If mbInitialing Then Exit Sub

            ' For example, with three entries and the last shown as "Timeframe (4)",
            ' nTimeframeIndex is 2 and bTimeframeExists is True.
            If lstExperiment.Items.Count > 0 Then
                nTimeframeIndex = lstExperiment.Items.Count - 1
                bTimeframeExists = lstExperiment.Items(nTimeframeIndex).ToString.StartsWith("Timeframe")
            End If

            If optOptimizeTimeframe.Checked Then

                ' The early exits make a repeated call with the same state a no-op, so nothing is
                ' duplicated or saved twice.
                If bTimeframeExists Then Exit Sub
                Dim oParam As New CParam
                oParam.asParam = {"Timeframe"}
                oParam.bTimeframe = True
                moExperiment.AddParam(oParam)

            Else

                If Not bTimeframeExists Then Exit Sub
                ' The list and the experiment are trimmed at the same index to keep them parallel;
                ' DisplayExperiment then rebuilds the list anyway.
                lstExperiment.Items.RemoveAt(nTimeframeIndex)
                moExperiment.Delete(nTimeframeIndex)

            End If

            moExperiment.SaveExperiment(True)

            DisplayExperiment()

            sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Adds culture-specific symbols to result cells in the grid. Empty cells are left blank.
    ''' </summary>
    Private Sub Grid_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs)
        Const sFunctionName As String = "Grid_FormatText"

        Dim sError As String = String.Empty

        Try

            If e.Value.ToString = String.Empty Then Exit Sub

            Select Case e.Column.DataField
                ' With the en-US culture, a "BT ROI" value of 12.5 is shown as "12.5%".
                Case "BT ROI", "FT ROI", "BT Prof %", "FT Prof %", "BT WDD", "FT WDD", "BT APR", "FT APR", "BT HR", "FT HR", "BT PPT", "FT PPT"
                    e.Value &= Globalization.CultureInfo.CurrentCulture.NumberFormat.PercentSymbol
                Case "BT Avg Win", "FT Avg Win", "BT Avg Loss", "FT Avg Loss"
                    ' Average win and loss show as currency (prefixed) when a simulation method is
                    ' set, and as a percentage (suffixed) otherwise.
                    If moExperiment.SimulationMethod.Length > 0 Then
                        e.Value = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol & e.Value
                    Else
                        e.Value &= Globalization.CultureInfo.CurrentCulture.NumberFormat.PercentSymbol
                    End If
            End Select

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    ''' <summary>
    ''' Callback target for the settings editor: turns the chosen path, field type and display range
    ''' into a new CParam and sends it through the dialog as a new parameter (bEdit False).
    ''' </summary>
    Private Sub AddParam(ByVal asParam() As String, ByVal nType As enuFieldType, ByVal bDisplayValues As Boolean, ByVal fDisplayMin As Single, ByVal fDisplayMax As Single, ByVal fDisplayIncrement As Single)
        Const sFunctionName As String = "AddParam"

        Dim oParam As New CParam

        oParam.asParam = asParam
        oParam.nType = nType
        oParam.fMin = fDisplayMin
        oParam.fMax = fDisplayMax
        oParam.fIncrement = fDisplayIncrement

        AddParam(oParam, False, bDisplayValues)

    End Sub

    ''' <summary>
    ''' Shows frmParamValues for oParam and stores the chosen optimisation method and range. With
    ''' bEdit False the parameter is appended to moExperiment; with bEdit True the object passed in,
    ''' taken from moExperiment.Parameter, is changed in place.
    ''' </summary>
    Private Sub AddParam(ByVal oParam As CParam, ByVal bEdit As Boolean, ByVal bDisplayCurrentValues As Boolean)
        Const sFunctionName As String = "AddParam"

        Dim bFixedValue As Boolean
        Dim fFixedVal, fMin, fIncrement, fMax As Single
        Dim sList As String
        Dim nMethod As enuOptimizationMethod

        Dim oForm As New frmParamValues

        ' The first path element is forced to the strategy currently selected in the combo box,
        ' whatever the caller put there.
        oParam.asParam(0) = cmbStrategy.Text 'so the user can't mess with it.
        Dim sParameterName As String = Join(oParam.asParam, "\")

        ' The second flag is True when editing or showing current values; the third is True only
        ' for a new parameter whose current values are shown.
        oForm.Initialize(oParam, bEdit Or bDisplayCurrentValues, Not bEdit And bDisplayCurrentValues)

        If oForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If oParam.nType = enuFieldType.enuFieldTypeBoolean Then
                oForm.GetValues(nMethod, bFixedValue)
                If nMethod = enuOptimizationMethod.enuFixedValue Then
                    ' CInt(True) is -1 in VB, so a fixed "checked" boolean is stored as -1 and
                    ' "unchecked" as 0.
                    fFixedVal = CInt(bFixedValue)
                Else
                    ' When not fixed, the range -1 to 0 with step 1 covers exactly the two boolean
                    ' values, -1 and 0.
                    fFixedVal = 0
                    fMin = -1
                    fMax = 0
                    fIncrement = 1
                End If
            Else
                oForm.GetValues(nMethod, fFixedVal, sList, fMin, fMax, fIncrement)
            End If

            oParam.nMethod = nMethod
            Select Case nMethod
                Case enuOptimizationMethod.enuLinear
                    oParam.fValue = fMin
                    oParam.fMin = fMin
                    oParam.fMax = fMax
                    oParam.fIncrement = fIncrement
                ' Custom values are stored as indices into the comma list. For "5,10,20", fMax is
                ' 2, so the steps are 0, 1, 2 and each picks one list entry.
                Case enuOptimizationMethod.enuCustom
                    oParam.fValue = 0
                    oParam.fMin = 0
                    oParam.fMax = sList.Split(",".ToCharArray).Length - 1
                    oParam.fIncrement = 1
                    oParam.sCustomValues = sList
                ' Min equals max and the increment is 0, so the parameter adds a single value to
                ' the permutations.
                Case enuOptimizationMethod.enuFixedValue
                    oParam.fValue = fFixedVal
                    oParam.fMin = fFixedVal
                    oParam.fMax = fFixedVal
                    oParam.fIncrement = 0
            End Select
            If Not bEdit Then moExperiment.AddParam(oParam)
            moExperiment.SaveExperiment(True)

        End If

        ' The list and permutation count are refreshed even if the dialog was cancelled; the form
        ' is disposed only afterwards.
        Call DisplayExperiment()

        sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations

        oForm.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds lstExperiment from moExperiment with one line per parameter, in parameter order,
    ''' for the cases handled. Delete, edit and the timeframe toggle depend on this ordering.
    ''' </summary>
    Private Sub DisplayExperiment()
        Const sFunctionName As String = "DisplayExperiment"

        Dim oParam As CParam
        Dim sName As String
        Dim sDisplay As String

        lstExperiment.Items.Clear()

        If moExperiment Is Nothing Then Exit Sub

        For X As Integer = 0 To moExperiment.Count - 1

            oParam = moExperiment.Parameter(X)

            sName = oParam.FullName
            If oParam.bTimeframe Then
                sDisplay = sName
                ' The count in brackets is the number of entries in maoPeriods, e.g. "Timeframe
                ' (4)" when four periods are set.
                If Not moExperiment.maoPeriods Is Nothing Then sDisplay &= " (" & moExperiment.maoPeriods.Length & ")"
                lstExperiment.Items.Add(sDisplay)
            ElseIf oParam.nType = enuFieldType.enuFieldTypeBoolean Then
                ' A fixed boolean has fMin equal to fMax: nonzero reads as Checked (CInt(True)
                ' gives -1) and 0 as Unchecked. Otherwise the -1 to 0 range stands for both.
                If oParam.fMin = oParam.fMax Then
                    lstExperiment.Items.Add(sName & ": " & TIIf(oParam.fMin <> 0, TL("Checked"), TL("Unchecked")))
                Else
                    lstExperiment.Items.Add(sName & ": " & TL("Checked / Unchecked"))
                End If
            Else
                Select Case oParam.nMethod
                    Case enuOptimizationMethod.enuLinear
                        ' A linear range such as 10 to 50 step 5 is shown as "Name: 10 -->50 (5)".
                        lstExperiment.Items.Add(sName & ": " & oParam.fMin & " -->" & oParam.fMax & " (" & oParam.fIncrement & ")")
                    Case enuOptimizationMethod.enuCustom
                        lstExperiment.Items.Add(sName & ": (" & oParam.sCustomValues & ")")
                    Case enuOptimizationMethod.enuFixedValue
                        lstExperiment.Items.Add(sName & ": " & CStr(oParam.fValue))
                End Select
            End If

        Next X

    End Sub

End Class
