Imports DrasaDex
Imports OTGraphs2016
Imports Xunit

Public Class DrawToolTests

    Private Const L As enuMouseButtons = enuMouseButtons.enuLeftButton

    ' The tools' Catch filters need the error log set up, as the program's start does.
    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "otgraphs_tests.log")
    End Sub

    ' 40 daily bars from 5 Jan 2015; the canvas is 400 x 200 pixels, 10 pixels a bar, 2 pixels a point.
    Private Shared Function MakeDP() As COTDPBase
        Dim ad(39) As Date, af(39) As Single
        For i As Integer = 0 To 39 : ad(i) = #1/5/2015#.AddDays(i) : af(i) = 50 + i : Next
        Dim oDP As New COTDPBase
        oDP.SetPriceArr(40, af, af, af, af, af, ad, Nothing)
        Return oDP
    End Function

    Private Shared Function Place(oGraph As IOTGraph, oCanvas As CCanvas, oDP As COTDPBase, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single) As IOTGraph
        oGraph.GraphScale = 1
        oGraph.Initialize(oCanvas, Nothing, oDP)
        oGraph.MouseDown(L, 0, fX1, fY1, 0, 0, 400, 200)
        oGraph.MouseMove(L, 0, fX2, fY2, 0, 0, 400, 200)
        oGraph.MouseUp(L, 0, fX2, fY2, 0, 0, 400, 200)
        Return oGraph
    End Function

    Private Shared Sub AssertLine(l As CCanvas.TLine, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single)
        Assert.Equal({fX1, fY1, fX2, fY2}, {l.fX1, l.fY1, l.fX2, l.fY2})
    End Sub

    <Fact>
    Public Sub TrendLine_PlacedHitAndMovedByMouse()
        Dim oCanvas As New CCanvas
        ' pressed at bar 5 / price 50, released at bar 25 / price 70
        Dim oGraph As IOTGraph = Place(New CDrawTrendline, oCanvas, MakeDP(), 50, 100, 250, 60)
        AssertLine(oCanvas.Solid().Last(), 5, 50, 25, 70)
        Assert.True(oGraph.Delete(150, 80, 0, 0, 400, 200))
        Assert.False(oGraph.Delete(150, 150, 0, 0, 400, 200))
        ' dragging the middle moves both ends 5 bars right and 10 points up
        Assert.True(oGraph.MouseDown(L, 0, 150, 80, 0, 0, 400, 200))
        oGraph.MouseMove(L, 0, 200, 60, 0, 0, 400, 200)
        oGraph.MouseUp(L, 0, 200, 60, 0, 0, 400, 200)
        AssertLine(oCanvas.Solid().Last(), 10, 60, 30, 80)
        Assert.True(oCanvas.Changes >= 2)
    End Sub

    <Fact>
    Public Sub TrendLine_SettingsSavedAndLoaded()
        Dim oDP As COTDPBase = MakeDP()
        Dim oSaved As IOTGraph = Place(New CDrawTrendline, New CCanvas, oDP, 50, 100, 250, 60)
        oSaved.SetProperties(enuTrendlineProp.enuLinePropColor, &HFF00)
        Dim oCanvas As New CCanvas, oLoaded As IOTGraph = New CDrawTrendline
        oLoaded.GraphScale = 1
        oLoaded.Initialize(oCanvas, Nothing, oDP)
        oLoaded.SetSettings(oSaved.GetSettings())
        oLoaded.Draw(0, 0, 400, 200, 0, 39)
        AssertLine(oCanvas.Solid().Last(), 5, 50, 25, 70)
        Assert.Equal(&HFF00, CInt(oLoaded.GetProperties(enuTrendlineProp.enuLinePropColor)))
    End Sub

    ' A drawing kept with the chart comes back as the chart loads it: a new tool, initialized, then given its settings.
    Private Shared Sub Load(oSaved As IOTGraph, oNew As IOTGraph, oCanvas As CCanvas, oDP As COTDPBase)
        oNew.GraphScale = 1
        oNew.Initialize(oCanvas, Nothing, oDP)
        oNew.SetSettings(oSaved.GetSettings())
        oNew.Draw(0, 0, 400, 200, 0, 39)
    End Sub

    <Fact>
    Public Sub OutsideRange_MovedRangeLineSavedAndLoaded()
        Dim oDP As COTDPBase = MakeDP()
        ' box from bar 5 / price 70 to bar 25 / price 50; range lines at first 0.45 of its height in: 61 and 59
        Dim oSaved As IOTGraph = Place(New CDrawOutsideRange, New CCanvas, oDP, 50, 60, 250, 100)
        ' the upper range handle (right end, price 61) dragged to price 64
        Assert.True(oSaved.MouseDown(L, 0, 250, 78, 0, 0, 400, 200))
        oSaved.MouseMove(L, 0, 250, 72, 0, 0, 400, 200)
        oSaved.MouseUp(L, 0, 250, 72, 0, 0, 400, 200)
        Dim oCanvas As New CCanvas
        Load(oSaved, New CDrawOutsideRange, oCanvas, oDP)
        Assert.Contains(oCanvas.Solid(), Function(l) l.fX1 = 5 AndAlso l.fX2 = 25 AndAlso l.fY1 = 64 AndAlso l.fY2 = 64)
    End Sub

    <Fact>
    Public Sub ParallelLines_DraggedSpacingSavedAndLoaded()
        Dim oDP As COTDPBase = MakeDP()
        ' second line at first 25 points (50 pixels) below: bar 5 / price 25 to bar 25 / price 45
        Dim oSaved As IOTGraph = Place(New CDrawParallelLines, New CCanvas, oDP, 50, 100, 250, 60)
        ' its middle dragged 10 pixels up leaves it 20 points below
        Assert.True(oSaved.MouseDown(L, 0, 150, 130, 0, 0, 400, 200))
        oSaved.MouseMove(L, 0, 150, 120, 0, 0, 400, 200)
        oSaved.MouseUp(L, 0, 150, 120, 0, 0, 400, 200)
        Dim oCanvas As New CCanvas
        Load(oSaved, New CDrawParallelLines, oCanvas, oDP)
        AssertLine(oCanvas.Solid().Last(), 5, 30, 25, 50)
    End Sub

    ' A Fibonacci arc saved in the timeframe it was placed in comes back at its points.
    <Fact>
    Public Sub FibonacciArc_SettingsSavedAndLoaded()
        Dim oDP As COTDPBase = MakeDP()
        Dim oSaved As IOTGraph = Place(New CDrawFibonacciArc, New CCanvas, oDP, 50, 100, 250, 60)
        Dim oCanvas As New CCanvas
        Load(oSaved, New CDrawFibonacciArc, oCanvas, oDP)
        ' the dashed base line from bar 5 / price 50 to bar 25 / price 70
        AssertLine(oCanvas.Solid().Last(), 5, 50, 25, 70)
    End Sub

    ' A Fibonacci extension, Gann fan, pitchfork or sine wave saved with the chart comes back drawn where it was.
    <Theory>
    <InlineData(GetType(CDrawFibonacciExt))>
    <InlineData(GetType(CDrawGannFan))>
    <InlineData(GetType(CDrawPitchfork))>
    <InlineData(GetType(CDrawSineWave))>
    Public Sub ExtensionFanPitchforkAndSineWave_SettingsSavedAndLoaded(tTool As Type)
        Dim oDP As COTDPBase = MakeDP(), oPlaced As New CCanvas
        Dim oSaved As IOTGraph = Place(CType(Activator.CreateInstance(tTool), IOTGraph), oPlaced, oDP, 50, 100, 250, 60)
        ' the exchange a chart's data gives the tool (the tests' data has no trade period)
        oSaved.SetProperties(enuGraphProp.enuGraphTPExchange, "")
        oSaved.Selected = False
        oPlaced.Lines.Clear()
        oSaved.Draw(0, 0, 400, 200, 0, 39)
        Dim oCanvas As New CCanvas
        Load(oSaved, CType(Activator.CreateInstance(tTool), IOTGraph), oCanvas, oDP)
        Assert.NotEmpty(oPlaced.Solid())
        Assert.Equal(oPlaced.Solid(), oCanvas.Solid())
    End Sub

    ' A shown equity curve (method 1, its equity 50 + bar) is drawn with the copy pen, so in its own colour.
    <Fact>
    Public Sub EquityCurve_DrawnInItsColour()
        Dim oDP As COTDPBase = MakeDP(), oCanvas As New CCanvas, oGraph As IOTGraph = New CDrawEquityCurve
        With oDP.GetDPCalculation(enuDPCalculationType.enuDPCalculationEquityCurve, enuTerm.enuTermNone, New Single() {1})
            .BooleanValue(0) = True : .BooleanValue(1) = True : .StringValue(0) = "Method 1"
            .SetArraySingleData(1, oDP.ArrClose) : .SetArraySingleData(2, oDP.ArrClose)
        End With
        oGraph.Initialize(oCanvas, Nothing, oDP)
        oGraph.SetProperties(0, 1)
        oGraph.Draw(0, 0, 400, 200, 0, 39)
        Assert.Equal(2 * 39, oCanvas.Solid().Count)
    End Sub

    ' A regression channel dragged right to left is fitted over the closes between its ends, 50 + bar; highs and
    ' lows equal the closes, so its three lines lie on the fitted one.
    <Fact>
    Public Sub RegressionChannel_DraggedRightToLeftFitsTheCloses()
        Dim oCanvas As New CCanvas
        ' pressed at bar 25 / price 70, released at bar 5 / price 50
        Place(New CDrawRegressionChannel, oCanvas, MakeDP(), 250, 60, 50, 100)
        For Each l As CCanvas.TLine In oCanvas.Solid().Skip(oCanvas.Solid().Count - 3)
            AssertLine(l, 25, 75, 5, 55)
        Next
    End Sub

    ' A placed sine wave is hit for deleting on its middle, as a trend line is, and missed beside it.
    <Fact>
    Public Sub SineWave_HitForDeleteOnItsMiddle()
        Dim oGraph As IOTGraph = Place(New CDrawSineWave, New CCanvas, MakeDP(), 50, 100, 250, 60)
        Assert.True(oGraph.Delete(150, 80, 0, 0, 400, 200))
        Assert.False(oGraph.Delete(350, 80, 0, 0, 400, 200))
    End Sub

End Class
