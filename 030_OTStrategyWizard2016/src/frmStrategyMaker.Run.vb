' Runs strategy-maker experiments from this form and keeps its two flowcharts in step. Run
' snapshots the template strategy's voting tree and settings into a .ots file named after the
' experiment. It then locks the controls and executes the experiment, with progress handlers
' attached only for that call. The base flowchart edits the template chosen in cmbStrategy and
' fills mcolBaseBlocks. The view flowchart shows the strategy picked in ctlStrategySelector and
' fills mcolViewBlocks. UpdateBlockState compares these two collections, and ReLoadExperiment
' pairs same-named blocks across strategies, with chkAutomatic changing both rules.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

Partial Friend Class frmStrategyMaker
    Inherits DrasaDex.frmBase

    ''' <summary>
    ''' Experiment being built and run; its Paused and Stopped flags decide whether Run
    ''' reinitializes and which controls EnableControls unlocks.
    ''' </summary>
    Private moExperiment As CMakerExperiment
    ''' <summary>
    ''' Cache of loaded strategies, keyed by .ots path; InitFlowChart and LoadExperiment load into
    ''' it on demand, and RemoveUnusedStrategies prunes it before a run.
    ''' </summary>
    Private moStrategyMgr As OTVotingEngine2016.CStrategyManager
    Private moOTWalkforward As DrasaDex.IOTWalkForward
    Private moOTSignalWatch As DrasaDex.IOTSignalWatch
    ''' <summary>
    ''' Analysis settings passed both to the experiment's Execute and to the view flowchart's
    ''' vote-probe mode.
    ''' </summary>
    Private mtSettings As TypeAnalyzeSettings
    ''' <summary>
    ''' Symbol count used only for the completion-time estimate in EnableControls.
    ''' </summary>
    Private mnNumSymbols As Integer
    ''' <summary>
    ''' Block collection of the strategy shown in the view flowchart, set by InitFlowChart in view
    ''' mode; UpdateBlockState returns early while it is Nothing.
    ''' </summary>
    Private mcolViewBlocks As SortedList
    ''' <summary>
    ''' Block collection of the template strategy, set by InitFlowChart in edit mode and refreshed
    ''' whenever the base flowchart's block count changes.
    ''' </summary>
    Private mcolBaseBlocks As SortedList
    Private d As Long

    Public Sub Run()

        Dim oVotingTree As CVotingTree
        Dim sLog As String
        Dim sFile As String

        SaveUI(moExperiment.Path)

        moExperiment.LoadExperiment()
        SetExperimentInfo()

        ' A paused experiment resumes with its existing data tables and .ots snapshot; only a
        ' fresh run rebuilds them.
        If moExperiment.Paused = False Then

            moExperiment.InitializeDataTables()
            moExperiment.SaveExperiment(True)

            ' The snapshot path reuses the experiment file's base name, so experiment "Exp1"
            ' always writes StrategyMaker\Strategies\Exp1.ots under the application folder.
            sFile = modAppUtils.AppPath & "\StrategyMaker\Strategies\" & System.IO.Path.GetFileNameWithoutExtension(moExperiment.Path) & ".ots"
            If modAppUtils.FileExists(sFile) = True Then
                System.IO.File.Delete(sFile) 'remove the file so we don't keep adding to the same file
            End If

            ' oVotingTree is not assigned before this call, so GetValues must supply it along with
            ' the log text.
            ctlBaseFlowChart.GetValues(oVotingTree, sLog)
            ' The tree goes into the "_VotingTree" section first, and the selected template's
            ' settings are then written into the same file.
            oVotingTree.Save(sFile, "_VotingTree")
            moStrategyMgr.Strategy(cmbStrategy.Text).SaveSettings(sFile, True)

        End If

        InitGrid()
        Initialize2DChartUI()
        Initialize3DChartUI()

        ' Unloads cached strategies that the template combo no longer lists before the experiment
        ' reads the manager.
        RemoveUnusedStrategies()

        ' Resets the caption that cmdPause_Click changed to "Resume".
        cmdRun.Text = TL("Run")
        cmdRun.Enabled = False
        cmdStop.Enabled = True
        cmdPause.Enabled = True
        fraTemplate.Enabled = False
        fraStrategy.Enabled = False
        cmdEditSettings.Enabled = False
        cmdLoad.Enabled = False
        cmdSaveAs.Enabled = False
        cmdCreateStrategy.Enabled = False

        ' Clears the flag that cmdStop_Click sets, and computes Permutations before Execute;
        ' EnableControls later displays that count.
        moExperiment.Stopped = False
        moExperiment.Permutations = moExperiment.CalculateStrategyPermutations

        sbMainStatus.Panels(0).Text = TL("Running Strategy Maker.")
        sbMainStatus.Panels(1).Text = TL("")

        ' Handlers are attached only for this call, and the Finally block always detaches them, so
        ' repeated runs never stack duplicate handlers. Controls are re-enabled even when Execute
        ' throws.
        Try
            AddHandler moExperiment.Progress, AddressOf Experiment_Progress
            AddHandler moExperiment.StatusBarUpdate, AddressOf Experiment_StatusBarUpdate
            AddHandler moExperiment.StatusComplete, AddressOf Experiment_StatusComplete

            moExperiment.Execute(moStrategyMgr, moOTWalkforward, moOTSignalWatch, goProfile.Name, mtSettings, enuTradeTypes.enuBoth)
        Finally
            RemoveHandler moExperiment.Progress, AddressOf Experiment_Progress
            RemoveHandler moExperiment.StatusBarUpdate, AddressOf Experiment_StatusBarUpdate
            RemoveHandler moExperiment.StatusComplete, AddressOf Experiment_StatusComplete

            EnableControls("Done.")
        End Try

    End Sub


    ''' <summary>
    ''' Restores the idle layout after a run or stop. While the experiment is paused, Stop stays
    ''' available and template, strategy and settings editing stay locked, so the paused setup
    ''' cannot change before it resumes.
    ''' </summary>
    Private Sub EnableControls(ByVal sStatusMsg As String)

        cmdRun.Enabled = True
        cmdStop.Enabled = moExperiment.Paused
        cmdPause.Enabled = False
        fraTemplate.Enabled = Not moExperiment.Paused
        fraStrategy.Enabled = Not moExperiment.Paused
        cmdLoad.Enabled = True
        cmdSaveAs.Enabled = True
        cmdCreateStrategy.Enabled = True
        cmdEditSettings.Enabled = Not moExperiment.Paused
        If moExperiment.CalculateStrategyPermutations > 0 Then
            lblPermutations.Text = TL("Total Permutations: " & moExperiment.Permutations)
            ' The estimate counts one second per symbol per permutation, converted to minutes: 50
            ' symbols × 120 permutations = 6000 / 60 = 100 minutes.
            lblTimeToCompletion.Text = TL("Estimated Time to Complete: " & CStatistics.CompletionTimeMinutesToString(mnNumSymbols * moExperiment.Permutations / 60.0))
        End If

        ' The status bar is only written while it still belongs to a form.
        If sbMainStatus.FindForm IsNot Nothing Then
            ' A paused experiment overrides whatever message the caller passed.
            If moExperiment.Paused Then sStatusMsg = "Experiment is paused."
            sbMainStatus.Panels(0).Text = TL(sStatusMsg)
            sbMainStatus.Panels(1).Text = TL("")
            If moExperiment.CalculateStrategyPermutations > 0 Then
                sbMainStatus.Panels(2).Text = TL("Strategy Permutations: " & moExperiment.Permutations)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the experiment path in the title once an experiment exists, and falls back to the
    ''' plain title before one is created.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        If moExperiment Is Nothing Then
            Me.Text = "Strategy Maker"
        Else
            Me.Text = "Strategy Maker: " & moExperiment.Path
        End If

        lblctlStrategySelector.Text = TL("lblctlStrategySelector")
    End Sub

    ''' <summary>
    ''' Returns True unconditionally, so cmdRun_Click reaches Run whenever ValidateUI passes.
    ''' </summary>
    Private Function ValidateParameters() As Boolean

        Return True
    End Function
    ''' <summary>
    ''' Walks nested SortedLists one name part per level. With {"A","B"}, it checks that colList
    ''' contains "A", then that colList("A") contains "B". Each intermediate value must itself be a
    ''' SortedList, and nIndex must be a valid index into asParam.
    ''' </summary>
    Private Shared Function ParamExists(ByVal colList As SortedList, ByVal asParam() As String, ByVal nIndex As Integer) As Boolean
        'recursive function to go through all elements of parameter name and verify that it is correct
        If (colList.Contains(asParam(nIndex)) = False) Then Return False
        If (nIndex < (asParam.Length - 1)) Then
            Return ParamExists(colList(asParam(nIndex)), asParam, nIndex + 1)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Checks run in order: template selected, flowchart valid, timeframe selected, report data
    ''' enabled. The first failure returns False. bSilent suppresses every message box and also
    ''' skips flowchart validation entirely.
    ''' </summary>
    Private Function ValidateUI(ByVal bSilent As Boolean) As Boolean

        Dim nRet As MsgBoxResult
        Dim sCapture As String
        Dim sStrategy As String

        If cmbStrategy.SelectedIndex < 0 Then
            If bSilent = False Then MsgBox("No strategy selected!", MsgBoxStyle.Exclamation, "Invalid strategy")
            Return False
        End If

        If bSilent = False Then
            sCapture = ctlBaseFlowChart.ValidateStrategy
            If sCapture IsNot Nothing AndAlso sCapture.Length > 0 Then

                nRet = MsgBox(sCapture & vbCrLf & vbCrLf & TL("Would you like to save anyway?"), _
                                MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, _
                                TL("Invalid Strategy"))
                ' When the user declines to keep an invalid strategy, the template is unloaded.
                ' InitFlowChart then finds it not loaded and re-adds it from its .ots file,
                ' discarding the unsaved edits.
                If nRet <> MsgBoxResult.Yes Then
                    sStrategy = cmbStrategy.Text
                    moStrategyMgr.RemoveStrategy(msStrategyRoot & sStrategy & ".ots")
                    InitFlowChart(True, sStrategy, False)
                    Return False
                End If
            End If
        End If

        If cmbTimeFrame.SelectedIndex < 0 Then
            If bSilent = False Then MsgBox(TL("Please select a timeframe."), MsgBoxStyle.Exclamation, TL("Invalid TimeFrame"))
            Return False
        End If

        If goProfile.EnableDataForReports = False Then
            If bSilent = False Then
                MsgBox(TL("Orders are not being saved.") & vbCrLf & _
                       TL("Please select 'Save Data for Reports and Portfolio Simulation' on the 'Test Settings' tab in the ToDo list."), _
                       MsgBoxStyle.Exclamation, TL("Orders are not saved"))
            End If
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' bEditMode chooses which flowchart and which shared block collection are refreshed. An empty
    ''' name leaves both unchanged. The strategy is added to the manager from msStrategyRoot on
    ''' first use and fetched by file path afterwards. AddBlock is handed to either flowchart as its
    ''' callback.
    ''' </summary>
    Private Sub InitFlowChart(ByVal bEditMode As Boolean, ByVal sStrategy As String, ByVal bStrategyEnabled As Boolean)

        Dim sFile As String
        Dim oVotingTree As CVotingTree
        Dim oStrategy As CStrategyMain
        Dim sLog As String

        If sStrategy.Length = 0 Then Exit Sub

        sFile = msStrategyRoot & sStrategy & ".ots"
        If moStrategyMgr.StrategyLoaded(sStrategy) = False Then
            oStrategy = New CStrategyMain()
            moStrategyMgr.AddStrategy(sFile)
        End If
        oStrategy = moStrategyMgr.GetStrategy(sFile)

        sLog = ""
        oVotingTree = oStrategy.GetVotingTree

        If bEditMode Then
            ' The collection is assigned before UpdateBlockState, so the block comparison sees the
            ' strategy just loaded.
            mcolBaseBlocks = oVotingTree.GetTreeCollection
            UpdateBlockState(bStrategyEnabled)
            ctlBaseFlowChart.ResetFlowChart()
            ctlBaseFlowChart.InitEditMode(sFile, goProfile.ProfileDatabase, sLog, oVotingTree, goProfile.Name, sStrategy, Nothing, Nothing, True, "", "", False, sStrategy, Nothing, AddressOf AddBlock)
        Else
            mcolViewBlocks = oVotingTree.GetTreeCollection
            UpdateBlockState(bStrategyEnabled)
            ctlViewFlowChart.ResetFlowChart()
            ctlViewFlowChart.AutoSelectChecked = chkAutomatic.Checked
            ctlViewFlowChart.StrategyEnabled = bStrategyEnabled
            ctlViewFlowChart.InitVoteProbeMode(sFile, goProfile.ProfileDatabase, sLog, oVotingTree, goProfile.Name, sStrategy, Nothing, Nothing, True, False, Nothing, Nothing, Nothing, Nothing, 0, mtSettings, AddressOf AddBlock)
        End If

    End Sub

    ''' <summary>
    ''' Builds two name lists for the view flowchart. lstEnabled, despite its name, becomes
    ''' DisableBlocks. Every view block name starts there and is removed only in manual mode when a
    ''' template key beginning with that name (case-insensitive) has a checked block. lstDisabled
    ''' becomes TemplateBlockTypes and collects names whose template match is checked. Example: view
    ''' block "RSI" with template key "RSI_1" checked stays disabled in automatic mode and is
    ''' enabled in manual mode; it is a template type in both. Empty lists are passed as Nothing.
    ''' </summary>
    Private Sub UpdateBlockState(ByVal bStrategyEnabled As Boolean)

        Dim bFound As Boolean
        Dim sBlockName As String
        Dim oVotingTree As CVotingTree
        Dim oVoteTreeTemplate As CVotingTree
        Dim sKey As String
        Dim nIndex As Integer
        Dim lstEnabled As New List(Of String)
        Dim lstDisabled As New List(Of String)

        If mcolViewBlocks Is Nothing Then Return

        For Each sKey In mcolViewBlocks.Keys
            oVoteTreeTemplate = CType(mcolViewBlocks(sKey), CVotingTree)
            sBlockName = oVoteTreeTemplate.moBlock.Name

            If lstEnabled.Contains(sBlockName) = False Then lstEnabled.Add(sBlockName)

            If mcolBaseBlocks IsNot Nothing Then
                For nIndex = 0 To mcolBaseBlocks.Count - 1
                    If CStr(mcolBaseBlocks.GetKey(nIndex)).StartsWith(sBlockName, StringComparison.CurrentCultureIgnoreCase) Then
                        bFound = True

                        oVotingTree = mcolBaseBlocks.GetByIndex(nIndex)
                        If chkAutomatic.Checked = False AndAlso oVotingTree.moBlock.BlockChecked Then lstEnabled.Remove(sBlockName)

                        'if checked in the template and not already in the list, add it
                        If oVotingTree.moBlock.BlockChecked AndAlso lstDisabled.Contains(sBlockName) = False Then lstDisabled.Add(sBlockName)
                    End If

                Next
            End If
        Next

        If lstDisabled.Count > 0 Then
            ctlViewFlowChart.TemplateBlockTypes = lstDisabled
        Else
            ctlViewFlowChart.TemplateBlockTypes = Nothing
        End If

        If lstEnabled.Count > 0 Then
            ctlViewFlowChart.DisableBlocks = lstEnabled
        Else
            ctlViewFlowChart.DisableBlocks = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the experiment's block pairings from every strategy ticked in ctlStrategySelector
    ''' except the template itself. The experiment is then saved and reloaded before display so the
    ''' form shows the persisted state. Nothing is saved when the selector returns no list.
    ''' </summary>
    Private Sub ReLoadExperiment(ByVal bNew As Boolean)

        Dim bSucceeded As Boolean
        Dim lstStrategies As SortedList(Of String, Boolean)
        Dim nIndex As Integer

        If bNew = True Then NewExperiment()
        lstStrategies = ctlStrategySelector.GetStrategies
        If lstStrategies Is Nothing Then Exit Sub

        For nIndex = 0 To lstStrategies.Count - 1
            If lstStrategies.Values(nIndex) = True Then
                If String.Compare(lstStrategies.Keys(nIndex), cmbStrategy.Text) <> 0 Then
                    If LoadExperiment(lstStrategies.Keys(nIndex)) = False Then
                        ' A failed load is skipped only while no earlier strategy has succeeded.
                        If bSucceeded = False Then GoTo ContinueOn
                    End If
                    bSucceeded = True
                End If
            End If
ContinueOn:
        Next

        moExperiment.SaveExperiment(True)
        moExperiment.LoadExperiment()
        DisplayExperiment()

    End Sub

    ''' <summary>
    ''' Loads the named strategy if needed and hands its block collection to AddBlockCollection,
    ''' returning whether any pairing was added.
    ''' </summary>
    Private Function LoadExperiment(ByVal sStrategy As String) As Boolean

        Dim sFile As String
        Dim oStrategy As CStrategyMain
        Dim colBlocks As SortedList
        Dim oVoteTree As CVotingTree

        sFile = msStrategyRoot & sStrategy & ".ots"
        If moStrategyMgr.StrategyLoaded(sStrategy) = False Then
            oStrategy = New CStrategyMain()
            moStrategyMgr.AddStrategy(sFile)
        End If
        oStrategy = moStrategyMgr.GetStrategy(sFile)

        oVoteTree = oStrategy.GetVotingTree
        colBlocks = oVoteTree.GetTreeCollection

        Return AddBlockCollection(colBlocks, sStrategy)

    End Function

    ''' <summary>
    ''' Pairs each checked template block with same-named blocks in the other strategy. In automatic
    ''' mode any match is paired; otherwise the other strategy's block must also be checked.
    ''' Example: template "MACD" (checked, ID 7) against an unchecked "MACD" (ID 3) is paired only
    ''' in automatic mode. Returns True if at least one pair was added, and False when no template
    ''' is selected.
    ''' </summary>
    Private Function AddBlockCollection(ByVal oColBlocks As SortedList, ByVal sStrategy As String) As Boolean

        Dim nBlock As Integer
        Dim nBase As Integer
        Dim oBlock As CStrategyBlockBase
        Dim oBaseBlock As CStrategyBlockBase
        Dim oStrategy As CStrategyMain
        Dim oVoteTree As CVotingTree
        Dim sFile As String
        Dim oColVoteTrees As SortedList
        Dim sTemplateStrategy As String = ""
        Dim bSucceeded As Boolean

        If cmbStrategy.Text.Length = 0 Then Return False

        sFile = msStrategyRoot & cmbStrategy.Text & ".ots"
        oStrategy = moStrategyMgr.GetStrategy(sFile)

        oVoteTree = oStrategy.GetVotingTree
        oColVoteTrees = oVoteTree.GetTreeCollection

        For nBlock = 0 To oColVoteTrees.Count - 1
            oBlock = CType(oColVoteTrees.GetByIndex(nBlock), CVotingTree).moBlock
            If oBlock.BlockChecked Then
                For nBase = 0 To oColBlocks.Count - 1
                    oBaseBlock = CType(oColBlocks.GetByIndex(nBase), CVotingTree).moBlock
                    ' Names are compared case-sensitively here, unlike BlockTypeExistsInStrategy.
                    If String.Compare(oBlock.Name, oBaseBlock.Name) = 0 Then
                        If chkAutomatic.Checked OrElse oBaseBlock.BlockChecked Then
                            ' The template block's UniqueID is passed twice, as its own ID and as
                            ' the fifth argument.
                            moExperiment.AddBlock(cmbStrategy.Text, oBlock.UniqueID, sStrategy, oBaseBlock.UniqueID, oBlock.UniqueID)
                            bSucceeded = True
                        End If
                    End If
                Next

            End If
        Next

        Return bSucceeded

    End Function

    ''' <summary>
    ''' Matches block names case-insensitively; a Nothing collection counts as not found.
    ''' </summary>
    Private Function BlockTypeExistsInStrategy(ByVal sType As String, ByVal oColBlocks As SortedList) As Boolean

        Dim sKey As String
        Dim oVoteTree As CVotingTree

        If oColBlocks Is Nothing Then Return False

        For Each sKey In oColBlocks.Keys
            oVoteTree = oColBlocks.Item(sKey)
            If StrComp(oVoteTree.moBlock.Name, sType, CompareMethod.Text) = 0 Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' The strategy array is filled by the manager call. Any loaded strategy whose name is missing
    ''' from cmbStrategy is removed by its .ots path.
    ''' </summary>
    Private Sub RemoveUnusedStrategies()

        Dim nStrategy As Integer
        Dim aStrategies() As DrasaDex.TypeStrategyRecord

        moStrategyMgr.GetStrategiesInfo(aStrategies, False)
        For nStrategy = 0 To aStrategies.Length - 1
            If cmbStrategy.Items.Contains(aStrategies(nStrategy).sName) = False Then
                If moStrategyMgr.StrategyLoaded(aStrategies(nStrategy).sName) = True Then
                    moStrategyMgr.RemoveStrategy(msStrategyRoot & aStrategies(nStrategy).sName & ".ots")
                End If
            End If
        Next nStrategy

    End Sub

    ''' <summary>
    ''' Keeps the view flowchart's disable list in step with template edits. An added type is
    ''' re-enabled only when bChecked is True, which the NumBlockChanged handler never passes. A
    ''' removed type is disabled if the view strategy uses it and BlockTypeCheckedInTemplate returns
    ''' False. The list is reassigned after each change so the control's setter receives it.
    ''' </summary>
    Private Sub UpdateActiveCheckBoxesForViewFlowChart(ByVal sType As String, ByVal bAdded As Boolean, ByVal bChecked As Boolean)

        Dim lstDisabled As List(Of String) = ctlViewFlowChart.DisableBlocks

        If bAdded Then    'remove from the disable list
            If lstDisabled Is Nothing Then Exit Sub
            If lstDisabled.Contains(sType) = True Then
                If bChecked = True Then
                    lstDisabled.Remove(sType)
                    ctlViewFlowChart.DisableBlocks = lstDisabled
                End If
            End If
        Else
            If mcolViewBlocks Is Nothing Then Exit Sub
            If BlockTypeExistsInStrategy(sType, mcolViewBlocks) Then
                If Not BlockTypeCheckedInTemplate(sType) Then
                    'add to the disable list if not checked in the template
                    If lstDisabled Is Nothing Then
                        lstDisabled = New List(Of String)
                        lstDisabled.Add(sType)
                        ctlViewFlowChart.DisableBlocks = lstDisabled
                    Else
                        If lstDisabled.Contains(sType) = False Then
                            lstDisabled.Add(sType)
                            ctlViewFlowChart.DisableBlocks = lstDisabled
                        End If
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Appends the current culture's percent symbol to the ratio columns; empty cells are left
    ''' untouched. Avg Win and Avg Loss show a leading currency symbol when the experiment has a
    ''' simulation method, and a trailing percent symbol otherwise.
    ''' </summary>
    Private Sub Grid_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbStatistics.FormatText

        Dim sNumberFormatString As String = String.Empty

        Try

            If e.Value.ToString() = String.Empty Then Return

            If (StrComp(e.Column.DataField, "BT ROI", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "FT ROI", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "BT Prof %", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "FT Prof %", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "BT WDD", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "FT WDD", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "BT APR", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "FT APR", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "BT HR", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "FT HR", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "BT PPT", CompareMethod.Text) = 0 Or _
                StrComp(e.Column.DataField, "FT PPT", CompareMethod.Text) = 0) Then
                e.Value = [String].Concat(e.Value, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.PercentSymbol)
            ElseIf (StrComp(e.Column.DataField, "BT Avg Win", CompareMethod.Text) = 0 Or _
                    StrComp(e.Column.DataField, "FT Avg Win", CompareMethod.Text) = 0 Or _
                    StrComp(e.Column.DataField, "BT Avg Loss", CompareMethod.Text) = 0 Or _
                    StrComp(e.Column.DataField, "FT Avg Loss", CompareMethod.Text) = 0) Then

                If moExperiment.SimulationMethod.Length > 0 Then
                    e.Value = [String].Concat(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, e.Value)
                Else
                    e.Value = [String].Concat(e.Value, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.PercentSymbol)
                End If
            End If
        Catch Exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNumberFormatString)
            modOTError.LogError(Exception, Err.Number, Err.Description, Exception.StackTrace + ControlChars.CrLf + ControlChars.CrLf + _
                                "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNumberFormatString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the view flowchart's disable list first, then re-reads the template's block
    ''' collection so later UpdateBlockState calls see the edited template.
    ''' </summary>
    Private Sub ctlBaseFlowChart_NumBlockChanged(ByVal sType As String, ByVal bAdded As Boolean) Handles ctlBaseFlowChart.NumBlockChanged

        Dim sNumBlockChangedStr As String = String.Empty

        Try

            UpdateActiveCheckBoxesForViewFlowChart(sType, bAdded, False)

            Dim loStrategy As CStrategyMain = moStrategyMgr.GetStrategy(msStrategyRoot & cmbStrategy.Text & ".ots")
            mcolBaseBlocks = loStrategy.GetVotingTree.GetTreeCollection
        Catch Exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNumBlockChangedStr)
            modOTError.LogError(Exception, Err.Number, Err.Description, Exception.StackTrace + ControlChars.CrLf + ControlChars.CrLf + _
                                "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNumBlockChangedStr, True)
        End Try
    End Sub

    Private Sub cmbStrategy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStrategy.SelectedIndexChanged

        Dim sStrategyIndexChangedStr As String = String.Empty

        Try

            ' The template is removed from the selector so it is never paired with itself. The
            ' base flowchart is initialized before the view flowchart because UpdateBlockState,
            ' run by the view pass, reads the mcolBaseBlocks that the base pass sets.
            If cmbStrategy.SelectedIndex >= 0 Then
                ctlStrategySelector.Initialize("", "", goVote)
                ctlStrategySelector.RemoveStrategy(cmbStrategy.Text) 'don't allow duplicates

                Dim bEnabled As Boolean
                InitFlowChart(True, cmbStrategy.Text, False)
                Dim sStrategy As String = ctlStrategySelector.SelectedStrategy(bEnabled)
                InitFlowChart(False, sStrategy, bEnabled)

                Me.BringToFront()
            Else
                MsgBox("Please select a strategy first.", MsgBoxStyle.Exclamation)
            End If
        Catch Exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStrategyIndexChangedStr)
            modOTError.LogError(Exception, Err.Number, Err.Description, Exception.StackTrace + ControlChars.CrLf + ControlChars.CrLf + _
                                "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sStrategyIndexChangedStr, True)
        End Try
    End Sub

    ''' <summary>
    ''' Automatic mode changes both the view flowchart's disable rules and AddBlockCollection's
    ''' pairing rule. The view is rebuilt first, then the experiment is recreated from scratch.
    ''' </summary>
    Private Sub chkAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutomatic.Click
        Dim chkAutomaticClickStr As String = String.Empty

        Try
            Dim bEnabled As Boolean
            Dim sStrategy As String = ctlStrategySelector.SelectedStrategy(bEnabled)
            InitFlowChart(False, sStrategy, bEnabled)

            ReLoadExperiment(True)
        Catch Exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, chkAutomaticClickStr)
            modOTError.LogError(Exception, Err.Number, Err.Description, Exception.StackTrace + ControlChars.CrLf + ControlChars.CrLf + _
                                "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + chkAutomaticClickStr, True)
        End Try
    End Sub

    Private Sub cmdRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRun.Click

        Dim cmdRunClickStr As String = String.Empty

        Try
            If ValidateUI(False) = False Then Exit Sub
            If ValidateParameters() = False Then Exit Sub

            Run()

        Catch Exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, cmdRunClickStr)
            modOTError.LogError(Exception, Err.Number, Err.Description, Exception.StackTrace + ControlChars.CrLf + ControlChars.CrLf + _
                                "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + cmdRunClickStr, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the experiment paused and saves it, so the next Run skips reinitialization, then
    ''' cancels the running process through goMouse.
    ''' </summary>
    Private Sub cmdPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPause.Click
        Dim cmdPauseClickStr As String = String.Empty

        Try
            cmdRun.Text = TL("Resume")
            moExperiment.Paused = True
            moExperiment.SaveExperiment(False)
            CType(goMouse, IOTProcessStatus).CancelProcess()
        Catch Exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, cmdPauseClickStr)
            modOTError.LogError(Exception, Err.Number, Err.Description, Exception.StackTrace + ControlChars.CrLf + ControlChars.CrLf + _
                                "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + cmdPauseClickStr, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clears Paused so the next Run starts fresh. Controls are restored here only when no run is
    ''' active; during a run, Run's Finally block restores them.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Dim cmdStopClickStr As String = String.Empty

        Try
            cmdRun.Text = TL("Run")
            moExperiment.Stopped = True
            moExperiment.Paused = False
            If cmdRun.Enabled = True Then EnableControls("Ready.")
            moExperiment.SaveExperiment(False)
            CType(goMouse, IOTProcessStatus).CancelProcess()
        Catch Exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, cmdStopClickStr)
            modOTError.LogError(Exception, Err.Number, Err.Description, Exception.StackTrace + ControlChars.CrLf + ControlChars.CrLf + _
                                "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + cmdStopClickStr, True)
        End Try
    End Sub

End Class
