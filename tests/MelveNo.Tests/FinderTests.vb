Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' A system that goes long on bar 3 and short on bar 8 (the strategies below vote with it).
Public Class LongThreeShortEight
    Inherits CSystemBase
    Public Overrides Sub CreatePlot(oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotBase)
    End Sub
    Public Overrides Sub CreateSignals(nStartRec As Integer, nEndRec As Integer, oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase)
        oSignals.AddSignal(enuSignals.enuSignalsLong, 3)
        oSignals.AddSignal(enuSignals.enuSignalsShort, 8)
    End Sub
    Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer
        Return 0
    End Function
End Class

Public Class FinderTests

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
    End Sub

    Private Shared Function Bars(ByVal nBars As Integer) As CNSDPBase
        Dim ad(nBars - 1) As Date, af(nBars - 1) As Single
        For i As Integer = 0 To nBars - 1 : ad(i) = #1/5/2015#.AddDays(i) : af(i) = 10 + i : Next
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(nBars, af, af, af, af, af, ad, Nothing)
        Return oDP
    End Function

    Private Shared Function Strategy(ByVal sName As String) As OTVotingEngine2016.CStrategyMain
        Dim oStrategy As New OTVotingEngine2016.CStrategyMain With {.Name = sName, .Threshold = 1}
        oStrategy.GetVotingTree().AddChild(New OTVotingEngine2016.CVotingTree(New OTVotingEngine2016.CSystemBlock With {.Name = "L3S8", .UniqueID = "A", .ProgId = GetType(LongThreeShortEight).FullName}))
        Return oStrategy
    End Function

    ' The tree beside a chart lists the profile's strategy with the signals it votes over the chart's bars; the
    ' vote line holds the best strategy's (its last signal short).
    <Fact>
    Public Sub SIDListsTheStrategiesSignalsOverTheChartsBars()
        OTVotingEngine2016.CStrategyManager.StrategyFolder = IO.Path.Combine(IO.Path.GetTempPath(), "sid-" & Guid.NewGuid.ToString("N"))
        Dim oVote As New OTVotingEngine2016.CStrategyManager
        oVote.AddStrategy(Strategy("Swing")) : oVote.BestStrategy = "Swing"
        OTUtility2016.modUtilityMain.goVote = oVote
        Using frm As New Form With {.Width = 400, .Height = 300}
            frm.Show()
            Dim oSID As New ctlSID
            oSID.Initialize(frm.Handle, Nothing) : oSID.AddSIDToGraph() : oSID.Dock = DockStyle.Fill
            oSID.ListStrategies(Bars(12), 11)
            Assert.Equal(1, oSID.ItemCount)
            Assert.Equal("Swing", CType(oSID.Controls(0), TreeView).Nodes(0).Text)
            Assert.Equal(-2, oSID.CurrentMaskSignal())
        End Using
    End Sub

End Class
