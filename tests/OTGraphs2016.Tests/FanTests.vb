Imports DrasaDex
Imports OTGraphs2016
Imports Xunit

' Tools whose lines come from a table of ratios (the table must be there for anything to be drawn), and a ray's hit.
Public Class FanTests

    Private Const L As enuMouseButtons = enuMouseButtons.enuLeftButton

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "otgraphs_tests.log")
    End Sub

    ' 40 daily bars; the canvas is 400 x 200 pixels, 10 pixels a bar, 2 pixels a point.
    Private Shared Function Place(oGraph As IOTGraph, oCanvas As CCanvas) As IOTGraph
        Dim ad(39) As Date, af(39) As Single
        For i As Integer = 0 To 39 : ad(i) = #1/5/2015#.AddDays(i) : af(i) = 50 + i : Next
        Dim oDP As New COTDPBase
        oDP.SetPriceArr(40, af, af, af, af, af, ad, Nothing)
        oGraph.GraphScale = 1
        oGraph.Initialize(oCanvas, Nothing, oDP)
        ' pressed at bar 5 / price 50, released at bar 25 / price 70
        oGraph.MouseDown(L, 0, 50, 100, 0, 0, 400, 200)
        oGraph.MouseMove(L, 0, 250, 60, 0, 0, 400, 200)
        oGraph.MouseUp(L, 0, 250, 60, 0, 0, 400, 200)
        Return oGraph
    End Function

    ' Nine lines from the first point to the second point's bar, rising 1/8 to 8 times the 1x1 line's 20 points.
    <Fact>
    Public Sub GannFan_DrawsItsNineAngles()
        Dim oCanvas As New CCanvas
        Place(New CDrawGannFan, oCanvas)
        Dim afEnds As Single() = oCanvas.Solid().FindAll(Function(l) l.fX1 = 5 AndAlso l.fY1 = 50 AndAlso l.fX2 = 25).Select(Function(l) CSng(Math.Round(l.fY2, 2))).Distinct().OrderBy(Function(f) f).ToArray()
        Assert.Equal({52.5F, 55.0F, 56.67F, 60.0F, 70.0F, 90.0F, 110.0F, 130.0F, 210.0F}, afEnds)
    End Sub

    ' A press on a ray between its two points hits it (a ray's hit region is its segment's).
    <Fact>
    Public Sub TrendLineRay_HitBetweenItsPoints()
        Dim oGraph As IOTGraph = New CDrawTrendline
        oGraph.SetProperties(enuGraphProp.enuGraphType, enuGraphType.enuGraphTypeRay)
        Place(oGraph, New CCanvas)
        Assert.True(oGraph.Delete(150, 80, 0, 0, 400, 200))
    End Sub

    ' Levels 61.8% to 261.8% of the 20-point move, projected from the third point (at first the second: price 70).
    <Fact>
    Public Sub FibonacciExt_DrawsItsLevels()
        Dim oCanvas As New CCanvas
        Place(New CDrawFibonacciExt, oCanvas)
        Dim afLevels As Single() = oCanvas.Solid().FindAll(Function(l) l.fX1 = 25 AndAlso l.fY1 = l.fY2 AndAlso l.fX2 > 25).Select(Function(l) CSng(Math.Round(l.fY1, 2))).Distinct().OrderBy(Function(f) f).ToArray()
        Assert.Equal({82.36F, 90.0F, 102.36F, 122.36F}, afLevels)
    End Sub

End Class
