Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTProcess2016
Imports OTPatternEngine2016
Imports OTVotingEngine2016
Imports OTReportingEngine2016
Imports C1.Win.C1Chart
Imports OTToolbars2016
Imports OTUIControls2016
Imports OTEditor2016
Imports OTLoadSave2016

Partial Public Class CChart
	Implements INSChart
	Implements IOTGraph
	Implements IOTDataNotify
	Implements IOTAnalyzeNotify
	Implements IOTPicture
	Implements IOTGraphManager
	Implements IOTGraphNotify
	Implements IDisposable

#Region "Private Methods"
	Private Sub UpdateTemplateWithPaneHeights(ByVal bSave As Boolean)
		Dim afPaneHeights(15) As Single
		Dim lArea As Integer

		'Get the new full plot heights that include the full plots and the indicators.
		For lArea = 0 To 15
			' Panes 0 through 15 read plot-info entries 17 through 32.
			If matPlotInfo(17 + lArea).bVisible Then
				afPaneHeights(lArea) = matPlotInfo(17 + lArea).fHeightPercent
			Else
				' A hidden pane gets an equal share of 1 / (number of full plots + 5); with 3
				' full plots each hidden pane stores 0.125.
				afPaneHeights(lArea) = 1 / (mnNumFullPlots + 5)
			End If
		Next lArea

		'update the tempalte's pane height array and save it if necessary.
		If goGlobals.Mode <> enuMode.Compare Then
			' In Compare mode the template heights are left unchanged, but the save below
			' still runs if the template was already dirty.
			moTemplate.SetPaneHeights(matPlotInfo(1).fHeightPercent, matPlotInfo(3).fHeightPercent, 16, afPaneHeights)
		End If
		' Saving happens only when requested and the template has changes.
		If bSave And moTemplate.Dirty Then SaveTemplate(True)
	End Sub

	Private Sub ProcessMouseDownInSignalsArea(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks)

	End Sub

	Private Sub ResetFlagsMouseDown()
		mbMouseDown = False
		mbHasFocus = False
		mbSizingPanes = False
		' While a new graph is being placed, drag state survives the reset so the placement
		' drag can continue.
		If Not mbAddNewGraphStart Then
			mbMouseDragging = False
			mnChartAreaDragStart = enuChartArea.enuChartAreaZMin
		End If
	End Sub

	Private Sub SaveMousePositions(ByVal fX As Single, ByVal fY As Single)
		mfCrosshairsX = fX
		mfCrosshairsY = fY
		mfMouseX = fX
		mfMouseY = fY
		mfMouseDownX = fX
		mfMouseDownY = fY
	End Sub

	Private Sub DeSelectPlots()
		Dim oTmpPlot As IOTSystemPlotEx
		For Each oTmpPlot In mcolPlots
			oTmpPlot.Selected = False
		Next oTmpPlot
	End Sub

	Private Sub DeSelectGraphs()
		Dim oTmpGraph As IOTGraph
		For Each oTmpGraph In mcolGraphs
			oTmpGraph.Selected = False
		Next oTmpGraph
	End Sub

	Private Function IsLeftMouseDown(ByVal nButton As enuMouseButtons) As Boolean
		IsLeftMouseDown = (nButton = enuMouseButtons.enuLeftButton)
	End Function

	Private Function IsMouseClickSystemButtons(ByVal nChartArea As enuChartArea) As Boolean
		If (nChartArea = enuChartArea.enuChartAreaControlsClose Or nChartArea = enuChartArea.enuChartAreaControlsMaximize Or nChartArea = enuChartArea.enuChartAreaControlsMinimize Or nChartArea = enuChartArea.enuChartAreaControlsRestore) Then
			IsMouseClickSystemButtons = True
		End If
	End Function

	Private Sub GetTBOPriceRecord(ByVal nChartArea As enuChartArea, ByRef tgScale As tScale, ByRef fTBO As Single, ByRef fPrice As Single)
		' With no records, the output values are left as passed in.
		If moDP.NumRec > 0 Then
			CUtility.ScaleCoordinates(tgScale, False, matScales(nChartArea).tUserScale, mbLogScale, mfMouseX, mfMouseY, fTBO, fPrice)

			' A click outside the loaded date range deactivates the active graph, except for
			' chart pattern, threshold and basic line graphs, which may extend past the data.
			If fTBO < moDP.TBO(0) Or fTBO > moDP.TBO(moDP.NumRec - 1) Then
				If Not moActiveGraph Is Nothing Then
					If moActiveGraph.Type = enuGraphType.enuGraphTypeChartPatternEx Then
						Exit Sub
					ElseIf moActiveGraph.Type = enuGraphType.enuGraphTypeThresholdEx Then
						Exit Sub
					ElseIf moActiveGraph.Type = enuGraphType.enuGraphTypeBasicLine Then
						Exit Sub
					End If
				End If

				GraphDeActivate()
				mbDirtyGraphs = True
			End If
		End If
	End Sub

	''' <summary>
	''' Returns False when no plot is selected, including when the collection is empty.
	''' </summary>
	Private Function IsPlotSelected() As Boolean
		Dim oSystemPlot As IOTSystemPlotEx

		For Each oSystemPlot In mcolPlots
			If oSystemPlot.Selected Then
				Return True
			End If
		Next oSystemPlot
	End Function

	Private Function HandleDeleteGraph(ByVal nChartArea As enuChartArea, ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByRef tgScale As tScale) As Boolean

		If Not IsDeleteGraph() Then
			HandleDeleteGraph = False
			Exit Function
		End If

		'Select a graph if none is selected.
		Dim bGraphIsSelected As Boolean = False
		If moActiveGraph Is Nothing Then
			bGraphIsSelected = Me.HandleSelectGraph(nChartArea, nButton, nShift, fX, fY, tgScale)
		End If

		'Exit function if no graph is selected,
		If moActiveGraph Is Nothing Then
			' No graph is deleted unless a valid graph is active.
			Return False
		ElseIf Not Me.IsValidGraph(moActiveGraph) Then
			Return False
		Else
			bGraphIsSelected = True
		End If

		'Make sure the graph knows where the mouse was clicked.
		mlGraphScale = moActiveGraph.GraphScale

		' When the active graph does not accept the click, selection is redone, and
		' DeleteGraph then acts on whatever graph is active after that.
		If Not moActiveGraph.MouseDown(nButton, nShift, fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight) Then
			bGraphIsSelected = Me.HandleSelectGraph(nChartArea, nButton, nShift, fX, fY, tgScale)
		End If

		Me.DeleteGraph()
		Return bGraphIsSelected
	End Function

	Private Function IsGraphSelectableInArea(ByVal nChartArea As enuChartArea) As Boolean
		Select Case nChartArea
			Case enuChartArea.enuChartAreaPrice, enuChartArea.enuChartAreaVolume, enuChartArea.enuChartAreaFullPlot1, enuChartArea.enuChartAreaFullPlot2, enuChartArea.enuChartAreaFullPlot3, enuChartArea.enuChartAreaFullPlot4, enuChartArea.enuChartAreaFullPlot5, enuChartArea.enuChartAreaFullPlot6, enuChartArea.enuChartAreaFullPlot7, enuChartArea.enuChartAreaFullPlot8, enuChartArea.enuChartAreaFullPlot9, enuChartArea.enuChartAreaFullPlot10, enuChartArea.enuChartAreaFullPlot11, enuChartArea.enuChartAreaFullPlot12, enuChartArea.enuChartAreaFullPlot13, enuChartArea.enuChartAreaFullPlot14, enuChartArea.enuChartAreaFullPlot15, enuChartArea.enuChartAreaFullPlot16
				Return True
		End Select
	End Function

	Private Function HandleSelectGraph(ByVal nChartArea As enuChartArea, ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByRef tgScale As tScale) As Boolean
		Dim sNativeStack As String = String.Empty
		Try
			Dim bGraphIsSelected As Boolean = False

			'If we are clicking on a y-axis, bypass this call.
			'Changed to y-scales other than left due to PR-19155 
			If nChartArea = OTUtility2016.modUtility.TIIf(mbScaleAtLeft, 52, 2) Then
				HandleSelectGraph = False
				Exit Function
			End If

			'De-activate active graph, if any.
			If Not moActiveGraph Is Nothing Then
				' Because any active graph is deactivated first, True is returned even when no
				' graph is hit.
				GraphDeActivate()
				bGraphIsSelected = True
			End If

			'Check for a graph in the area of the mouse click.
			Dim oGraph As IOTGraph
			For Each oGraph In mcolGraphs
				' News markers are never picked here, and the first graph in collection order
				' that accepts the click wins.
				If oGraph.Type <> enuGraphType.enuGraphTypeNewsMarker Then
					If Me.IsValidGraph(oGraph) Then
						mlGraphScale = oGraph.GraphScale
						'i.e. If We are over Price or Volume Scale then do Not Check Graph If it 'hit'
						If Me.IsGraphSelectableInArea(nChartArea) Then
							'this check for the mouse
							If oGraph.MouseDown(nButton, nShift, fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight) Then
								'Call GraphActivate with the oGraph and not the moActiveGraph;  no need
								'to get it again just because deactivation and reactivation destroys
								'and creates it.
								GraphActivate(oGraph)
								bGraphIsSelected = True
								Exit For
							End If
						End If
					End If
				End If
			Next oGraph

			' If an exception is logged, the function returns False.
			HandleSelectGraph = bGraphIsSelected
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		End Try
	End Function

	Private Function HandleNewGraph(ByVal nChartArea As enuChartArea, ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByRef tgScale As tScale) As Boolean
		Dim bGraphIsSelected As Boolean = False

		'If no active graph, exit function,
		If moActiveGraph Is Nothing Then
			HandleNewGraph = False
			Exit Function

			'If active graph is not valid, exit function,
		ElseIf Not Me.IsValidGraph(moActiveGraph) Then
			HandleNewGraph = False
			Exit Function

			'If mouse button is not left, exit function,
		ElseIf Not Me.IsLeftMouseDown(nButton) Then
			HandleNewGraph = False
			Exit Function

			'If graph already exists in graph collection, exit the function,
		ElseIf mcolGraphs.Contains(moActiveGraph) Then
			' A graph already in the collection is not new, so it is left to the selection and
			' drag handlers.
			HandleNewGraph = False
			Exit Function

			'If you're dragging a graph over a full plot and there are
			'other full plots in connecting chart zones, don't create
			'a new graph, (meaning let the coupling code take place.)
		ElseIf nChartArea >= enuChartArea.enuChartAreaFullPlot1 And nChartArea <= enuChartArea.enuChartAreaFullPlot16 Then
			' Over a full plot that shares its zone with other full plots, no graph is
			' created, leaving the click to the coupling code.
			If IsMultiPlotsInChartArea(nChartArea) Then
				HandleNewGraph = False
				Exit Function
			End If
		End If

		'Change the active graph's scale if the user is over the price or volume
		'chart area,
		If nChartArea = enuChartArea.enuChartAreaPrice Or nChartArea = enuChartArea.enuChartAreaVolume Or (nChartArea >= enuChartArea.enuChartAreaFullPlot1 And nChartArea <= enuChartArea.enuChartAreaFullPlot16) Then
			moActiveGraph.GraphScale = nChartArea

			'If the user is dropping the graph outside any chart area, then
			'delete the graph.
		Else
			'Terminate the active graph and deactivate the graph.
			moActiveGraph.Terminate()
			GraphDeActivate()
			HandleNewGraph = True
			Exit Function
		End If

		mlGraphScale = moActiveGraph.GraphScale()
		If moActiveGraph.MouseDown(nButton, nShift, fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight) Then
			bGraphIsSelected = True
			'Initialize the drag chart area.
			mnChartAreaDragStart = nChartArea
			' This flag keeps the drag state alive through ResetFlagsMouseDown until placement
			' ends.
			mbAddNewGraphStart = True
		End If

		HandleNewGraph = bGraphIsSelected
	End Function

	Private Function HandleSelectPlot(ByVal nChartArea As enuChartArea, ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByRef tgScale As tScale) As Boolean
		Dim sNativeStack As String = String.Empty
		Try
			Dim oSystemPlot As IOTSystemPlotEx
			Dim bPlotIsSelected As Boolean

			'Actions based on which chartarea the mouse was clicked:
			'If we are clicking on a y-axis, bypass this call.
			'Changed to y-scales other than left due to PR-19155 
			If nChartArea = OTUtility2016.modUtility.TIIf(mbScaleAtLeft, 52, 2) Then
				HandleSelectPlot = False
				Exit Function
			End If

			'Check for a plot in the area of the mouse click.
			bPlotIsSelected = False
			For Each oSystemPlot In mcolPlots
				' Reference plots are never selectable, and only plots assigned to the clicked
				' area are tested.
				If oSystemPlot.PlotType <> enuPlotType.enuPlotTypeReference Then
					If oSystemPlot.PlotArea = nChartArea Then
						If oSystemPlot.MouseHandled(fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight) Then
							' Other plots keep their Selected state; DeSelectPlots must be
							' called first to get a single selection.
							oSystemPlot.Selected = True
							bPlotIsSelected = True
							Exit For
						End If
					End If
				End If
			Next oSystemPlot

			HandleSelectPlot = bPlotIsSelected
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		End Try
	End Function

	Private Function IsInDatesArea(ByVal fX As Single, ByVal fY As Single) As Boolean
		If WithinArea(enuChartArea.enuChartAreaDates, fX, fY, True) Then
			IsInDatesArea = True
		Else
			IsInDatesArea = False
		End If

		Exit Function
	End Function

	Private Function IsInPriceScaleArea(ByVal fX As Single, ByVal fY As Single) As Boolean
		If WithinArea(enuChartArea.enuChartAreaPriceScale, fX, fY, True) Then
			IsInPriceScaleArea = True
		Else
			IsInPriceScaleArea = False
		End If

		Exit Function
	End Function

	Private Sub ProcessCrossHairsMouseMove(ByVal fX As Single, ByVal fY As Single)
		' In hold state the crosshair position is frozen and only the display below is
		' refreshed.
		If mnCrosshairsState <> enuCrosshairsStates.enuCrosshairsHold Then
			mfCrosshairsX = fX
			mfCrosshairsY = fY

			' Y is kept at least one pixel past the end of area 1's device scale.
			If mfCrosshairsY < matScales(1).tDevScale.fOriginY + matScales(1).tDevScale.fHeight Then
				mfCrosshairsY = matScales(1).tDevScale.fOriginY + matScales(1).tDevScale.fHeight + mfOnePixelSizeY
			End If
		End If

		If mbCrosshairs Then
			If goGlobals.LabModeBegin Then
				'If within Price or Volume Areas (not out of bounds)
				If WithinArea(enuChartArea.enuChartAreaPrice, fX, fY, False) Or WithinArea(enuChartArea.enuChartAreaVolume, fX, fY, False) Then
					moPicture.SetCrossHairs(True, mfCrosshairsX)
				Else
					moPicture.SetCrossHairs(False, mfCrosshairsX)
				End If
			Else
				' The previous position is kept so a refresh happens only when the data values
				' window actually moves.
				Dim nUseDataValuesWinPos As enuDataValuesWinPos = mnUseDataValuesWinPos
				Call Me.SetDataValuesWinPosition(fX, fY)

				'As the position of the data values window changes, the chart must
				'be refreshed to keep the display clean.
				If nUseDataValuesWinPos <> mnUseDataValuesWinPos Then
					Call moPicture.Refresh()
				End If

				If Me.IsInPriceScaleArea(mfCrosshairsX, mfCrosshairsY) Then
					Call moPicture.SetCrossHairs(False, mfCrosshairsX)
				Else
					Call moPicture.SetCrossHairs(True, mfCrosshairsX)
				End If
			End If

			'Display the date and price of the cross hairs if the
			'cross hairs are within the date's or price's boundaries.
			Dim fPrice As Single
			Dim fTBO As Single
			Dim lIndex As Integer

			Call Me.GetCurrentRecordHighlightedTBO(mbLogScale, mfCrosshairsX, mfCrosshairsY, lIndex, fTBO, fPrice)

			' The index is range-checked before reading the date, since the crosshair can sit
			' beyond the loaded records.
			If lIndex >= 0 AndAlso lIndex < moDP.NumRec Then
				Dim dt As System.DateTime = moDP.Date(lIndex)
				Call OTUtility2016.modUtilityMain.goOTProcessCallback.SetDataValuesWindow(Me, dt)

				If goSecurity.AuthorizedTradeScope2() AndAlso moTemplate.TradeScopePlotHistorical Then
					Me.DrawTradeScope(moTemplate.TradeScope, moTemplate.SymbolTradeScope, moTemplate.TradeScopeLowColor, moTemplate.TradeScopeMiddleColor, moTemplate.TradeScopeHighColor, moTemplate.TradeScopeLowColorValue, moTemplate.TradeScopeMiddleColorValue, moTemplate.TradeScopeHighColorValue, lIndex)
				End If
			End If
		End If
	End Sub

	Private Function GetScaleUnderMousePointer(ByVal fX As Single, ByVal fY As Single) As tScale
		' While the button is held, the scale of the area where the click started is used, so
		' a drag keeps one scale even after the pointer leaves that area.
		If mbMouseDown Then
			ValidateCoordinates(mnMouseClickArea, fX, fY)
			GetScaleUnderMousePointer = matScales(mnMouseClickArea).tDevScale
		Else
			Dim nArea As enuChartArea
			nArea = AreaFromPoint(fX, fY)
			ValidateCoordinates(nArea, fX, fY)
			GetScaleUnderMousePointer = matScales(nArea).tDevScale
		End If
	End Function

	Private Sub MovePlot(ByVal oSystemPlot As IOTSystemPlotEx, ByVal nChartArea As enuChartArea)
		Dim bPlotIsSelected As Boolean

		'If no change in chartarea exists then exit function.
		If oSystemPlot.PlotArea = nChartArea Then Exit Sub

		'Lines cannot be moved.
		If oSystemPlot.PlotType = enuPlotType.enuPlotTypeLine Then Exit Sub

		' Line, reference and polyline plots stay in their current area.
		If oSystemPlot.PlotType = enuPlotType.enuPlotTypeReference Then Exit Sub

		If oSystemPlot.PlotType = enuPlotType.enuPlotTypePolyline Then Exit Sub

		'Only allow full plots, the price area, and the volume area
		'to receive a plot.
		If (nChartArea >= enuChartArea.enuChartAreaFullPlot1 And nChartArea <= enuChartArea.enuChartAreaFullPlot16) Or nChartArea = enuChartArea.enuChartAreaPrice Or nChartArea = enuChartArea.enuChartAreaVolume Then
			'Don't allow any more plots to be placed on full plots
			'if a graph already exists on any full plot in the same
			'chart zone.
			If IsGraphInChartArea(nChartArea) Then
				' If a graph already exists in the target zone, the move goes ahead only when
				' ProcessAddPlotWhenGraphExists allows it.
				If Not ProcessAddPlotWhenGraphExists(nChartArea) Then Exit Sub
			End If
		Else
			Exit Sub
		End If

		' Selection is captured before Terminate and restored after PlotPlotObject, so a moved
		' plot keeps its selected state.
		bPlotIsSelected = oSystemPlot.Selected
		'de-allocate the system plot.
		oSystemPlot.Terminate(True)

		' The old area must be released before PlotArea is reassigned below, because this call
		' reads the plot's current area.
		Call IOTPicture_ReleasePlotArea(oSystemPlot.PlotArea)

		' Only full-plot targets get their plot count raised; moves into price or volume
		' change no count.
		If (nChartArea >= enuChartArea.enuChartAreaFullPlot1 And nChartArea <= enuChartArea.enuChartAreaFullPlot16) Then
			matPlotInfo(nChartArea).nNumPlots = matPlotInfo(nChartArea).nNumPlots + 1
		End If

		oSystemPlot.PlotArea = nChartArea
		SetDirty("ToggleChartArea")

		PlotPlotObject(oSystemPlot)
		oSystemPlot.Selected = bPlotIsSelected

		' Panes are re-sorted and resized before the heights are written, so the template
		' receives the post-move layout and is saved.
		PanesResort()
		FixFullPlotSize(mfTotalUsableHeight)

		SavePlotsToTemplate()
		UpdateTemplateWithPaneHeights(True)
	End Sub

	''' <summary>
	''' Plots the specific pattern used in the current chart
	''' </summary>
	''' <remarks></remarks>
	Public Sub PlotSpecificPattern(ByVal dPatterStartDate As Date, ByVal dPatternBreakDate As Date, ByVal sPatterName As String, ByVal sPatternKey As String)
		Dim sNativeStack As String = String.Empty
		Try
			' The pattern's dates, name and key are only stored here; this method triggers no
			' redraw.
			mdPatterStartDate = dPatterStartDate
			mdPatternBreakDate = dPatternBreakDate
			msPatterName = sPatterName
			msPatternKey = sPatternKey
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
		End Try
	End Sub
#End Region

End Class
