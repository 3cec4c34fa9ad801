Imports System.Windows.Forms
Imports MelveNo
Imports OTUtility2016.modUtilityMain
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

    ' A chart opened in a lab session is drawn up to the lab date, not to its latest bar; its strip ends there too
    <Fact>
    Public Sub ChartOpenedInLabModeEndsAtTheLabDate()
        goGlobals.LabMarketDate = #1/6/2021#
        goGlobals.LabModeBegin = True
        Try
            Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSL")
            Assert.Equal(#1/6/2021#, frm.ChartDate)
            Assert.Equal(frm.Chart.DP.TBO(1), frm.oSID.RightTBO)
        Finally
            goGlobals.LabModeBegin = False
        End Try
    End Sub

End Class
