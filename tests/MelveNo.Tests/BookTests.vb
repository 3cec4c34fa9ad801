Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' The chart book of the running program (StartTests' program; these run before it closes): its pages and their charts
' saved to the profile and brought back.
Public Class BookTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Function Book() As CBook
        Return CType(GetType(CBook).Assembly.GetType("MelveNo.modMain").GetField("goChartBook").GetValue(Nothing), CBook)
    End Function

    Private Shared Function Chart(ByVal sSymbol As String) As frmChart
        Return StartTests.moMain.MdiChildren.OfType(Of frmChart).FirstOrDefault(Function(f) f.Symbol = sSymbol AndAlso f.Visible)
    End Function

    ' A chart opened on the first page and a page added from the chart book toolbar: opening the profile again gives
    ' both pages, and the chart reopened on its page.
    <Fact>
    Public Sub ChartBookPagesAndTheirChartsAreSavedAndReloaded()
        Dim oCallback As IOTProcessCallback = OTUtility2016.modUtilityMain.goOTProcessCallback
        Dim sName As String = "B" & Guid.NewGuid.ToString("N").Substring(0, 8)
        oCallback.CmdRequest(enuCommandId.enuNewProfile, sName, enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQB.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt",
            "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQB', 'US', 'NYSE', 1)")
        oCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQB", enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        Application.DoEvents()
        Assert.NotNull(Chart("QQB"))
        OTToolbars2016.modMain.goToolbarExecute.ChartBookNewTab("Tech")
        oCallback.CmdRequest(enuCommandId.enuOpenProfile, sName, enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        Application.DoEvents()
        Assert.Equal(2, Book().NumTabs)
        Assert.Equal("Tech", Book().Pages(2).TabCaption)
        Assert.Equal(1, Book().CurrentTab)
        Assert.NotNull(Chart("QQB"))
    End Sub

End Class
