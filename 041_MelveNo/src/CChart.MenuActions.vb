Option Explicit On

Imports DrasaDex
Imports OTGraphs2016
Imports OTVotingEngine2016

' What the items of the chart's right-click menu (CreateChartMenus) do: the chart's host opens the menu on a
' right-click (INSChartMenuEvents.RightClick) and hands each item clicked on here as (parent id, id).
Partial Public Class CChart

  Public Sub ChartMenuClick(ByVal sParentId As String, ByVal sId As String)
    Select Case sParentId
      Case "mnuAddIndicator", "mnuAddHeatmap"
        AddPlottable(CStr(gcolAllIndicators(sId)), enuPlotType.enuPlotTypeIndicator, sParentId = "mnuAddHeatmap")
        Exit Sub
      Case "mnuAddSystem"
        For Each sName As String In gcolAllSystemObjects.Keys
          If gcolAllSystemObjects(sName).ShortName = sId Then AddPlottable(CStr(gcolAllSystems(sName)), enuPlotType.enuPlotTypeSystem, False)
        Next
        Exit Sub
    End Select
    If sParentId.StartsWith("mnuTemplateApply") Then
      Template = goChartTemplateMgr.GetTemplate(sId, False)
      Exit Sub
    End If
    Select Case sId
      Case "mnuOptionContract" : PlotOPtionContract()
      Case "mnuOptionTradePlan" : PlotOptionTradePlan()
      Case "mnuTradeScope" : EditTradeScope()
      Case "mnuPrint" : moPicture.PrintChart(True)
      Case "mnuReloadData" : moPicture.ReLoad()
      Case "mnuDeleteGraph" : DeleteGraph()
      Case "mnuDeleteAllAnnotations" : DeleteAllGraphs()
      Case "mnuGraphProperties" : If moActiveGraph IsNot Nothing AndAlso moActiveGraph.DoSettings(moPicture) Then SetDirty("GraphProperties") : Draw()
      Case "mnuSetAsAlertLine" : moActiveGraph.SetProperties(enuOTGraphPropertyTypes.enuAlertLine, Not CBool(moActiveGraph.GetProperties(enuOTGraphPropertyTypes.enuAlertLine)))
      Case "mnuAlert" : AddGraph(New CDrawAlert)
      Case "mnuAddAlert" : AddAlert()
      Case "mnuSupport" : AddTrendline(enuGraphType.enuGraphTypeSupport)
      Case "mnuSegment" : AddTrendline(enuGraphType.enuGraphTypeSegment)
      Case "mnuRay" : AddTrendline(enuGraphType.enuGraphTypeRay)
      Case "mnuLine" : AddTrendline(enuGraphType.enuGraphTypeLine)
      Case "mnuEights" : AddGraph(New CDrawEights)
      Case "mnuRewardRisk" : AddGraph(New CDrawRewardRisk)
      Case "mnuFibonacciRetracement" : AddGraph(New CDrawFibonacciRetracements)
      Case "mnuPitchfork" : AddGraph(New CDrawPitchfork)
      Case "mnuCyclelines" : AddGraph(New CDrawCycleLines)
      Case "mnuGannFan" : AddGraph(New CDrawGannFan)
      Case "mnuRegressionChannel" : AddGraph(New CDrawRegressionChannel)
      Case "mnuTironeLevels" : AddGraph(New CDrawTironeLevels)
      Case "mnuDrawArrow" : AddGraph(New CDrawArrow)
      Case "mnuDrawEllipse" : AddGraph(New CDrawEllipse)
      Case "mnuDrawParallellines" : AddGraph(New CDrawParallelLines)
      Case "mnuDrawRectangle" : AddGraph(New CDrawRectangle)
      Case "mnuDrawVline" : AddGraph(New CDrawVLine)
      Case "mnuDrawArc" : AddGraph(New CDrawEllipse With {.Arc = True})
      Case "mnuFibArcs" : AddGraph(New CDrawFibonacciArc)
      Case "mnuFibExts" : AddGraph(New CDrawFibonacciExt)
      Case "mnuSineWave" : AddGraph(New CDrawSineWave)
      Case "mnuFulcrum" : AddGraph(New CDrawFulcrum)
      Case "mnuTextLabel" : AddGraph(New CDrawText)
      Case "mnuLongSignal" : AddSignal(enuSignals.enuSignalsLong)
      Case "mnuShortSignal" : AddSignal(enuSignals.enuSignalsShort)
      Case "mnuReinforcingLongSignal" : AddSignal(enuSignals.enuSignalsReinforcingLong)
      Case "mnuReinforcingShortSignal" : AddSignal(enuSignals.enuSignalsReinforcingShort)
      Case "mnuPaneInsert", "mnuPaneRemove", "mnuPaneSizeEqual" : EditPanes(sId)
      Case "mnuTemplateSaveAs"
        Dim oSaved As CChartTemplate = goChartTemplateMgr.SaveTemplateAs(moTemplate, InputBox(TL("Name of the template:"), TL("Save Template As"), moTemplate.Name))
        If oSaved IsNot Nothing Then Template = oSaved
      Case "mnuTemplateManage" : OTUtility2016.modUtilityMain.goOTProcessCallback.ManageTemplates()
      Case "mnuAddQuickIndicator" : AddQuickIndicator(New frmAddQuickIndicator)
    End Select
  End Sub

  ' The quick indicator the dialog compiled (AppPath\VBA\QuickIndicator\<name>.txt), in a new pane or over the prices;
  ' kept in the template as the other plots are, under the ProgID that names its script.
  Friend Sub AddQuickIndicator(ByVal frm As frmAddQuickIndicator)
    Dim sName As String = ""
    If Not frm.AddIndicator(sName) Then Exit Sub
    AddPlottable(CChartTemplate.QUICK_INDICATOR_PROGID & sName, enuPlotType.enuPlotTypeIndicator, False, Not frm.optCreateNewPane.Checked)
  End Sub

  ' A new plot of the plottable sProgID names: an indicator in a new pane of its own (or over the prices), a system on
  ' the prices; kept in the chart's template.
  Private Sub AddPlottable(ByVal sProgID As String, ByVal nType As enuPlotType, ByVal bHeatmap As Boolean, Optional ByVal bOverPrices As Boolean = False)
    Dim oPlottable As CPlottableBase = CChartTemplate.CreatePlottable(sProgID)
    If oPlottable Is Nothing Then Exit Sub
    Dim nZone As Integer = enuPCDChartZone.enuChartZonePricePlot
    If nType = enuPlotType.enuPlotTypeIndicator AndAlso Not bOverPrices Then
      CType(oPlottable, CIndicatorBase).HeatMap = bHeatmap
      nZone = Array.FindIndex(matPlotInfo, 17, 16, Function(t) Not t.bVisible)
      If nZone < 0 Then nZone = enuPCDChartZone.enuChartZonePricePlot
    End If
    SwitchToCustomIfApplicable()
    SetupSystemPlot(oPlottable, sProgID, oPlottable.Name, nType, oPlottable.Name, CType(nZone, enuPCDChartZone))
    If moTemplate IsNot Nothing Then
      ' The template lists the new plot under a sub prog id of its own, so that SavePlotsToTemplate keeps it.
      Dim colTemplates As New CPlotTemplateCollectionCore
      moTemplate.GetPlots(colTemplates)
      colTemplates.Add(CType(nZone, enuPCDChartZone), nType, CChartTemplate.ClonePlottable(oPlottable, sProgID), sProgID, moTemplate.GetNextSubProgId(sProgID, colTemplates))
      moTemplate.SetPlots(colTemplates)
      colTemplates.Dispose()
      SavePlotsToTemplate()
    End If
    Draw()
  End Sub

  ' A price alert on the chart's symbol at the level asked for (its last close offered), kept by the alert manager.
  Private Sub AddAlert()
    Dim sPrice As String = InputBox(TL("Alert when the price reaches:"), TL("Add Alert"), CStr(moDP.Close(moDP.NumRec - 1))), nAlertID As Integer
    If Not IsNumeric(sPrice) Then Exit Sub
    Dim oSymbol As INSSymbol = New OTProcess2016.CSymbol
    oSymbol.Initialize(mtSymbolInfo.sSymbol, mtSymbolInfo.sCountry, mtSymbolInfo.sExchange, mtSymbolInfo.nSymbolType, "CChart.AddAlert")
    OTUtility2016.modUtilityMain.goBrokerManager.AlertManager.AddRegularAlert(oSymbol, CSng(sPrice), True, nAlertID)
    oSymbol.Dispose()
  End Sub

  Private Sub AddSignal(ByVal nSignal As enuSignals)
    Dim oGraph As IOTGraph = New CDrawSignal
    oGraph.SetProperties(CDrawSignal.enuSignalProp.enuSignalPropSignal, nSignal)
    AddGraph(oGraph)
  End Sub

  ' Insert opens an empty pane below the others, Remove closes the pane right-clicked with its plots, Size Equal
  ' gives the price pane and each other pane the same height.
  Private Sub EditPanes(ByVal sId As String)
    Dim nArea As Integer = mnMouseClickArea
    SwitchToCustomIfApplicable()
    Select Case sId
      Case "mnuPaneInsert"
        nArea = Array.FindIndex(matPlotInfo, 17, 16, Function(t) Not t.bVisible)
        If nArea < 0 Then Exit Sub
        matPlotInfo(nArea).bVisible = True : matPlotInfo(nArea).fHeightPercent = 0.2F
      Case "mnuPaneRemove"
        If nArea < 17 OrElse nArea > 32 OrElse Not matPlotInfo(nArea).bVisible Then Exit Sub
        For Each oPlot As IOTSystemPlotEx In mcolPlots.FindAll(Function(p) p.PlotArea = nArea)
          oPlot.Terminate(True)
          mcolPlots.Remove(oPlot)
        Next
        matPlotInfo(nArea) = New TypePlotInfo
        PanesResort()
        If moTemplate IsNot Nothing Then SavePlotsToTemplate()
      Case "mnuPaneSizeEqual"
        For i As Integer = 17 To 32
          If matPlotInfo(i).bVisible Then matPlotInfo(i).fHeightPercent = (1 - If(mbVolumeVisible, matPlotInfo(3).fHeightPercent, 0)) / (mnNumFullPlots + 1)
        Next
    End Select
    CountFullPlots()
    SetDirty(sId)
    If moTemplate IsNot Nothing Then UpdateTemplateWithPaneHeights(True)
    Draw()
  End Sub

  Private Sub AddTrendline(ByVal nType As enuGraphType)
    Dim oGraph As IOTGraph = New CDrawTrendline
    oGraph.SetProperties(enuGraphProp.enuGraphType, nType)
    AddGraph(oGraph)
  End Sub

End Class
