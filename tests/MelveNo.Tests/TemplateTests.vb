Imports DrasaDex
Imports MelveNo
Imports Xunit

Public Class TemplateTests

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
    End Sub

    ' A template saved with an indicator (Williams %R over 21 bars in the first indicator pane) and the stops,
    ' opened again by another manager and applied to a chart: the chart's plots are the template's, the indicator
    ' a new object with the saved settings, not the one the template was given.
    <Fact>
    Public Sub TemplateAppliedPutsItsPlotsOnTheChartsCollection()
        Dim sName As String = "T" & Guid.NewGuid.ToString("N")
        Dim oTemplate As CChartTemplate = New CChartTemplateMgr().GetTemplate(sName, True)
        Dim oIndicator As New OTIndi2016.CWILLR
        oIndicator.ParameterValue(0) = 21
        oIndicator.LineColor(0) = &H123456
        Dim colPlots As New CPlotTemplateCollectionCore
        colPlots.Add(enuPCDChartZone.enuChartZonePlot1, enuPlotType.enuPlotTypeIndicator, oIndicator, "OTIndi2016.CWILLR", 0)
        colPlots.Add(enuPlotType.enuPlotTypeStops)
        oTemplate.SetPlots(colPlots)
        oTemplate.Save()

        Dim oChart As New CChart
        oChart.Template = New CChartTemplateMgr().GetTemplate(sName, False)
        Assert.Equal(2, oChart.Plots.Count)
        Dim oPlotted As CPlottableBase = CType(oChart.Plots(0).GetChild(), CPlottableBase)
        Assert.IsType(Of OTIndi2016.CWILLR)(oPlotted)
        Assert.NotSame(oIndicator, oPlotted)
        Assert.Equal(21.0F, oPlotted.ParameterValue(0))
        Assert.Equal(&H123456, oPlotted.LineColor(0))
        Assert.Equal(enuPCDChartZone.enuChartZonePlot1, oChart.Plots(0).PlotArea)
        Assert.Equal(enuPlotType.enuPlotTypeStops, oChart.Plots(1).PlotType)
        Assert.Null(New CChartTemplateMgr().GetTemplate(sName & "x", False))
    End Sub

    ' A template saved with the broker plot, which a chart keeps by its type alone (as the stops), and opened again:
    ' both plots are there, each with its pane.
    <Fact>
    Public Sub TemplateKeepsTheBrokerPlotStoredByItsType()
        Dim sName As String = "T" & Guid.NewGuid.ToString("N")
        Dim oTemplate As CChartTemplate = New CChartTemplateMgr().GetTemplate(sName, True)
        Dim colPlots As New CPlotTemplateCollectionCore
        colPlots.Add(enuPlotType.enuPlotTypeStops)
        colPlots.Add(enuPlotType.enuPlotTypeBroker)
        colPlots.Item(colPlots.Count - 1).PlotArea = enuPCDChartZone.enuChartZonePlot1
        oTemplate.SetPlots(colPlots)
        oTemplate.Save()

        Dim colSaved As New CPlotTemplateCollectionCore
        Call New CChartTemplateMgr().GetTemplate(sName, False).GetPlots(colSaved)
        Assert.Equal(2, colSaved.Count)
        Assert.Equal(enuPlotType.enuPlotTypeStops, colSaved.Item(0).Type)
        Assert.Equal(enuPCDChartZone.enuChartZonePricePlot, colSaved.Item(0).PlotArea)
        Assert.Equal(enuPlotType.enuPlotTypeBroker, colSaved.Item(1).Type)
        Assert.Equal(enuPCDChartZone.enuChartZonePlot1, colSaved.Item(1).PlotArea)
    End Sub

End Class
