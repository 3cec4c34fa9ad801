Imports System.Drawing
Imports DrasaDex
Imports MelveNo
Imports Xunit

' The drawing tools on a chart, through the chart's own mouse calls.
Public Class DrawToolChartTests

    ' The chart's surroundings as ChartCoreTests sets them up (error log, globals, no brokerage).
    Shared Sub New()
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(ChartCoreTests).TypeHandle)
    End Sub

    ' A chart over 30 daily bars priced 100 and up.
    Private Shared Function NewChart() As ctlChart
        Dim n As Integer = 30, ad(n - 1) As Date, af(n - 1) As Single
        For i As Integer = 0 To n - 1 : ad(i) = #1/5/2015#.AddDays(i) : af(i) = 100 + i : Next
        Dim oDP As New COTDPBase
        oDP.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing, Nothing)
        oDP.SetPriceArr(n, af, af, af, af, af, ad, Nothing)
        Dim oCtl As New ctlChart With {.Size = New Size(600, 400)}
        oCtl.Chart.SetData(oDP)
        Return oCtl
    End Function

    ' A full trend line placed from the chart menu is selected again by a press on its middle: the tools take the
    ' area with its origin at the top, as they draw in it.
    <Fact>
    Public Sub TrendLinePlacedFromTheMenuIsSelectedByAPressOnIt()
        Dim oCtl As ctlChart = NewChart()
        oCtl.Chart.ChartMenuClick("", "mnuLine")
        Dim oPicture As IOTPicture = oCtl.Chart, L As enuMouseButtons = enuMouseButtons.enuLeftButton
        Dim x1 As Single = oPicture.XUserToDev(5, enuChartArea.enuChartAreaPrice), y1 As Single = oPicture.YUserToDev(105, enuChartArea.enuChartAreaPrice)
        Dim x2 As Single = oPicture.XUserToDev(25, enuChartArea.enuChartAreaPrice), y2 As Single = oPicture.YUserToDev(125, enuChartArea.enuChartAreaPrice)
        oCtl.Chart.MouseDown(L, 0, x1, y1)
        oCtl.Chart.MouseMove(L, 0, x2, y2)
        oCtl.Chart.MouseUp(L, 0, x2, y2)
        Dim oLine As IOTGraph = oCtl.Chart.Graphs.Single()
        oCtl.Chart.MouseDown(L, 0, x1, y2)
        Assert.Null(oCtl.Chart.SelectedGraph)
        oCtl.Chart.MouseDown(L, 0, (x1 + x2) / 2, (y1 + y2) / 2)
        Assert.Same(oLine, oCtl.Chart.SelectedGraph)
    End Sub

    ' The chart menu's Add Text: the next press places the label, its release asks the label's text (answered in the
    ' program's input box); a press on its text selects it, a drag moves it, and the Delete key removes it.
    <Fact>
    Public Sub TextLabelAddedFromTheMenuAsksItsTextAndIsSelectedAndMoved()
        Dim oCtl As ctlChart = NewChart()
        oCtl.Chart.ChartMenuClick("", "mnuTextLabel")
        Dim oPicture As IOTPicture = oCtl.Chart, L As enuMouseButtons = enuMouseButtons.enuLeftButton
        Dim x As Single = oPicture.XUserToDev(10, enuChartArea.enuChartAreaPrice), y As Single = oPicture.YUserToDev(120, enuChartArea.enuChartAreaPrice)
        BookTests.PlaceTextLabel(oCtl.Chart, "Breakout", x, y)
        Dim oLabel As IOTGraph = oCtl.Chart.Graphs.Single()
        Assert.Equal(enuGraphType.enuGraphTypeText, oLabel.Type)
        Assert.Contains("Breakout", System.Text.Encoding.UTF8.GetString(CType(oLabel.GetSettings(), Byte())))
        oCtl.Chart.MouseDown(L, 0, x - 30, y + 30)
        Assert.Null(oCtl.Chart.SelectedGraph)
        oCtl.Chart.MouseDown(L, 0, x + 5, y + 5)
        Assert.Same(oLabel, oCtl.Chart.SelectedGraph)
        oCtl.Chart.MouseMove(L, 0, x + 5, y + 65)
        oCtl.Chart.MouseUp(L, 0, x + 5, y + 65)
        oCtl.Chart.MouseDown(L, 0, x + 5, y + 5)
        Assert.Null(oCtl.Chart.SelectedGraph)
        oCtl.Chart.MouseDown(L, 0, x + 5, y + 65)
        Assert.Same(oLabel, oCtl.Chart.SelectedGraph)
        oCtl.Chart.MouseUp(L, 0, x + 5, y + 65)
        oCtl.Chart.KeyDown(CShort(Windows.Forms.Keys.Delete), 0)
        Assert.Empty(oCtl.Chart.Graphs)
    End Sub

End Class
