Imports System.Drawing
Imports DrasaDex
Imports MelveNo
Imports OTGraphs2016
Imports Xunit

Public Class ChartTests

    Private Const L As enuMouseButtons = enuMouseButtons.enuLeftButton

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
    End Sub

    ' The pixels of column nX within nY +- 3 that have the colour nColor (Win32).
    Private Shared Function Hits(oChart As ctlChart, nX As Integer, nY As Integer, nColor As Integer) As Integer
        Return Enumerable.Range(nY - 3, 7).Count(Function(y) ColorTranslator.ToWin32(oChart.Picture.GetPixel(nX, y)) = nColor)
    End Function

    ' A trend line drawn with the mouse on the chart canvas, on a price scale laid out as CChart makes it (40 bars
    ' over 400 pixels, prices 0-100 bottom-up over 200): the line stays where it was released, the drag's XOR
    ' trace leaves nothing behind.
    <Fact>
    Public Sub TrendLineDrawnByMouseStaysOnThePicture()
        Dim oChart As New ctlChart With {.Size = New Size(400, 200)}
        Dim nScale As Integer = oChart.CreateUserDevScale(0, 0, 400, 200, 0, 0, 40, 100)
        Dim ad(39) As Date, af(39) As Single
        For i As Integer = 0 To 39 : ad(i) = #1/5/2015#.AddDays(i) : af(i) = 50 : Next
        Dim oDP As New COTDPBase
        oDP.SetPriceArr(40, af, af, af, af, af, ad, Nothing)
        Dim oGraph As IOTGraph = New CDrawTrendline
        oGraph.GraphScale = nScale
        oGraph.Initialize(oChart, Nothing, oDP)
        ' pressed at bar 5 / price 25, dragged through bar 30 / price 50, released at bar 25 / price 75
        oGraph.MouseDown(L, 0, 50, 150, 0, 0, 400, 200)
        oGraph.MouseMove(L, 0, 300, 100, 0, 0, 400, 200)
        oGraph.MouseMove(L, 0, 250, 50, 0, 0, 400, 200)
        oGraph.MouseUp(L, 0, 250, 50, 0, 0, 400, 200)
        Dim nLine As Integer = CInt(oGraph.GetProperties(enuTrendlineProp.enuLinePropColor))
        Dim nBack As Integer = ColorTranslator.ToWin32(oChart.BackColor)
        Assert.True(Hits(oChart, 150, 100, nLine) > 0)
        Assert.True(Hits(oChart, 60, 145, nLine) > 0)
        Assert.Equal(7, Hits(oChart, 280, 104, nBack))
        Assert.Equal(7, Hits(oChart, 150, 125, nBack))
    End Sub

    ' The snap analyzer's statistics over flat bars (high 10.5, low 9.5, close 10) where bar 6 and the last bar close at
    ' 11.5 (bearish) or 8.5 (bullish), high 12 and low 8: bar 6 is the one sample, its adverse excursion taken from the
    ' bars after it, in dollars as in percent
    <Theory>
    <InlineData(11.5F, "Adverse Excursion ($): 1", "Adverse Excursion (%): 10.53")>
    <InlineData(8.5F, "Adverse Excursion ($): 1", "Adverse Excursion (%): 9.52")>
    Public Sub SnapAnalyzerAdverseExcursionIsOfTheBarsAfterTheSample(fClose As Single, sDollar As String, sPercent As String)
        Dim ad(19) As Date, afClose(19) As Single, afHigh(19) As Single, afLow(19) As Single
        For i As Integer = 0 To 19 : ad(i) = #1/5/2015#.AddDays(i) : afClose(i) = 10 : afHigh(i) = 10.5F : afLow(i) = 9.5F : Next
        For Each i As Integer In {6, 19} : afClose(i) = fClose : afHigh(i) = 12 : afLow(i) = 8 : Next
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(20, afClose, afHigh, afLow, afClose, afClose, ad, Nothing)
        Dim oTab As New ctlSnapAnalyzerTab
        GetType(ctlSnapAnalyzerTab).GetMethod("CalculateStats", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oTab, {oDP, New OTIndi2016.CIndicatorLib})
        Assert.Equal("Number of Samples: 1", oTab.Controls.Find("lblNumTrades", True)(0).Text)
        Assert.Equal(sDollar, oTab.Controls.Find("lblAdverseExcursionDollar", True)(0).Text)
        Assert.Equal(sPercent, oTab.Controls.Find("lblAdvExcursionPercent", True)(0).Text)
    End Sub

End Class
