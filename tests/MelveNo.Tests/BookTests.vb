Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' The chart book of the running program (StartTests' program; these run before it closes): its pages and their charts
' saved to the profile and brought back. In a collection named as the menu tests' (StartLastOrderer): after the tests
' that want no program's window open.
<Collection("Book.MenuTests")>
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

    ' A ProfitView (dynamic trend) edited in the manager's editor: its properties changed, the editor saved; the
    ' program's manager reads it back from its file.
    <Fact>
    Public Sub DynamicTrendEditedInTheEditorIsSavedAndReloaded()
        Dim oManager As CDynamicTrendManager = CType(OTUtility2016.modUtilityMain.goDynamicTrendManager, CDynamicTrendManager)
        Dim sPath As String = oManager.Path, sTemp As String = IO.Path.Combine(IO.Path.GetTempPath(), "pv_" & Guid.NewGuid.ToString("N"))
        oManager.Load(sTemp)
        oManager.Add(New CDynamicTrend("Swing", "Close", "", 0, 1, 0, CIndicatorLibBase.enuDynamicTrendMethod.dtrRecent))
        oManager.Save()
        Dim nStep As Integer
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                                 If nStep > 2 OrElse frm Is Nothing OrElse frm.GetType() IsNot If(nStep = 1, GetType(frmDynamicTrendProperties), GetType(frmDynamicTrend)) Then Exit Sub
                                 If nStep = 1 Then frm.Controls.Find("txtPeriodsPerSegment", True)(0).Text = "7"
                                 frm.BeginInvoke(New Action(AddressOf CType(frm.Controls.Find({"cmdProperties", "cmdOK", "cmdSave"}(nStep), True)(0), Button).PerformClick))
                                 nStep += 1
                             End Sub
        tmr.Start()
        Dim bSaved As Boolean = oManager.Edit()
        tmr.Dispose()
        Dim nSegments As Integer = OTUtility2016.modUtilityMain.goDynamicTrendManager.Trend("Swing").Segments
        OTUtility2016.modUtilityMain.goDynamicTrendManager.Load(sPath)
        Assert.True(bSaved)
        Assert.Equal(3, nStep)
        Assert.Equal(7, nSegments)
    End Sub

End Class
