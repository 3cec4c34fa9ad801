Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

Public Class ChartMenuTests

    Private Shared moPatternEngine As OTPatternEngine2016.CPatternEngineLib

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
        OTUtility2016.modUtilityMain.goGlobals = New OTUtility2016.CGlobals
        GetType(ctlChart).Assembly.GetType("MelveNo.modMain").GetField("goSecurity", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, New CSecurity)
        moPatternEngine = New OTPatternEngine2016.CPatternEngineLib
        OTUtility2016.modUtilityMain.goBrokerManager = New OTBrokerageEngine2016.CBrokerManager
        OTVotingEngine2016.CVotingEngineLib.RegisterAssembly(GetType(OTIndi2016.CWILLR).Assembly)
    End Sub

    Private Shared Function Bars() As COTDPBase
        Dim n As Integer = 30
        Dim ad(n - 1) As Date, afO(n - 1) As Single, afH(n - 1) As Single, afL(n - 1) As Single, afC(n - 1) As Single, afV(n - 1) As Single
        For i As Integer = 0 To n - 1
            ad(i) = #1/5/2015#.AddDays(i) : afO(i) = 100 + i : afC(i) = 101 + (i Mod 3) + i : afH(i) = 104 + i : afL(i) = 98 + i : afV(i) = 1000
        Next
        Dim oDP As New COTDPBase
        oDP.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing, Nothing)
        oDP.SetPriceArr(n, afO, afH, afL, afC, afV, ad, Nothing)
        Return oDP
    End Function

    Private Shared Function Item(ByVal colItems As Menu.MenuItemCollection, ByVal sText As String) As MenuItem
        Return colItems.Cast(Of MenuItem).FirstOrDefault(Function(m) m.Text = sText)
    End Function

    ' A right-click on the chart opens its menu, listing the registered indicators by category; the licence-gated
    ' TradeScope item is left out. Add Indicator > Indicator > Williams %R puts the indicator's plot in a pane of its own.
    <Fact>
    Public Sub RightClickMenuAddsAnIndicatorInANewPane()
        Dim oCtl As New ctlChart With {.Size = New Size(600, 400)}
        oCtl.Chart.Template = New CChartTemplateMgr().DefaultTemplateObj
        oCtl.Chart.SetData(Bars())
        Dim oMenu As ContextMenu = Nothing
        Dim h As IntPtr = oCtl.Handle
        ' While the menu is open (Mono runs its own loop for it) the item is clicked, and the menu closes as after a
        ' click with the mouse (Mono's menu tracker).
        Dim tmr As New Threading.Timer(
            Sub() oCtl.BeginInvoke(
                Sub()
                    oMenu = CType(GetType(OTUtility2016.CContextMenu).GetField("moContextMenu", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(
                        GetType(ctlChart).GetField("_moChartMenu", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oCtl)), ContextMenu)
                    Item(Item(Item(oMenu.MenuItems, "Add Indicator").MenuItems, "Indicator").MenuItems, "&Williams %R").PerformClick()
                    Dim oTracker As Object = GetType(Menu).GetField("tracker", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oMenu)
                    oTracker.GetType().GetMethod("Deactivate", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(oTracker, Nothing)
                End Sub), Nothing, 300, Threading.Timeout.Infinite)
        Dim e As New MouseEventArgs(MouseButtons.Right, 1, 300, 150, 0)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oCtl, {e})
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oCtl, {e})
        tmr.Dispose()
        Assert.Null(Item(oMenu.MenuItems, "Edit TradeScope"))
        Dim oPlot As IOTSystemPlotEx = oCtl.Chart.Plots.Single()
        Assert.Equal("Williams %R", CType(oPlot.GetChild(), CPlottableBase).Name)
        Assert.Equal(enuPCDChartZone.enuChartZonePlot1, CType(oPlot.PlotArea, enuPCDChartZone))
    End Sub

    ' The TradeScope dialog hands its panel's values to the chart's template: a colour threshold outside 0-100 is
    ' refused (the template keeps its value), one inside is taken.
    <Fact>
    Public Sub TradeScopeDialogRefusesAThresholdOutOfRange()
        Dim oTemplate As CChartTemplate = New CChartTemplateMgr().DefaultTemplateObj
        oTemplate.TradeScopeLowColorValue = 20
        Dim oDlg As New frmTradeScopeSettings
        oDlg.Initialize(oTemplate)
        oDlg.Controls.Find("txtLowColorValue", True)(0).Text = "150"
        oDlg.Controls.Find("txtHighColorValue", True)(0).Text = "90"
        oDlg.GetValues(oTemplate)
        Assert.Equal(20.0F, oTemplate.TradeScopeLowColorValue)
        Assert.Equal(90.0F, oTemplate.TradeScopeHighColorValue)
    End Sub

End Class
