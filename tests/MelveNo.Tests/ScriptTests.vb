Imports System.Drawing
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' The formula language's scripts in the running program (on the program StartTests starts): a quick indicator typed
' in the chart's Add Quick Indicator dialog, and Edit > OmniLanguage's licence check.
Public Class ScriptTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Function Bars() As COTDPBase
        Dim afC() As Single = {10, 12, 14, 12, 10, 12, 14}
        Dim oDP As New COTDPBase
        oDP.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing, Nothing)
        oDP.SetPriceArr(7, afC, afC.Select(Function(f) f + 1).ToArray(), afC.Select(Function(f) f - 1).ToArray(), afC, Enumerable.Repeat(1000.0F, 7).ToArray(), Enumerable.Range(0, 7).Select(Function(i) #1/5/2015#.AddDays(i)).ToArray(), Nothing)
        Return oDP
    End Function

    ' Chart right-click > Add Quick Indicator: "(High + Low) / 2 + Close" over the prices is saved as a script,
    ' compiled by the IDE and plotted over the prices, one value a bar.
    <Fact>
    Public Sub QuickIndicatorTypedInTheDialogIsPlottedOverThePrices()
        Dim oCtl As New ctlChart With {.Size = New Size(600, 400)}
        oCtl.Chart.Template = New CChartTemplateMgr().DefaultTemplateObj
        oCtl.Chart.SetData(Bars())
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As frmAddQuickIndicator = Application.OpenForms.OfType(Of frmAddQuickIndicator).FirstOrDefault()
                                 If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                                 tmr.Stop()
                                 frm.Controls.Find("txtName", True)(0).Text = "MidPlusClose"
                                 frm.Controls.Find("grpIndicatorFormula", True)(0).Controls.Cast(Of Control).First(Function(c) c.GetType().Name = "TextEditorControl").Text = "(High + Low) / 2 + Close"
                                 CType(frm.Controls.Find("optPlotInPricePane", True)(0), RadioButton).Checked = True
                                 CType(frm.Controls.Find("cmdAdd", True)(0), Button).PerformClick()
                             End Sub
        tmr.Start()
        Dim sFile As String = OTUtility2016.AppPath() & "\VBA\QuickIndicator\MidPlusClose.txt"
        Try
            oCtl.Chart.ChartMenuClick("", "mnuAddQuickIndicator")
            Assert.True(IO.File.Exists(sFile))
        Finally
            tmr.Dispose()
            IO.File.Delete(sFile)
        End Try
        Dim oPlot As IOTSystemPlotEx = oCtl.Chart.Plots.Single()
        Assert.Equal(enuPCDChartZone.enuChartZonePricePlot, CType(oPlot.PlotArea, enuPCDChartZone))
        Dim oItem As CSystemPlotBase.CPlotItem = CType(oPlot, CSystemPlotBase).Items.Single()
        Assert.Equal(CSystemPlotBase.enuPlotItemKind.PriceIndicator, oItem.nKind)
        Assert.Equal({20.0F, 24, 28, 24, 20, 24, 28}, oItem.afValues)
    End Sub

    ' Edit > OmniLanguage (the script window) stays behind its licence check: without the PRO edition it can't be clicked.
    <Fact>
    Public Sub EditOmniLanguageStaysDisabledWithoutPro()
        Dim oItem As ToolStripMenuItem = CType(GetType(mdiMain).GetProperty("mnuEditOmniLanguage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(StartTests.moMain), ToolStripMenuItem)
        Assert.False(oItem.Enabled)
    End Sub

End Class
