' Drives the experiment side of StrategyMaker: loading and saving result files, resetting and
' selecting strategies, toggling blocks, and turning optimizer callbacks into rows of
' moExperiment.mdtStatistics with status bar timing. Loading runs in a fixed order: the current UI
' is saved to the old path, SetPath and LoadExperiment run, the charts, grid and UI are rebuilt,
' every strategy is disabled, and then ReLoadExperiment(False) runs. Strategy changes, block
' toggles and resets all end in ReLoadExperiment(True). During a run, Experiment_StatusBarUpdate
' is called once with bInitialize True to set a baseline, and Experiment_Progress adds a row and
' saves after each iteration.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Imports C1.Win.C1TrueDBGrid
Imports OTReportingEngine2016
Partial Friend Class frmStrategyMaker
	Inherits frmBase
	
	''' <summary>
	''' View over the statistics table; cmdCreateStrategy_Click uses the selected grid row's index
	''' as a position in this view.
	''' </summary>
	Private mdvStatistics As DataView
	
	'Preferences - Search settings
	Private mtFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings

	'Preferences - Optimizer specific settings
	Private mbExhaustive As Boolean
	''' <summary>
	''' These preferences go to frmMakerSettings and come back from it as a group; mbExhaustive
	''' decides which optimizer cmdEditSettings_Click installs.
	''' </summary>
	Private msSimulationMethod As String
	Private mbPerformanceStats As Boolean
	
	'Preferences - SaveAs file path
	Private msOutputFile As String
	''' <summary>
	''' Passed to and returned from the settings dialog with msOutputFile.
	''' </summary>
	Private mbAppendToFile As Boolean
	
	'Preferences - fully automated
	Private mbAutomatic As Boolean
	
	'Number of symbols in the market

	Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
		Dim sFileName As String
		Dim oIni As CIni
		Dim sNativeInfo As String = String.Empty
		
		' A file is accepted only if it opens as a CIni in the "Ini" section; nothing in the form
		' changes until that probe succeeds.
		Try
			
			OpenFileDialog1.InitialDirectory = modAppUtils.AppPath & "\StrategyMaker\"
			' Pre-fills the dialog with the current experiment's file name so reopening it takes
			' one click.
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
			If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
				sFileName = OpenFileDialog1.FileName
				
				' Opening the file with CIni is only a format check; the instance is disposed in
				' Finally whether or not it opened.
				If System.IO.File.Exists(sFileName) = True Then
					Try
						
						oIni = New CIni(sFileName, "Ini")
						
					Catch ex As Exception
						
						' Exit Sub runs before SaveUI or SetPath, so a bad file leaves the loaded
						' experiment untouched.
						MsgBox(TL("The file '%1' cannot be used to load results from (%2).", sFileName, ex.Message), MsgBoxStyle.Exclamation, TL("Invalid file format"))
						Exit Sub
						
					Finally
						
						If oIni IsNot Nothing Then oIni.Dispose()
						
					End Try
				End If
				
				' Writes the current UI settings into the previous experiment file before the path
				' is switched; after SetPath they would go to the new file.
				SaveUI(moExperiment.Path)
				
				Text = TL("StrategyMaker: %1", sFileName)
				
				' Must precede LoadExperiment, which loads from the experiment's path.
				moExperiment.SetPath(sFileName)
				
				'Initialization
				moExperiment.LoadExperiment()
				
				' An empty experiment goes through the reset handler, which asks for confirmation;
				' if the user does not answer Yes, nothing is reset.
				If moExperiment.Count = 0 Then
					cmdClear_Click(Nothing, Nothing)
				End If
				
				'Summary Data
				SetExperimentInfo()
				
				'Initialize chart UI
				Initialize2DChartUI()
				' Both charts and the grid are rebuilt before LoadUI so the restored settings have
				' controls to apply to.
				Initialize3DChartUI()
				
				'Back test grid
				InitGrid()
				
				' LoadUI reads the settings stored in the new file, and UpdateUI then refreshes
				' the controls.
				LoadUI()
				UpdateUI()
				
				' Disable all strategies
				ctlStrategySelector.DisableAllStrategies()
				
				' Reload experiment
				If moExperiment.Count > 0 Then ReLoadExperiment(False)
				
			End If
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			' Runs only for exceptions that FilterNativeException accepts; that filter fills
			' sNativeInfo, which is logged after the managed stack trace. Every handler in this
			' class uses the same pattern.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
		
	End Sub
	
	Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click
		Dim sFilename As String
		Dim oIni As CIni
		Dim sNativeInfo As String = String.Empty
		
		Try
			
			SaveFileDialog1.InitialDirectory = modAppUtils.AppPath & "\StrategyMaker\"
			' Starts with an empty name so the user must choose the target file.
			SaveFileDialog1.FileName = ""
			SaveFileDialog1.Filter = "Results files (*.otd)|*.otd"
			SaveFileDialog1.AddExtension = True
			SaveFileDialog1.DefaultExt = ".otd"
			SaveFileDialog1.CheckPathExists = True
			
			SaveFileDialog1.Title = TL("Select the file to save the results to.")
			If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
				sFilename = SaveFileDialog1.FileName
				
				' An existing file is probed as CIni before it is written. A file that fails the
				' probe is left alone. A new file skips the probe.
				If System.IO.File.Exists(sFilename) Then
					Try
						
						oIni = New CIni(sFilename, "Ini")
						
					Catch ex As Exception
						
						' Aborts before SaveUI, so an existing file that cannot be read as CIni is
						' never overwritten.
						MsgBox(TL("The file '%1' cannot be used to save results to (%2).", sFilename, ex.Message), MsgBoxStyle.Exclamation, TL("Invalid file format"))
						Exit Sub
						
					Finally
						
						If oIni IsNot Nothing Then oIni.Dispose()
						
					End Try
				End If
				
				' UI settings are written into the chosen file first, then the experiment is saved
				' there with True. There is no SetPath call, so moExperiment.Path keeps pointing
				' at the loaded file.
				SaveUI(sFilename)
				moExperiment.SaveExperiment(True, sFilename)
				
			End If
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
		
	End Sub
	
	Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
		Dim sNativeInfo As String = String.Empty
		Try
			Dim asBlocksToUncheck As New SortedList(Of String, Boolean)
			Dim sStrategyName As String
			Dim oStrategy As CStrategyMain
			Dim oTree As CVotingTree
			Dim bExecutableStrategy As Boolean
			Dim sStrat As String
			
			' No and Cancel both abort; only Yes resets.
			If MsgBoxResult.Yes <> MsgBox(TL("Do you really want to reset the experiment, and uncheck all blocks?"), MsgBoxStyle.YesNoCancel, TL("Reset Confirmation")) Then
				Exit Sub
			End If
			
			' Template strategy files live under msStrategyRoot as "<combo text>.ots".
			sStrategyName = msStrategyRoot & Me.cmbStrategy.Text & ".ots"
			oStrategy = moStrategyMgr.GetStrategy(sStrategyName)
			
			oTree = oStrategy.GetVotingTree()
			
			' An empty unique ID unchecks every node along the template tree's first-child chain.
			CheckStrategysBlock(oTree, "", False)
			
			ctlStrategySelector.DisableAllStrategies()
			
			' SelectedStrategy also reports through bExecutableStrategy whether the selected
			' strategy is executable, and InitFlowChart takes that flag.
			sStrat = ctlStrategySelector.SelectedStrategy(bExecutableStrategy)
			
			' The first call redraws the selected-strategy view, and the second redraws the
			' template view from the combo's strategy.
			InitFlowChart(False, sStrat, bExecutableStrategy)
			
			'Show current path as current template
			InitFlowChart(True, cmbStrategy.Text, False)
			
			'Reload experiment
			ReLoadExperiment(True)
			
			' Runs after the reload, once the reset has applied to every strategy.
			RemoveUnusedStrategies()
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
	Private Sub ctlStrategySelector_SelectedStrategyChanged() Handles ctlStrategySelector.SelectedStrategyChanged
		Dim sNativeInfo As String = String.Empty
		Try
			Dim sStrategyPath As String
			Dim bExecutableStrategy As Boolean
			
			sStrategyPath = ctlStrategySelector.SelectedStrategy(bExecutableStrategy)
			' An empty path means no strategy is selected, so nothing is redrawn or reloaded.
			If sStrategyPath.Length > 0 Then
				InitFlowChart(False, sStrategyPath, bExecutableStrategy)
				ReLoadExperiment(True)
			End If
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub

	'Called from ctlTemplateFlowChart_ToggleBlock to update the list of selected blocks
	Private Sub AddBlock(ByVal sUniqueID As String, ByVal sType As String, ByVal bChecked As Boolean, ByVal bFromTemplateFlowChart As Boolean)
		' Keeps ctlViewFlowChart.TemplateBlockTypes in step with block toggles. In manual mode, a
		' template toggle is mirrored to the view, and a check in the view enables the selected
		' strategy. In automatic mode, a template toggle is pushed to the view only when the
		' selected strategy is executable. Every path ends with ReLoadExperiment(True).
		Dim lstTemplateBlockTypes As List(Of String)
		Dim bExecutableStrategy As Boolean
		Dim sStratName As String = ctlStrategySelector.SelectedStrategy(bExecutableStrategy)
		
		If chkAutomatic.Checked = False Then
			If bFromTemplateFlowChart = True Then
				' Block was toggled in template block treeview
				UpdateActiveCheckBoxesForViewFlowChart(sType, bChecked, bChecked)
				
			Else
				' Block was toggled in current BB view treeview
				If bChecked = True Then
					' Enable the currently selected strategy since it is not disabled and a block was checked 
					ctlStrategySelector.EnableStrategy(ctlStrategySelector.SelectedStrategy(), True)
				End If
				
			End If
		End If
		
		' Get the current list of selected blocks
		lstTemplateBlockTypes = ctlViewFlowChart.TemplateBlockTypes
		
		' Only a check from the template adds a type. Every other case falls to the removal
		' branch, including a check coming from the view.
		If bChecked = True And bFromTemplateFlowChart = True Then
			' Add to template block selected
			If Not lstTemplateBlockTypes Is Nothing Then
				' Skips duplicates, so each type appears in the list at most once.
				If lstTemplateBlockTypes.Contains(sType) = False Then
					' Add block to list
					lstTemplateBlockTypes.Add(sType)
				End If
				
			Else
				' The control holds Nothing rather than an empty list (see below), so the first
				' added type needs a new list.
				lstTemplateBlockTypes = New List(Of String)
				lstTemplateBlockTypes.Add(sType)
			End If
			
		Else
			' Remove block
			' Ensure the block is not selected in any of the strategies here
			
			If lstTemplateBlockTypes IsNot Nothing AndAlso lstTemplateBlockTypes.Contains(sType) Then
				' Remove block from list
				If BlockTypeCheckedInTemplate(sType) = False Then
					' A type is dropped only when no template base block of that name is still
					' checked. With two base blocks of that name, unchecking one keeps the type
					' listed while the other stays checked.
					lstTemplateBlockTypes.Remove(sType)
				End If
			End If
			
		End If
		
		' An emptied list is stored as Nothing, which is why the add branch must handle a Nothing
		' list.
		If lstTemplateBlockTypes IsNot Nothing AndAlso lstTemplateBlockTypes.Count > 0 Then
			ctlViewFlowChart.TemplateBlockTypes = lstTemplateBlockTypes
		Else
			ctlViewFlowChart.TemplateBlockTypes = Nothing
		End If
		
		If chkAutomatic.Checked = True Then
			If bFromTemplateFlowChart = True Then
				' Only update template block treeview when the current template block treeview is on a
				'checkable strategy.
				If bExecutableStrategy = True Then
					' A non-executable view strategy cannot show template checks, so in automatic
					' mode the toggle is not pushed to it.
					ctlViewFlowChart.CheckBlock(sType, bChecked)
				End If
			End If
			
		End If
		
		' Every toggle, in either mode, reloads the experiment.
		ReLoadExperiment(True)
		
	End Sub
	
	
	' Accepts a block type and searches for the block in the list of blocks and it's checkbox value
	Private Function BlockTypeCheckedInTemplate(ByVal sType As String) As Boolean
		' Returns True if any base block whose name matches sType, ignoring case, is checked. A
		' Nothing collection, or no match, gives False.
		Dim oTree As OTVotingEngine2016.CVotingTree
		If mcolBaseBlocks Is Nothing Then Return False
		For Each oTree In mcolBaseBlocks.Values
			If StrComp(oTree.moBlock.Name, sType, CompareMethod.Text) = 0 Then
				If oTree.moBlock.BlockChecked Then
					Return True
				End If
			End If
		Next
		Return False
	End Function
	
	''' <summary>
	''' Walks only the first child at each level, through maoTree(0), so it follows a single chain
	''' of nodes. An empty ID sets every node on the chain. Otherwise only the first node whose
	''' UniqueID matches exactly sets bCheck, and the walk stops there. With no match, nothing
	''' changes.
	''' </summary>
	Private Sub CheckStrategysBlock(ByVal oTree As CVotingTree, ByVal sUniqueID As String, ByVal bCheck As Boolean)
		If oTree Is Nothing Then Exit Sub
		
		If sUniqueID.Length = 0 Then
			oTree.moBlock.BlockChecked = bCheck
			If Not oTree.maoTree Is Nothing Then
				' An empty child array ends the walk like a Nothing one.
				If oTree.maoTree.Length = 0 Then Exit Sub
				CheckStrategysBlock(oTree.maoTree(0), sUniqueID, bCheck)
			End If
		Else
			' String.Compare here is case-sensitive, unlike the name match in
			' BlockTypeCheckedInTemplate.
			If String.Compare(oTree.moBlock.UniqueID, sUniqueID) = 0 Then
				oTree.moBlock.BlockChecked = bCheck
				Exit Sub
			End If
			If oTree.maoTree IsNot Nothing AndAlso oTree.maoTree.Length > 0 Then CheckStrategysBlock(oTree.maoTree(0), sUniqueID, bCheck)
		End If
		
	End Sub
	
	''' <summary>
	''' Shows the loaded experiment in the UI. For each experiment block, it checks the block in the
	''' template and redraws the template view. Then, for each strategy listed on the block, it
	''' loads the strategy if needed, checks its block by unique ID and enables it in the selector.
	''' Entries whose strategy file is gone are removed from the experiment.
	''' </summary>
	Private Sub DisplayExperiment()
		Dim nBlock As Integer
		Dim oBlock As CBlock
		Dim sStrategy As String
		Dim oStrategy As CStrategyMain
		Dim oTree As CVotingTree
		Dim sStratName As String
		
		For nBlock = 0 To moExperiment.Count - 1
			
			oBlock = moExperiment.Block(nBlock)
			
			sStrategy = msStrategyRoot & cmbStrategy.Text & ".ots"
			oStrategy = moStrategyMgr.GetStrategy(sStrategy)
			oTree = oStrategy.GetVotingTree()
			
			CheckStrategysBlock(oTree, oBlock.sType, True)
			InitFlowChart(True, cmbStrategy.Text, True)
			
			For nStrategy As Integer = 0 To oBlock.asStrategy.Length - 1
				
				sStratName = oBlock.asStrategy(nStrategy)
				
				sStrategy = msStrategyRoot & sStratName & ".ots"
				If FileExists(sStrategy) Then
					' Strategies the manager has not loaded yet are added from their file before
					' GetStrategy is called.
					If moStrategyMgr.StrategyLoaded(sStratName) = False Then
						oStrategy = New CStrategyMain
						moStrategyMgr.AddStrategy(sStrategy)
					End If
					oStrategy = moStrategyMgr.GetStrategy(sStrategy)
					oTree = oStrategy.GetVotingTree()
					
					CheckStrategysBlock(oTree, oBlock.asUniqueID(nStrategy), True)
					ctlStrategySelector.EnableStrategy(sStratName, True)
					
				Else
					'Strategy file has been removed.
					moExperiment.Block(nBlock).RemoveBlock(nStrategy)
					' Stepping the index back makes the next pass revisit this position after the
					' removal.
					nStrategy = nStrategy - 1
				End If
				
				' The For bound was fixed when the loop began, so this test against the current
				' asStrategy length ends the loop. Example: three strategies, the second missing.
				' Index 1 is removed and stepped back to 0; 0 is not 2-1, so the loop goes to
				' index 1, processes it, and exits because 1 = 2-1.
				If nStrategy = oBlock.asStrategy.Length - 1 Then Exit For
			Next
		Next
		
		sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations
		
		lblPermutations.Text = TL("Total Permutations: " & moExperiment.Permutations)
		
		' The estimate counts two seconds per symbol per permutation, then converts to minutes.
		' For example, 100 symbols and 30 permutations give 100*30*2/60 = 100 minutes.
		lblTimeToCompletion.Text = TL("Estimated Time to Complete: " & CStatistics.CompletionTimeMinutesToString((mnNumSymbols * moExperiment.Permutations * 2) / 60))
		
	End Sub
	
	''' <summary>
	''' Called once per optimizer iteration. It builds one statistics row with per-block "Strategy
	''' n"/"Block n" columns and back-test and forward-test figures, then appends the row, saves the
	''' experiment and refreshes the UI.
	''' </summary>
	Public Sub Experiment_Progress(ByVal oStatistics As CStatistics, ByVal nIteration As Long)
		Dim sNativeInfo As String = String.Empty
		Try
			
			Dim oRow As DataRow
			' Starts as Nothing, which & treats as an empty string. With two blocks the result is
			' "S1.ID1; S2.ID2".
			Dim sBlocks As String
			
			oRow = moExperiment.mdtStatistics.NewRow()
			
			'Iteration
			oRow("Iteration") = nIteration
			
			For nBlock As Integer = 0 To moExperiment.Count - 1
				
				sBlocks = sBlocks & moExperiment(nBlock).sCurrentStrategy & "." & moExperiment(nBlock).sCurrentUniqueID
				If nBlock < moExperiment.Count - 1 Then sBlocks = sBlocks & "; "
				
				oRow("Strategy " & nBlock) = moExperiment(nBlock).sCurrentStrategy
				oRow("Block " & nBlock) = moExperiment(nBlock).sCurrentUniqueID
				
			Next
			oRow("Blocks") = sBlocks
			
			'Back Test Statistics
			If moExperiment.SimulationMethod.Length > 0 Then
				
				' With a simulation method, fROI fills the ROI, ROI/WDD and WDD columns, and APR
				' and Prof % are DBNull. Without one, the same fROI goes to APR, net profit goes
				' to Prof %, and the ROI columns are DBNull. For example, fROI 0.2 and drawdown
				' 0.1 give ROI 20, ROI/WDD 2 and WDD 10.
				oRow("BT ROI") = oStatistics.moBTEquityStatistics.fROI * 100
				oRow("BT APR") = System.DBNull.Value
				If oStatistics.moBTEquityStatistics.fMaxDrawDownPercent <> 0 Then
					oRow("BT ROI / WDD") = oStatistics.moBTEquityStatistics.fROI / oStatistics.moBTEquityStatistics.fMaxDrawDownPercent
				Else
					' A zero drawdown would divide by zero, so the ratio is stored as 0.
					oRow("BT ROI / WDD") = 0
				End If
				oRow("BT Prof %") = System.DBNull.Value
				oRow("BT WDD") = oStatistics.moBTEquityStatistics.fMaxDrawDownPercent * 100
				
			Else
				
				oRow("BT APR") = oStatistics.moBTEquityStatistics.fROI * 100
				oRow("BT ROI") = System.DBNull.Value
				oRow("BT ROI / WDD") = System.DBNull.Value
				oRow("BT Prof %") = oStatistics.moBTEquityStatistics.dblNetProfit
				oRow("BT WDD") = System.DBNull.Value
				
			End If
			
			oRow("BT NT") = oStatistics.moBTEquityStatistics.nNumberOfTrades
			
			oRow("BT HR") = oStatistics.moBTEquityStatistics.dblHR * 100
			oRow("BT PPT") = oStatistics.moBTEquityStatistics.fAvgGainPercent * 100
			
			oRow("BT Avg Win") = oStatistics.moBTEquityStatistics.dblAvgWinDollar
			oRow("BT Avg Loss") = oStatistics.moBTEquityStatistics.dblAveLossDollar
			If oStatistics.moBTEquityStatistics.dblAveLossDollar <> 0 Then
				oRow("BT Avg Win / Avg Loss") = oStatistics.moBTEquityStatistics.dblAvgWinDollar / oStatistics.moBTEquityStatistics.dblAveLossDollar
			Else
				' A zero average loss likewise stores 0 instead of dividing.
				oRow("BT Avg Win / Avg Loss") = 0
			End If
			oRow("BT Gain StdDev") = oStatistics.moBTEquityStatistics.fGainStandardDeviation
			' The profit factor columns, and the deviation column below, are filled only when the
			' user is authorized; otherwise they keep the new row's defaults.
			If goSecurity.AuthorizedStrategyWizard3() Then oRow("BT Profit Factor") = oStatistics.moBTEquityStatistics.fProfitFactor
			
			'Forward Test Statistics
			If moExperiment.SimulationMethod.Length > 0 Then
				
				' The forward-test columns follow the same simulation-method split as the
				' back-test ones.
				oRow("FT ROI") = oStatistics.moFTEquityStatistics.fROI * 100
				If oStatistics.moFTEquityStatistics.fMaxDrawDownPercent <> 0 Then
					oRow("FT ROI / WDD") = oStatistics.moFTEquityStatistics.fROI / oStatistics.moFTEquityStatistics.fMaxDrawDownPercent
				Else
					oRow("FT ROI / WDD") = 0
				End If
				oRow("FT APR") = System.DBNull.Value
				oRow("FT Prof %") = System.DBNull.Value
				oRow("FT WDD") = oStatistics.moFTEquityStatistics.fMaxDrawDownPercent * 100
				
			Else
				
				oRow("FT APR") = oStatistics.moFTEquityStatistics.fROI * 100
				oRow("FT ROI") = System.DBNull.Value
				oRow("FT ROI / WDD") = System.DBNull.Value
				oRow("FT Prof %") = oStatistics.moFTEquityStatistics.dblNetProfit
				oRow("FT WDD") = System.DBNull.Value
				
			End If
			
			oRow("FT NT") = oStatistics.moFTEquityStatistics.nNumberOfTrades
			
			oRow("FT HR") = oStatistics.moFTEquityStatistics.dblHR * 100
			oRow("FT PPT") = oStatistics.moFTEquityStatistics.fAvgGainPercent * 100
			
			oRow("FT Avg Win") = oStatistics.moFTEquityStatistics.dblAvgWinDollar
			oRow("FT Avg Loss") = oStatistics.moFTEquityStatistics.dblAveLossDollar
			If oStatistics.moFTEquityStatistics.dblAveLossDollar <> 0 Then
				oRow("FT Avg Win / Avg Loss") = oStatistics.moFTEquityStatistics.dblAvgWinDollar / oStatistics.moFTEquityStatistics.dblAveLossDollar
			Else
				oRow("FT Avg Win / Avg Loss") = 0
			End If
			oRow("FT Gain StdDev") = oStatistics.moFTEquityStatistics.fGainStandardDeviation
			If goSecurity.AuthorizedStrategyWizard3() Then oRow("FT Profit Factor") = oStatistics.moFTEquityStatistics.fProfitFactor
			
			'Deviations
			If moExperiment.SimulationMethod.Length > 0 Then oRow("FT/BT Deviation ROI/WDD") = oStatistics.mfDeviationROIWDD Else oRow("FT/BT Deviation ROI/WDD") = System.DBNull.Value
			' The ROI deviations only make sense when ROI is filled, so they are DBNull otherwise.
			If moExperiment.SimulationMethod.Length > 0 Then oRow("FT/BT Deviation ROI") = oStatistics.mfDeviationROI Else oRow("FT/BT Deviation ROI") = System.DBNull.Value
			
			oRow("FT/BT Deviation PPT") = oStatistics.mfDeviationPPT
			oRow("FT/BT Deviation HR") = oStatistics.mfDeviationHR
			oRow("FT/BT Deviation Avg Win") = oStatistics.mfDeviationAvgWin
			oRow("FT/BT Deviation Avg Win/Avg Loss") = oStatistics.mfDeviationAvgWinAvgLoss
			
			If goSecurity.AuthorizedStrategyWizard3() Then oRow("FT/BT Deviation Profit Factor") = oStatistics.mfDeviationProfitFactor
			
			'Final
			oRow.EndEdit()
			
			'Add to grid
			moExperiment.mdtStatistics.Rows.Add(oRow)
			
			'Save Results
			moExperiment.SaveExperiment(False)
			
			' The experiment is saved after every iteration, so results up to the last completed
			' iteration are on disk.
			UpdateUI()
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			
			' Unlike the other handlers, this one passes False as the final LogError argument.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			
		End Try
		
	End Sub
	
	''' <summary>
	''' Time and iteration count at the moment of initialization; later updates measure rates from
	''' this baseline.
	''' </summary>
	Dim mdtStart As DateTime
	Dim mlStatusNumOptimized As Long
	
	''' <summary>
	''' With bInitialize, only the baseline is recorded. Otherwise it shows the iteration count and
	''' seconds per strategy since the baseline. For the exhaustive optimizer it also shows the time
	''' remaining. Example: baseline 10, now 30, after 5 minutes gives 0.25 minute (15 s) per
	''' strategy. With 100 permutations, 70 left take 17.5 minutes.
	''' </summary>
	Public Sub Experiment_StatusBarUpdate(ByVal nIteration As Long, ByVal bInitialize As Boolean)
		Dim dblRemaining As Double
		Dim dblPerIteration As Double
		Dim sPerIteration_Remaining As String
		Dim sPerIteration_Time As String
		
		If bInitialize = True Then
			mdtStart = Now
			mlStatusNumOptimized = nIteration
		Else
			Dim dtNow As DateTime = Now
			
			' Without progress since the baseline the divisor below would be zero or negative, so
			' the update is skipped.
			If nIteration <= mlStatusNumOptimized Then Exit Sub
			
			sbMainStatus.Panels(0).Text = TL("Strategies searched: " & nIteration)
			sbMainStatus.Panels(2).Text = TL("")
			
			If moExperiment.CalculateStrategyPermutations > 0 Then sbMainStatus.Panels(2).Text = TL("Strategy Permutations: " & moExperiment.Permutations)
			
			dblPerIteration = ((dtNow - mdtStart).TotalSeconds) / (nIteration - mlStatusNumOptimized)
			sPerIteration_Time = TL(CStatistics.CompletionTimeSecondsToString(dblPerIteration) & " per strategy.")
			' Only the exhaustive search has a known total (Permutations), so only it gets a
			' remaining-time estimate.
			If TypeOf moExperiment.Optimizer Is CMakerOptimizerExhaustive Then
				dblRemaining = (moExperiment.Permutations - nIteration) * ((dtNow - mdtStart).TotalMinutes / (nIteration - mlStatusNumOptimized))
				sPerIteration_Remaining = TL(CStatistics.CompletionTimeMinutesToString(dblRemaining) & " remaining. ")
				sbMainStatus.Panels(1).Text = sPerIteration_Remaining & sPerIteration_Time
			Else
				sbMainStatus.Panels(1).Text = sPerIteration_Time
			End If
		End If
	End Sub
	
	Public Sub Experiment_StatusComplete()
		' Brings the form back in front of other windows when the run completes.
		Me.BringToFront()
	End Sub
	
	Private Sub cmdCreateStrategy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateStrategy.Click
		Dim sNativeInfo As String = String.Empty
		Try
			Dim oSelectedRow As System.Data.DataRowView
			
			'Ensure that summary data is updated
			SetExperimentInfo()
			
			' Exactly one selected row is required; zero or several show a message and create
			' nothing.
			If tdbStatistics.SelectedRows.Count = 1 Then
				oSelectedRow = mdvStatistics.Item(tdbStatistics.SelectedRows.Item(0))
				moExperiment.CreateStrategy(moStrategyMgr, oSelectedRow)
			Else
				MsgBox(TL("Select one record to create strategy for!"), MsgBoxStyle.Exclamation, "Strategy Maker")
				Exit Sub
			End If
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
	Private Sub cmdEditSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditSettings.Click
		Dim sNativeInfo As String = String.Empty
		Try
			Dim oForm As frmMakerSettings
			
			oForm = New frmMakerSettings
			' When no strategy is selected, the dialog gets an empty strategy name; the experiment
			' name is the file name without extension.
			oForm.Initialize(mtFastSearchSettings, mbExhaustive, mbPerformanceStats, msSimulationMethod, msOutputFile, mbAutomatic, mbAppendToFile, IIf(cmbStrategy.SelectedItem Is Nothing, "", cmbStrategy.SelectedItem).ToString, System.IO.Path.GetFileNameWithoutExtension(moExperiment.Path))
			
			If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
				' Preferences change only on OK, but the optimizer below is rebuilt from
				' mbExhaustive even after Cancel.
				oForm.GetValues(mtFastSearchSettings, mbExhaustive, mbPerformanceStats, msSimulationMethod, msOutputFile, mbAutomatic, mbAppendToFile)
			End If
			
			If mbExhaustive = True Then
				moExperiment.Optimizer = New CMakerOptimizerExhaustive
			Else
				Dim oIni As CIni
				oIni = New CIni(moExperiment.Path, "Ini")
				' The fast-search optimizer is built from the experiment file's "Ini" section, and
				' the CIni is disposed right after construction.
				moExperiment.Optimizer = New CMakerOptimizerFastSearch(oIni)
				oIni.Dispose()
			End If
			
			oForm.Dispose()
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
	Private Sub cmdConfigureGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfigureGrid.Click
		Dim sNativeInfo As String = String.Empty
		Try
			
			Dim oForm As frmConfigureGrid
			Dim oIni As CIni
			Dim oColumn As C1DisplayColumn
			
			oForm = New frmConfigureGrid
			oForm.Initialize(tdbStatistics, True)
			
			If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
				oIni = New CIni(moExperiment.Path, "Ini")
				
				With tdbStatistics
					For Each oColumn In .Splits(0).DisplayColumns
						' Applies each column's chosen visibility and saves it in the experiment
						' file under "Strategy Maker" as "Column_<name>"; Cancel leaves both the
						' grid and the file unchanged.
						oColumn.Visible = oForm.GetValue(oColumn.Name)
						oIni.SaveData("Strategy Maker", "Column_" & oColumn.Name, oColumn.Visible)
					Next
				End With
				
				oIni.Dispose()
			End If
			
			oForm.Dispose()
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
	Private Sub cmbParam1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbParam1.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty
		Try
			
			' Both the parameter and the output combo redraw the 2D chart from their current
			' selections.
			Update2DChart()
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
	Private Sub cmbOutput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOutput.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty
		Try
			
			Update2DChart()
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
		
	End Sub
End Class
