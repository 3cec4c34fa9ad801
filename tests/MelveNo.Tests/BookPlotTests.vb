Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' A chart of the running program (StartTests' program) and its own plots, saved with the chart book. In the chart
' book tests' collection (after the tests that want no program's window open).
<Collection("Book.MenuTests")>
Public Class BookPlotTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Function Chart(ByVal sSymbol As String) As frmChart
        Return StartTests.moMain.MdiChildren.OfType(Of frmChart).FirstOrDefault(Function(f) f.Symbol = sSymbol AndAlso f.Visible)
    End Function

    ' A new profile (named sPrefix and a number) whose focus list holds sSymbol (two bars), its chart opened; its name
    Private Shared Function ProfileWithChart(ByVal sPrefix As String, ByVal sSymbol As String) As String
        Dim oCallback As IOTProcessCallback = OTUtility2016.modUtilityMain.goOTProcessCallback
        Dim sName As String = sPrefix & Guid.NewGuid.ToString("N").Substring(0, 8)
        oCallback.CmdRequest(enuCommandId.enuNewProfile, sName, enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), sSymbol & ".csv"), {"Date,Open,High,Low,Close,Volume,OpenInt",
            "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('" & sSymbol & "', 'US', 'NYSE', 1)")
        oCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, sSymbol, enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        Application.DoEvents()
        Return sName
    End Function

    ' The profile sName opened again
    Private Shared Sub OpenAgain(ByVal sName As String)
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuOpenProfile, sName, enuProcessRequire.None)
        OTUtility2016.modUtilityMain.goOTProcessCallback.ProcessCommands(True, True)
        Application.DoEvents()
    End Sub

    ' An indicator added from the chart's right-click menu goes into the chart's own template, which the chart book
    ' saves with the chart: opening the profile again gives the chart with the indicator.
    <Fact>
    Public Sub IndicatorAddedFromTheChartMenuIsSavedWithTheChartBook()
        Dim sName As String = ProfileWithChart("P", "QQP")
        Chart("QQP").Chart.ChartMenuClick("mnuAddIndicator", "Bollinger Bands")
        OpenAgain(sName)
        Assert.Contains(Chart("QQP").Chart.Plots, Function(p) p.GetChild() IsNot Nothing AndAlso CType(p.GetChild(), CPlottableBase).Name = "Bollinger Bands")
    End Sub

    ' A quick indicator (chart menu > Add Quick Indicator) is kept with the chart as the other plots are: it stays when
    ' the Chart Options toolbar's dialog closes unchanged and comes back when the profile is opened again, its name (with
    ' an "80" in it) kept as typed.
    <Fact>
    Public Sub QuickIndicatorStaysWithTheChartThroughChartOptionsAndTheProfileOpenedAgain()
        Dim sProfile As String = ProfileWithChart("Q", "QQI"), sName As String = sProfile & "80"
        Dim sFile As String = OTUtility2016.AppPath() & "\VBA\QuickIndicator\" & sName & ".txt"
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frmQuick As frmAddQuickIndicator = Application.OpenForms.OfType(Of frmAddQuickIndicator).FirstOrDefault(Function(f) f.Visible)
                                 If frmQuick IsNot Nothing Then
                                     frmQuick.Controls.Find("txtName", True)(0).Text = sName
                                     frmQuick.Controls.Find("grpIndicatorFormula", True)(0).Controls.Cast(Of Control).First(Function(c) c.GetType().Name = "TextEditorControl").Text = "Close * 2"
                                     CType(frmQuick.Controls.Find("cmdAdd", True)(0), Button).PerformClick()
                                 End If
                                 Dim frmOptions As Form = Application.OpenForms.OfType(Of frmChartOptions).FirstOrDefault(Function(f) f.Visible)
                                 If frmOptions IsNot Nothing Then frmOptions.Close()
                             End Sub
        tmr.Start()
        Try
            Chart("QQI").Chart.ChartMenuClick("", "mnuAddQuickIndicator")
            OTToolbars2016.modMain.goToolbarExecute.ViewChartOptions()
            Assert.Contains(Chart("QQI").Chart.Plots, Function(p) p.Name = sName)
            OpenAgain(sProfile)
            Assert.Contains(Chart("QQI").Chart.Plots, Function(p) p.Name = sName)
        Finally
            tmr.Dispose()
            IO.File.Delete(sFile)
        End Try
    End Sub

End Class
