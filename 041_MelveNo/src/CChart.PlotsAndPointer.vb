' Draws each plot object of the chart according to its plot type, saves the chart's plots back to
' its template, and handles graph selection, crosshair clicks, the data-values window and the
' mouse pointer. PlotPlotObject fetches the voting signals once and then branches by plot type.
' Indicators with heatmap settings are computed over a sweep of one parameter, colored on a
' three-color gradient and drawn row by row, and the original parameter value is then restored.
' SavePlotsToTemplate gathers the distinct prog ids and asks GetNextSubProgID for each plot's sub
' id in turn: the first call for a prog id must initialize, and later calls advance a shared
' counter. Crosshair mouse-ups either consume pending selection flags set elsewhere (such as by
' GraphDeActivate) or cycle the crosshair state, and every pointer change re-arms Win32 mouse
' tracking.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTPatternEngine2016
Imports OTProcess2016
Imports System.Runtime.InteropServices
Imports OTGraphs2016
Imports C1.Win.C1Chart
Imports OTIndi2016


Partial Public Class CChart
    Implements INSChart, IOTGraph, IOTDataNotify, IOTAnalyzeNotify, IOTPicture, IOTGraphManager, IOTGraphNotify, IDisposable


    ''' <summary>
    ''' Plot the content of a single plot object, depending on its plot type.
    ''' </summary>
    Private Sub PlotPlotObject(ByVal oSystemPlot As IOTSystemPlotEx)

        Dim afValues() As Single
        Dim afMaxScale() As Single
        Dim afMinScale() As Single
        Dim afFilter() As Single
        Dim anColors() As Integer
        Dim bFilterFlag As Boolean
        ' Keyed by swept parameter value, kept in ascending order, and each entry holds that run's
        ' per-bar indicator values.
        Dim colHeatmap As SortedList(Of Single, Single())
        Dim fMid As Single
        Dim fMax As Single
        Dim fMin As Single
        Dim fParam As Single
        ' Holds the heatmap parameter's original value so the sweep does not leave the indicator
        ' set to the last swept value.
        Dim vSavedParam As Object
        Dim i As Integer
        Dim nBlue As Integer
        Dim nColor As Integer
        Dim nGreen As Integer
        Dim nIter As Integer
        ' nCount counts successfully computed heatmap rows and nPlotted counts rows drawn so far,
        ' which marks the first and last rows for the scale lines.
        Dim nPlotted As Integer
        Dim nCount As Integer
        Dim nRed As Integer
        Dim colHigh As System.Drawing.Color
        Dim colLow As System.Drawing.Color
        Dim colMiddle As System.Drawing.Color
        Dim colPixel As System.Drawing.Color
        Dim oDPLab As IOTDP
        Dim oDP As CNSDPBase
        Dim oIndicator As CIndicatorBase
        Dim oLib As OTIndi2016.CIndicatorLib
        Dim oPlottable As INSPlottable
        Dim oSignals As CSignalsBase
        ' Starts as Nothing so the disposal check after the Select only acts on a symbol that some
        ' branch actually created.
        Dim oSymbol As INSSymbol = Nothing
        Dim oSystem As CSystemBase
        Dim oStrategy As INSStrategyBlock
        Dim oVotingSignals As INSVotingSignals = Nothing
        Dim sStrategyName As String
        Dim tSettings As TypeAnalyzeSettings

        Try
            ' With no data provider or no records there is nothing to draw, and every branch below
            ' assumes at least one record.
            If moDP Is Nothing Then
                Exit Sub
            End If

            If moDP.NumRec = 0 Then
                Exit Sub
            End If

            ' Voting signals for the best strategy are fetched once, at the chart's periodicity
            ' and compression, for the indicator, filter and stops branches; they stay Nothing
            ' when there is no analyzer.
            If moAnalyze IsNot Nothing Then
                If modUtilityMain.goProfile.FLUsesDSSView Then
                    oVotingSignals = moAnalyze.SignalsPCDSS(modUtilityMain.goVote.BestStrategy, mnPeriodicity, mnCompression)
                Else
                    oVotingSignals = moAnalyze.SignalsPC(modUtilityMain.goVote.BestStrategy, mnPeriodicity, mnCompression)
                End If
            End If

            Select Case oSystemPlot.PlotType

                ' Price and voting plots draw nothing in this routine.
                Case enuPlotType.enuPlotTypePrice

                Case enuPlotType.enuPlotTypeIndicator
                    oIndicator = CType(oSystemPlot.GetChild(), CIndicatorBase)

                    ' A library id of 0 skips the authorization check, and an unauthorized library
                    ' draws nothing.
                    If oIndicator.LibraryID = 0 OrElse modMain.goSecurity.AuthorizedSystem(oIndicator.LibraryID) Then
                        oDP = moDP
                        ' A False result from AdjustDP ends the routine without drawing.
                        If Not oIndicator.AdjustDP(oDP) Then
                            Exit Sub
                        End If

                        oLib = New OTIndi2016.CIndicatorLib

                        ' Heatmap mode needs the heatmap flag, a valid parameter index, a
                        ' non-empty range and a positive increment; if any is missing, the
                        ' indicator is drawn normally instead.
                        If oIndicator.HeatMap AndAlso oIndicator.NumParameters > 0 AndAlso oIndicator.HeatmapParameterIndex >= 0 AndAlso oIndicator.HeatmapParameterIndex < oIndicator.NumParameters AndAlso oIndicator.HeatmapParameterMinimum < oIndicator.HeatmapParameterMaximum AndAlso oIndicator.HeatmapParameterIncrement > 0.0F Then

                            ' Only integer or float parameters can be swept. A heatmap indicator
                            ' whose parameter has another type draws nothing.
                            If oIndicator.ParameterType(oIndicator.HeatmapParameterIndex) = enuParamType.enuParamTypeInteger OrElse oIndicator.ParameterType(oIndicator.HeatmapParameterIndex) = enuParamType.enuParamTypeFloat OrElse oIndicator.ParameterType(oIndicator.HeatmapParameterIndex) = enuParamType.enuParamTypeFloat Then

                                colHeatmap = New SortedList(Of Single, Single())
                                fParam = oIndicator.HeatmapParameterMinimum
                                colHigh = oIndicator.HeatmapHighColor
                                colMiddle = oIndicator.HeatmapMiddleColor
                                colLow = oIndicator.HeatmapLowColor
                                ' The range starts inverted so that the first in-range value sets
                                ' both fMin and fMax.
                                fMin = FLT_CEIL
                                fMax = FLT_FLOOR
                                vSavedParam = oIndicator.ParameterValue(oIndicator.HeatmapParameterIndex)

                                ' calculate the indicator for each parameter value and find the value range
                                Do
                                    ' Sweep example: minimum 10, maximum 20, increment 5 computes
                                    ' rows for 10, 15 and 20. nIter starts at 0, so the cap allows
                                    ' at most 101 passes.
                                    oIndicator.ParameterValue(oIndicator.HeatmapParameterIndex) = fParam

                                    ' Only runs that produce data are counted and stored, so rows
                                    ' can be missing from the heatmap.
                                    If oIndicator.GetEntryFilterData(oDP, oLib, afValues, afFilter, bFilterFlag) Then
                                        For i = 0 To afValues.Length - 1
                                            ' Values at or beyond FLT_FLOOR and FLT_CEIL are
                                            ' excluded from the color range.
                                            If afValues(i) > FLT_FLOOR AndAlso afValues(i) < FLT_CEIL Then
                                                If afValues(i) < fMin Then
                                                    fMin = afValues(i)
                                                End If
                                                If afValues(i) > fMax Then
                                                    fMax = afValues(i)
                                                End If
                                            End If
                                        Next

                                        nCount = nCount + 1
                                        colHeatmap.Add(fParam, afValues)
                                    End If

                                    fParam += oIndicator.HeatmapParameterIncrement
                                    nIter = nIter + 1
                                Loop While fParam <= oIndicator.HeatmapParameterMaximum AndAlso nIter <= 100

                                ' A zero-width range (all values equal or none in range) draws
                                ' nothing, but the saved parameter is still restored below.
                                If fMax > fMin AndAlso colHeatmap.Count > 0 Then
                                    nIter = 0
                                    ' The midpoint splits the gradient: values above it blend from
                                    ' high to middle, and values below it blend from middle to
                                    ' low.
                                    fMid = (fMin + fMax) / 2.0F
                                    fParam = oIndicator.HeatmapParameterMinimum

                                    ' plot one heatmap row for each parameter value
                                    Do
                                        oIndicator.ParameterValue(oIndicator.HeatmapParameterIndex) = fParam

                                        If colHeatmap.ContainsKey(fParam) Then
                                            afValues = colHeatmap(fParam)
                                            ' Sized to the record count. Entries for NaN or
                                            ' infinite values are left at 0.
                                            anColors = New Integer(oDP.NumRec - 1) {}

                                            For i = 0 To afValues.Length - 1
                                                If Not Single.IsNaN(afValues(i)) AndAlso Not Single.IsNegativeInfinity(afValues(i)) AndAlso Not Single.IsPositiveInfinity(afValues(i)) Then
                                                    ' Example with fMin 0, fMax 100, fMid 50: 100 gives
                                                    ' the high color, 75 gives halfway from high to
                                                    ' middle, 50 gives the middle color, and 0 gives the
                                                    ' low color. The clamps keep both weights in 0..1,
                                                    ' so each channel stays between the endpoint colors
                                                    ' and fits CByte.
                                                    nRed = CInt(colHigh.R + (CInt(colMiddle.R) - colHigh.R) * Math.Min(Math.Max(0.0F, fMax - afValues(i)), fMax - fMid) / (fMax - fMid) + (CInt(colLow.R) - colMiddle.R) * Math.Min(fMid - fMin, Math.Max(fMid - afValues(i), 0.0F)) / (fMid - fMin))
                                                    nBlue = CInt(colHigh.B + (CInt(colMiddle.B) - colHigh.B) * Math.Min(Math.Max(0.0F, fMax - afValues(i)), fMax - fMid) / (fMax - fMid) + (CInt(colLow.B) - colMiddle.B) * Math.Min(fMid - fMin, Math.Max(fMid - afValues(i), 0.0F)) / (fMid - fMin))
                                                    nGreen = CInt(colHigh.G + (CInt(colMiddle.G) - colHigh.G) * Math.Min(Math.Max(0.0F, fMax - afValues(i)), fMax - fMid) / (fMax - fMid) + (CInt(colLow.G) - colMiddle.G) * Math.Min(fMid - fMin, Math.Max(fMid - afValues(i), 0.0F)) / (fMid - fMin))

                                                    colPixel = System.Drawing.Color.FromArgb(255, CByte(nRed), CByte(nGreen), CByte(nBlue))
                                                    nColor = colPixel.ToArgb()
                                                    ' The color is stored in the form returned by
                                                    ' CUtility.ReverseColor, not as the raw ARGB value.
                                                    nColor = CUtility.ReverseColor(nColor)
                                                    anColors(i) = nColor
                                                End If
                                            Next

                                            ' Each row receives its parameter value, the sweep
                                            ' bounds, the total row count and the full bar range 0
                                            ' to NumRec-1.
                                            CType(oSystemPlot, CSystemPlotExBase).PlotFullHeatmap(fParam, oIndicator.HeatmapParameterMinimum, oIndicator.HeatmapParameterMaximum, nCount, 0, oDP.NumRec - 1, anColors)

                                            ' The first drawn row supplies the lower scale line.
                                            ' When only one row exists, the same row also supplies
                                            ' the upper one.
                                            If nPlotted = 0 Then
                                                afMinScale = New Single(oDP.NumRec - 1) {}
                                                For i = 0 To oDP.NumRec - 1
                                                    afMinScale(i) = fParam
                                                Next
                                            End If

                                            ' The drawing pass replays every stored key, so the
                                            ' row with nPlotted equal to nCount-1 is the highest
                                            ' stored parameter.
                                            If nPlotted = nCount - 1 Then
                                                afMaxScale = New Single(oDP.NumRec - 1) {}
                                                For i = 0 To oDP.NumRec - 1
                                                    afMaxScale(i) = fParam
                                                Next
                                            End If

                                            nPlotted = nPlotted + 1
                                        End If

                                        fParam += oIndicator.HeatmapParameterIncrement
                                        nIter = nIter + 1
                                    Loop While fParam <= oIndicator.HeatmapParameterMaximum AndAlso nIter <= 100

                                    If nCount > 0 Then
                                        ' Sets the plot's scale to run from the lowest to the
                                        ' highest drawn parameter value at every bar.
                                        CType(oSystemPlot, CSystemPlotExBase).PlotFullScaleAuto(afMinScale, afMaxScale)
                                    End If
                                End If

                                ' Runs whether or not any rows were drawn, so the indicator keeps
                                ' its configured parameter.
                                oIndicator.ParameterValue(oIndicator.HeatmapParameterIndex) = vSavedParam
                                colHeatmap = Nothing
                            End If
                        Else
                            ' The voting signals are passed even when they are Nothing because
                            ' there is no analyzer.
                            oIndicator.Plot(oDP, oLib, CType(oSystemPlot, CSystemPlotExBase), CType(oVotingSignals, CVoteLineBase))
                        End If
                    End If

                Case enuPlotType.enuPlotTypeVoting

                Case enuPlotType.enuPlotTypeSystem
                    oSystem = CType(oSystemPlot.GetChild(), CSystemBase)

                    If oSystem.LibraryID = 0 OrElse modMain.goSecurity.AuthorizedSystem(oSystem.LibraryID) Then
                        ' A fresh signals object is filled by CreatePlot and then drawn as price
                        ' signals on the same plot.
                        oSignals = New OTUtility2016.CSignals
                        oDP = moDP
                        If Not oSystem.AdjustDP(oDP) Then
                            Exit Sub
                        End If

                        oSystem.CreatePlot(oDP, oSignals, New OTIndi2016.CIndicatorLib, CType(oSystemPlot, CSystemPlotExBase))
                        oSystemPlot.PlotPriceSignals(CType(oSignals, IOTSignals))
                    End If

                Case enuPlotType.enuPlotTypeFilter
                    If moAnalyze IsNot Nothing Then
                        oPlottable = CType(oSystemPlot.GetChild(), INSPlottable)
                        oSymbol = New OTProcess2016.CSymbol
                        oSymbol.Initialize(mtSymbolInfo.sSymbol, mtSymbolInfo.sCountry, mtSymbolInfo.sExchange, mtSymbolInfo.nSymbolType, "CChart.PlotPlotObject-Filter")

                        Try
                            ' The strategy comes from the toolbar's current strategy id, and
                            ' nothing is drawn when it is not found.
                            oStrategy = modUtilityMain.goVote.GetStrategyByUniqueId(OTToolbars2016.modMain.goToolBars.TB.StrategiesStrategy)
                            ' The plottable's name must have at least two "__" separators; the
                            ' third part is the strategy name, so "A__B__Trend" gives "Trend". A
                            ' shorter name throws and is logged and rethrown by the outer handler.
                            sStrategyName = Split(oPlottable.Name, "__")(2)

                            If oStrategy IsNot Nothing Then
                                ' tSettings is never assigned in this routine, so its default
                                ' value is passed.
                                oStrategy.Plot(sStrategyName, oPlottable.Name, moDP, mnPeriodicity, mnCompression, 0, moDP.NumRec, oSymbol, oVotingSignals, CType(oSystemPlot, IOTSystemPlot), Nothing, tSettings)
                            End If
                        Finally
                            ' Disposes the symbol even when plotting throws, and clears it so the
                            ' disposal after the Select does not run again.
                            oSymbol.Dispose()
                            oSymbol = Nothing
                        End Try
                    End If

                Case enuPlotType.enuPlotTypePatterns
                    ' With a pattern key, only that pattern is drawn between the stored start and
                    ' break dates. In lab mode, only records after the lab's current date are
                    ' used. Otherwise the full date range is used.
                    If Len(msPatternKey) > 0 Then
                        OTPatternEngine2016.modMain.goPatternMgr.PlotPatterns(modUtilityMain.goWorld.Name, moDP, New OTIndi2016.CIndicatorLib, oSystemPlot, moTemplate.PatternPowerToolbar, mdPatterStartDate, mdPatternBreakDate, msPatterName, msPatternKey)
                    ElseIf modUtilityMain.goGlobals.LabModeBegin Then
                        If modUtilityMain.goGlobals.LabShowPatterns Then
                            ' If OT_Now matches record 99, the copy starts at record 100, so only
                            ' records after the lab date are searched for patterns.
                            oDPLab = moDP.Copy(moDP.FindRecordByDate(modUtilityMain.goGlobals.OT_Now()) + 1)

                            If Not oDPLab Is Nothing AndAlso oDPLab.NumRec > 0 Then
                                OTPatternEngine2016.modMain.goPatternMgr.PlotPatterns(modUtilityMain.goProfile.Name, CType(oDPLab, COTDPBase), New OTIndi2016.CIndicatorLib, oSystemPlot, moTemplate.PatternPowerToolbar, oDPLab.Date(0), oDPLab.Date(oDPLab.NumRec - 1), "", "")
                            End If
                        End If
                    Else
                        OTPatternEngine2016.modMain.goPatternMgr.PlotPatterns(modUtilityMain.goProfile.Name, moDP, New OTIndi2016.CIndicatorLib, oSystemPlot, moTemplate.PatternPowerToolbar, moDP.Date(0), moDP.Date(moDP.NumRec - 1), "", "")
                    End If

                Case enuPlotType.enuPlotTypeStops
                    ' Stops need voting signals, so nothing is drawn when there is no analyzer or
                    ' no signals were found.
                    If oVotingSignals IsNot Nothing Then
                        oSymbol = New OTProcess2016.CSymbol
                        oSymbol.Initialize(mtSymbolInfo.sSymbol, mtSymbolInfo.sCountry, mtSymbolInfo.sExchange, mtSymbolInfo.nSymbolType, "CChart.PlotPlotObject-Stops")

                        Try
                            CType(modUtilityMain.goVote, INSStrategyBlock).Plot(modUtilityMain.goVote.BestStrategy, "Stops", moDP, mnPeriodicity, mnCompression, 0, moDP.NumRec, oSymbol, oVotingSignals, CType(oSystemPlot, IOTSystemPlot), moTemplate.GetDisplaySettings(), tSettings)
                        Finally
                            oSymbol.Dispose()
                            oSymbol = Nothing
                        End Try
                    End If

                Case enuPlotType.enuPlotTypeBroker
                    modUtilityMain.goBrokerManager.DrawIntoBuffers(moDP, CType(oSystemPlot, CSystemPlotBase), msChartID)

            End Select

            ' Covers a symbol left undisposed; the filter and stops branches already dispose
            ' theirs and set them to Nothing.
            If oSymbol IsNot Nothing Then
                oSymbol.Dispose()
            End If

        Catch ex As Exception
            ' Identifies the failing plot in the log before passing the exception to the caller.
            modOTError.Log("PlotPlotObject: " & oSystemPlot.Name & "; " & oSystemPlot.ProgID)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Get the next sub program id of the template plots with the given program id.
    ''' </summary>
    Private Function GetNextSubProgID(ByVal sProgID As String, ByVal bInitialize As Boolean) As Integer

        ' Static, so the position survives between calls and is shared across all prog ids.
        ' Callers pass bInitialize True whenever they start on a new prog id.
        Static nIndex As Integer

        Dim colTemplates As CPlotTemplateCollectionCore
        Dim colSubProgIds As INSCollection
        Dim nKey As Integer
        Dim i As Integer

        If Len(sProgID) < 0 Then
            GetNextSubProgID = -1
        Else
            ' The template's plots are reloaded on every call, so each call sees the template's
            ' current state.
            colTemplates = New CPlotTemplateCollectionCore
            moTemplate.GetPlots(colTemplates)

            colSubProgIds = New OTUtility2016.CNSCollection
            nKey = 0

            For i = 0 To colTemplates.Count - 1
                ' Prog id matching ignores case, and sub ids are collected in template order under
                ' keys 0, 1, 2 and so on.
                If StrComp(sProgID, colTemplates(i).ProgID, CompareMethod.Text) = 0 Then
                    colSubProgIds.Add(nKey, colTemplates(i).SubProgId)
                    nKey = nKey + 1
                End If
            Next

            ' Example: three template plots for one prog id with sub ids 4, 7 and 9. The
            ' initializing call returns 4, the next two return 7 and 9, and any further call
            ' returns -1.
            If bInitialize Then
                nIndex = 0
            Else
                nIndex = nIndex + 1
            End If

            ' Past the end of the list, or with no matching template plots, the result is -1.
            If nIndex < colSubProgIds.Count And nIndex >= 0 Then
                GetNextSubProgID = CInt(colSubProgIds.Item(nIndex))
            Else
                GetNextSubProgID = -1
            End If

            If colTemplates IsNot Nothing Then
                colTemplates.Dispose()
                colTemplates = Nothing
            End If

            If colSubProgIds IsNot Nothing Then
                colSubProgIds.Clear()
                colSubProgIds = Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Save the plots of the chart to its template.
    ''' </summary>
    Public Sub SavePlotsToTemplate()

        Dim sNativeInfo As String = String.Empty
        Dim bAdd As Boolean
        Dim bInitialize As Boolean
        Dim colTemplates As CPlotTemplateCollectionCore
        Dim colProgIds As INSCollection
        Dim i As Integer
        Dim nKey As Integer
        Dim nSubProgId As Integer
        Dim oPlot As OTGraphs2016.CSystemPlot
        Dim sProgID As String
        Dim sListed As String

        Try
            colProgIds = New OTUtility2016.CNSCollection
            colTemplates = New CPlotTemplateCollectionCore
            bInitialize = True
            nKey = 0

            ' collect the distinct program ids
            For Each oPlot In mcolPlots
                sProgID = oPlot.ProgID
                bAdd = True

                If Len(sProgID) = 0 Then
                    bAdd = False
                Else
                    For i = 0 To colProgIds.Count - 1
                        sListed = CStr(colProgIds.Item(i))
                        If StrComp(sProgID, sListed, CompareMethod.Text) = 0 Then
                            bAdd = False
                            Exit For
                        End If
                    Next
                End If

                If bAdd Then
                    colProgIds.Add(nKey, sProgID)
                    nKey = nKey + 1
                End If
            Next

            ' add the plots with a child object
            For i = 0 To colProgIds.Count - 1
                ' Reset for each prog id so its sub ids start again from the first matching
                ' template entry.
                bInitialize = True
                sProgID = CStr(colProgIds.Item(colProgIds.Key(i)))

                For Each oPlot In mcolPlots
                    If oPlot.GetChild() IsNot Nothing AndAlso StrComp(oPlot.ProgID, sProgID, CompareMethod.Text) = 0 Then
                        ' Plots are matched to the template's sub ids in order. Once the sub ids
                        ' run out, the remaining plots of that prog id are not saved.
                        nSubProgId = GetNextSubProgID(sProgID, bInitialize)
                        If nSubProgId >= 0 Then
                            ' Cleared only after a valid sub id. While lookups keep failing, each
                            ' call re-initializes and returns -1 again.
                            bInitialize = False
                            ' The child goes through CChartTemplate.ClonePlottable before it is
                            ' stored with its area, type, prog id and sub id.
                            colTemplates.Add(oPlot.PlotArea, oPlot.PlotType, CType(CChartTemplate.ClonePlottable(CType(oPlot.GetChild(), CPlottableBase), oPlot.ProgID), INSPlottable), oPlot.ProgID, nSubProgId)
                        End If
                    End If
                Next
            Next

            ' add the pattern, stops and broker plots
            For Each oPlot In mcolPlots
                ' Childless pattern, stops and broker plots are saved by plot type alone, because
                ' they have nothing to clone.
                If oPlot.GetChild() Is Nothing And (oPlot.PlotType = enuPlotType.enuPlotTypePatterns Or oPlot.PlotType = enuPlotType.enuPlotTypeStops Or oPlot.PlotType = enuPlotType.enuPlotTypeBroker) Then
                    colTemplates.Add(oPlot.PlotType)
                End If
            Next

            ' The template's plot list is replaced as a whole and then saved.
            moTemplate.SetPlots(colTemplates)
            moTemplate.Save()

            If colTemplates IsNot Nothing Then
                colTemplates.Dispose()
            End If

            If colProgIds IsNot Nothing Then
                colProgIds.Clear()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first CSystemPlot containing the graph, checked in collection order, and Nothing
    ''' when none does. Plots of other types are never matched.
    ''' </summary>
    Private Function FindPlotByGraph(ByVal oGraph As IOTGraph) As IOTSystemPlotEx

        For Each oPlot As IOTSystemPlotEx In mcolPlots
            If TypeOf oPlot Is OTGraphs2016.CSystemPlot AndAlso oPlot.ContainsGraph(oGraph) Then
                Return oPlot
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Passing Nothing clears the active graph without unselecting the previously active one.
    ''' </summary>
    Private Sub GraphActivate(ByVal oGraphActive As IOTGraph)

        moActiveGraph = oGraphActive

        If moActiveGraph IsNot Nothing Then
            moActiveGraph.Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Setting mbWasSelectedGraph makes the next crosshair mouse-up consume the click instead of
    ''' toggling the crosshairs.
    ''' </summary>
    Private Sub GraphDeActivate()

        If moActiveGraph IsNot Nothing Then
            moActiveGraph.Selected = False
            mbWasSelectedGraph = True
            moActiveGraph = Nothing
        End If

        DeSelectGraphs()
        DeSelectPlots()

    End Sub

    ''' <summary>
    ''' In three-state mode the state cycles On, Hold, Off. In two-state mode it switches between On
    ''' and Off, and Hold or any unknown state becomes Off.
    ''' </summary>
    Private Sub ToggleCrosshairsStates()

        If mbEnable3StatesCrosshairs Then
            Select Case mnCrosshairsState
                Case enuCrosshairsStates.enuCrosshairsOn
                    mnCrosshairsState = enuCrosshairsStates.enuCrosshairsHold
                Case enuCrosshairsStates.enuCrosshairsHold
                    mnCrosshairsState = enuCrosshairsStates.enuCrosshairsOff
                Case enuCrosshairsStates.enuCrosshairsOff
                    mnCrosshairsState = enuCrosshairsStates.enuCrosshairsOn
                Case Else
                    mnCrosshairsState = enuCrosshairsStates.enuCrosshairsOff
            End Select
        Else
            Select Case mnCrosshairsState
                Case enuCrosshairsStates.enuCrosshairsOn
                    mnCrosshairsState = enuCrosshairsStates.enuCrosshairsOff
                Case enuCrosshairsStates.enuCrosshairsOff
                    mnCrosshairsState = enuCrosshairsStates.enuCrosshairsOn
                Case Else
                    mnCrosshairsState = enuCrosshairsStates.enuCrosshairsOff
            End Select
        End If

        ' The crosshairs are visible whenever the state's numeric value is positive, and the
        ' process callback is told the result.
        If CInt(mnCrosshairsState) > 0 Then
            mbCrosshairs = True
        Else
            mbCrosshairs = False
        End If

        modUtilityMain.goOTProcessCallback.SetCrosshairVisible(Me, mbCrosshairs)

    End Sub

    ''' <summary>
    ''' A click inside the data-values window moves that window to the optional position, so it no
    ''' longer covers the clicked spot; any other click uses the default position.
    ''' </summary>
    Private Sub SetDataValuesWinPosition(ByVal fX As Single, ByVal fY As Single)

        If IsInDataValuesWindow(fX, fY) Then
            mnUseDataValuesWinPos = mnOptionDataValuesWinPos
        Else
            mnUseDataValuesWinPos = mnDefaultDataValuesWinPos
        End If

    End Sub

    Private Function ProcessCrosshairsMouseUp(ByVal fX As Single, ByVal fY As Single) As Boolean

        Dim bWasCrosshairs As Boolean

        ' When crosshairs are off and disabled in the ini options, the click is ignored and the
        ' caller is told nothing changed.
        If Not mbCrosshairs AndAlso modUtilityMain.goGlobals.goIni.LoadData("Options", "CrossHairsDisabled", False) Then
            Return False
        End If

        bWasCrosshairs = mbCrosshairs

        SetDirty("CrossHair click")

        ' A click that follows a plot or graph selection, a delete or a right-click only clears
        ' those flags, hides the crosshairs and puts the data window back at the top left.
        If mbWasSelectedPlot Or mbWasSelectedGraph Or mbWasDeleteGraph Or mbWasRightClicked Then
            mbWasSelectedPlot = False
            mbWasSelectedGraph = False
            mbWasDeleteGraph = False
            mbWasRightClicked = False
            mbCrosshairs = False
            modUtilityMain.goOTProcessCallback.SetCrosshairVisible(Me, mbCrosshairs)
            mnUseDataValuesWinPos = enuDataValuesWinPos.enuTopLeftWin
            mnCrosshairsState = enuCrosshairsStates.enuCrosshairsOff
        Else
            ' The window position is chosen from the click point before the state toggles.
            SetDataValuesWinPosition(fX, fY)
            ToggleCrosshairsStates()
        End If

        ' In Hold the crosshair stays where it was, and in every other state it moves to the
        ' click.
        If mnCrosshairsState <> enuCrosshairsStates.enuCrosshairsHold Then
            mfCrosshairsX = fX
            mfCrosshairsY = fY
        End If

        moPicture.SetCrossHairs(mbCrosshairs, CInt(mfCrosshairsX))

        ' True only when the click changed crosshair visibility.
        Return Not (bWasCrosshairs = mbCrosshairs)

    End Function

    ''' <summary>
    ''' Hit-tests the data-values box drawn at the top left of the first scale area. It is false
    ''' when there is no text to show or when the box would not fit in the area.
    ''' </summary>
    Private Function IsInDataValuesWindow(ByVal fX As Single, ByVal fY As Single) As Boolean

        Dim fHeight As Single
        Dim fLeft As Single
        Dim fTop As Single
        Dim fRight As Single
        Dim fBottom As Single
        Dim fTextHeight As Single
        Dim fTextWidth As Single
        Dim bResult As Boolean
        Dim nLabelWidth As Integer

        fTextWidth = GetTextWidthDataWindow(moDP.NumRec, moDP.ArrDate(), True)

        If fTextWidth = 0.0F Then
            bResult = False
        Else
            ' The box width is the "Volume" label width plus 11, plus the widest value text. The
            ' height is 8 text lines, or 10 in debug, plus 2.
            nLabelWidth = CInt(moPicture.TextWidth("Volume")) + 11
            fTextHeight = moPicture.TextHeight("Open")
            fHeight = fTextHeight * modUtility.TIIf(DrasaDex.modMain.gbDebug Or mbDebug, 10, 8) + 2.0F

            If nLabelWidth + fTextWidth > matScales(1).tDevScale.fWidth Then
                bResult = False
            ElseIf fHeight > Math.Abs(matScales(1).tDevScale.fHeight) Then
                bResult = False
            Else
                ' The left edge extends past the origin by the left margin, converted to units by
                ' the one-pixel size.
                fLeft = matScales(1).tDevScale.fOriginX - mfLeftMargin * mfOnePixelSizeX
                fTop = matScales(1).tDevScale.fOriginY + matScales(1).tDevScale.fHeight + mfOnePixelSizeY
                fRight = fLeft + nLabelWidth + fTextWidth
                fBottom = fTop + fHeight

                If fX >= fLeft And fX <= fRight And (fY >= fTop And fY <= fBottom) Then
                    bResult = True
                Else
                    bResult = False
                End If
            End If
        End If

        Return bResult

    End Function

    Private Sub SetMousePointer(ByVal nMousePtr As enuMousePointers)

        ' Only a real change updates the shared pointer and re-arms mouse tracking, so repeated
        ' moves over the same area cost nothing.
        If DrasaDex.modMain.goMouse.DefaultMousePointer <> nMousePtr Then
            DrasaDex.modMain.goMouse.DefaultMousePointer = nMousePtr
            TrackMouse(True)
        End If

    End Sub

    Private Sub SetWEMousePointer()
        SetMousePointer(enuMousePointers.enuSizeWE)
    End Sub

    Private Sub SetNSMousePointer()
        SetMousePointer(enuMousePointers.enuSizeNS)
    End Sub

    Private Sub SetDefaultMousePointer()
        SetMousePointer(enuMousePointers.enuDefault)
    End Sub

    ''' <summary>
    ''' Pointer checks run in priority order: dates area (except in scroll or zoom mode), margin
    ''' sizing, price scale (unless the event was handled), pane sizing, then default. While a known
    ''' button is held, the pointer is left as it is.
    ''' </summary>
    Private Sub UpdateMousePointer(ByVal nButton As enuMouseButtons, ByVal bEventHandled As Boolean, ByVal fX As Single, ByVal fY As Single)

        ' In disabled mode the pointer is never changed.
        If modUtilityMain.goGlobals.Mode = enuMode.enuModeDisabled Then
            Exit Sub
        End If

        Select Case nButton
            Case enuMouseButtons.enuNoButton
                If IsInDatesArea(fX, fY) And Not (modUtilityMain.goGlobals.Mode = enuMode.enuModeScroll) And Not (modUtilityMain.goGlobals.Mode = enuMode.enuModeZoom) Then
                    SetWEMousePointer()
                ElseIf DetermineMarginToSize(True, AreaFromPoint(fX, fY), fX, fY) Then
                    SetWEMousePointer()
                ElseIf IsInPriceScaleArea(fX, fY) And Not bEventHandled Then
                    SetNSMousePointer()
                ElseIf DeterminePanesToSize(True, AreaFromPoint(fX, fY), fX, fY) Then
                    SetNSMousePointer()
                Else
                    SetDefaultMousePointer()
                End If

            Case enuMouseButtons.enuLeftButton

            Case enuMouseButtons.enuRightButton

            Case enuMouseButtons.enuMiddleButton

            Case Else
                SetDefaultMousePointer()
        End Select

    End Sub

    ''' <summary>
    ''' Does nothing unless the picture exists and reports API use.
    ''' </summary>
    Private Sub TrackMouse(ByVal bSetTracking As Boolean)

        Dim nFlags As Integer
        Dim nResult As Integer
        Dim tTME As modDLLs.tTRACKMOUSEEVENT

        If moPicture Is Nothing Then
            Exit Sub
        End If

        If Not moPicture.API Then
            Exit Sub
        End If

        ' query the current tracking state
        tTME.cbSize = Len(tTME)
        tTME.hWnd = moPicture.hWnd
        tTME.dwFlags = &H40000000
        nResult = modDLLs.TrackMouseEvent(tTME)

        ' Only when the query succeeds and the reported flags disagree with the requested state is
        ' tracking changed. The reported value 2 is taken to mean tracking is already on.
        If nResult <> 0 AndAlso ((bSetTracking And Not (tTME.dwFlags = 2)) Or (Not bSetTracking And tTME.dwFlags = 2)) Then
            ' Setting passes 2, and clearing passes the same value with the high bit set.
            nFlags = modUtility.TIIf(bSetTracking, 2, &H80000002)
            tTME.cbSize = Len(tTME)
            tTME.hWnd = moPicture.hWnd
            tTME.dwFlags = nFlags
            nResult = modDLLs.TrackMouseEvent(tTME)
        End If

    End Sub


End Class
