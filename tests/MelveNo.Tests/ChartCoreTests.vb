Imports System.Drawing
Imports DrasaDex
Imports MelveNo
Imports OTGraphs2016
Imports Xunit

Public Class ChartCoreTests

    Private Shared moPatternEngine As OTPatternEngine2016.CPatternEngineLib

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
        OTUtility2016.modUtilityMain.goGlobals = New OTUtility2016.CGlobals
        moPatternEngine = New OTPatternEngine2016.CPatternEngineLib
        OTUtility2016.modUtilityMain.goBrokerManager = CType(New NoBroker().GetTransparentProxy(), IBrokerManager)
    End Sub

    ' No brokerage connected: every member answers its type's default (no chevrons, no orders drawn).
    Private Class NoBroker
        Inherits Runtime.Remoting.Proxies.RealProxy
        Public Sub New()
            MyBase.New(GetType(IBrokerManager))
        End Sub
        Public Overrides Function Invoke(ByVal oMsg As Runtime.Remoting.Messaging.IMessage) As Runtime.Remoting.Messaging.IMessage
            Dim oCall As Runtime.Remoting.Messaging.IMethodCallMessage = CType(oMsg, Runtime.Remoting.Messaging.IMethodCallMessage)
            Dim oType As Type = CType(oCall.MethodBase, Reflection.MethodInfo).ReturnType
            Return New Runtime.Remoting.Messaging.ReturnMessage(If(oType.IsValueType AndAlso oType IsNot GetType(Void), Activator.CreateInstance(oType), Nothing), Nothing, 0, oCall.LogicalCallContext, oCall)
        End Function
    End Class

    ' 30 daily bars, each up (close over open) but the last, which falls; prices 100 and up.
    Private Shared Function Bars() As COTDPBase
        Dim n As Integer = 30
        Dim ad(n - 1) As Date, afO(n - 1) As Single, afH(n - 1) As Single, afL(n - 1) As Single, afC(n - 1) As Single, afV(n - 1) As Single
        For i As Integer = 0 To n - 1
            ad(i) = #1/5/2015#.AddDays(i) : afO(i) = 100 + i : afC(i) = 101 + i : afH(i) = 103 + i : afL(i) = 98 + i : afV(i) = 1000 + 10 * i
        Next
        afO(n - 1) = 131 : afC(n - 1) = 128
        Dim oDP As New COTDPBase
        oDP.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing, Nothing)
        oDP.SetPriceArr(n, afO, afH, afL, afC, afV, ad, Nothing)
        Return oDP
    End Function

    Private Shared Function At(oChart As ctlChart, fTBO As Single, fPrice As Single) As Point
        Dim oPicture As IOTPicture = oChart.Chart
        Return New Point(CInt(oPicture.XUserToDev(fTBO, enuChartArea.enuChartAreaPrice)), CInt(oPicture.YUserToDev(fPrice, enuChartArea.enuChartAreaPrice)))
    End Function

    Private Shared Function ColorAt(oChart As ctlChart, p As Point) As Integer
        Return ColorTranslator.ToWin32(oChart.Picture.GetPixel(p.X, p.Y))
    End Function

    ' A chart given bars draws each as a bar of its own colour (up green, down red) from its low up to its high,
    ' on the price pane, with the last bar at the right.
    <Fact>
    Public Sub ChartDrawsItsBarsOnThePricePane()
        Dim oCtl As New ctlChart With {.Size = New Size(600, 400)}
        oCtl.Chart.SetData(Bars())
        Assert.Equal(0, oCtl.Chart.StartRec)
        Assert.Equal(29, oCtl.Chart.EndRec)
        Dim pHigh As Point = At(oCtl, 5, 108), pLow As Point = At(oCtl, 5, 103), pMid As Point = At(oCtl, 5, 105.5)
        Assert.True(pHigh.Y < pLow.Y, "higher prices are drawn higher")
        Assert.Equal(&H8000, ColorAt(oCtl, pMid))
        Assert.Equal(&HFF, ColorAt(oCtl, At(oCtl, 29, 129)))
        Assert.NotEqual(&H8000, ColorAt(oCtl, At(oCtl, 5, 112)))
        Assert.True(At(oCtl, 29, 129).X > At(oCtl, 28, 129).X)
    End Sub

    ' An indicator's line drawn into its plot on the price pane is drawn over the bars where its values are.
    <Fact>
    Public Sub PlotOnThePricePaneIsDrawnAtItsValues()
        Dim oCtl As New ctlChart With {.Size = New Size(600, 400)}
        oCtl.Chart.SetData(Bars())
        Dim oPlot As IOTSystemPlotEx = oCtl.Chart.SetupSystemPlot(Nothing, "", "Level", enuPlotType.enuPlotTypeIndicator, "Level", enuPCDChartZone.enuChartZonePricePlot)
        Dim af(29) As Single
        For i As Integer = 0 To 29 : af(i) = 95 : Next
        CType(oPlot, CSystemPlotBase).PlotPriceIndicator(0, 29, af, &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
        oCtl.Chart.Draw()
        Assert.Equal(&HFF0000, ColorAt(oCtl, At(oCtl, 10.5F, 95)))
        Assert.True(oPlot.MouseHandled(At(oCtl, 10.5F, 95).X, At(oCtl, 10.5F, 95).Y, 0, 0, 0, 0))
    End Sub

    ' A drawing tool added to the chart is placed by a press and a release on the price pane, kept among
    ' the chart's tools, and drawn there in the chart's price scale.
    <Fact>
    Public Sub DrawingToolIsPlacedByTheMouseOnThePricePane()
        Dim oCtl As New ctlChart With {.Size = New Size(600, 400)}
        oCtl.Chart.SetData(Bars())
        Dim oGraph As IOTGraph = New CDrawVLine
        oCtl.Chart.AddGraph(oGraph)
        Dim p As Point = At(oCtl, 15, 110)
        oCtl.Chart.MouseDown(enuMouseButtons.enuLeftButton, 0, p.X, p.Y)
        oCtl.Chart.MouseUp(enuMouseButtons.enuLeftButton, 0, p.X, p.Y)
        Assert.Contains(oGraph, oCtl.Chart.Graphs)
        Assert.Equal(CInt(enuChartArea.enuChartAreaPrice), oGraph.GraphScale)
        oCtl.Chart.DeleteGraph()
        Assert.DoesNotContain(oGraph, oCtl.Chart.Graphs)
    End Sub

    ' The chart book's tabs are saved to the profile's Pages table and come back, in order, in a book loaded from it.
    <Fact>
    Public Sub ChartBookTabsAreSavedAndReloaded()
        OTToolbars2016.modMain.goToolBars = New OTToolbars2016.CToolBars
        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "book_" & Guid.NewGuid.ToString("N") & ".otp")
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile = New dao.DBEngineClass().OpenDatabase(sPath)
        Dim oBook As New CBook
        oBook.NewTabNoQuestions()
        oBook.NewTabNoQuestions()
        oBook.Pages(2).TabCaption = "Tech"
        oBook.SaveBook()
        Dim oLoaded As New CBook
        oLoaded.LoadBook(False, "")
        Assert.Equal(2, oLoaded.NumTabs)
        Assert.Equal("1", oLoaded.Pages(1).TabCaption)
        Assert.Equal("Tech", oLoaded.Pages(2).TabCaption)
        Assert.Equal(2, oLoaded.TabIndex("Tech"))
    End Sub

End Class
