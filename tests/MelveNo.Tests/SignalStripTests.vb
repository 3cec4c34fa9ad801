Imports System.Windows.Forms
Imports MelveNo
Imports Xunit

' The chart's signal strip (ctlSID) in the running program (on the program StartTests starts)
Public Class SignalStripTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ' The Chart Date toolbar's bar a step back draws the chart up to the bar before the last; the strip below it ends at
    ' that bar too, not at the latest
    <Fact>
    Public Sub StripEndsAtTheBarTheChartDateToolbarSets()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSD")
        Assert.Equal(2, frm.oSID.RightTBO)
        OTToolbars2016.modMain.goToolBars.Activate("Chart Date", 400)
        CType(Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = "frmTBChartDate").Controls.Find("hscDate", True)(0), HScrollBar).Value = 1
        Assert.Equal(1, frm.Chart.EndRec)
        Assert.Equal(frm.Chart.DP.TBO(1), frm.oSID.RightTBO)
    End Sub

    ' A chart drawing two of its three bars has a strip of two slots, the first under the chart's first drawn bar
    <Fact>
    Public Sub StripHasASlotForEachBarTheChartDraws()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSS")
        frm.ChartDays = 2
        frm.ChartDate = frm.LastBarDate
        Assert.Equal(frm.Chart.DP.TBO(frm.Chart.StartRec), frm.oSID.RightTBO - CInt(frm.oSID.NumDays))
    End Sub

    ' The Chart Date toolbar's step lists the strip again and paints it at once, not only when another window is dragged
    ' across it
    <Fact>
    Public Sub StripIsPaintedWhenTheChartDateToolbarSteps()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSP"), bPainted As Boolean
        OTToolbars2016.modMain.goToolBars.Activate("Chart Date", 400)
        Application.DoEvents()
        AddHandler frm.oSID.Paint, Sub() bPainted = True
        CType(Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = "frmTBChartDate").Controls.Find("hscDate", True)(0), HScrollBar).Value = 1
        Application.DoEvents()
        Assert.True(bPainted)
    End Sub

End Class
