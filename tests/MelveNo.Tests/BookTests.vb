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

    ' A press and its release at (x, y) on the chart, the text label's input box (Add Text) answered with sText.
    Friend Shared Sub PlaceTextLabel(ByVal oChart As CChart, ByVal sText As String, ByVal x As Single, ByVal y As Single)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "Add Text")
                                 If frm Is Nothing Then Exit Sub
                                 tmr.Stop()
                                 frm.Controls.OfType(Of TextBox).First().Text = sText
                                 CType(frm.AcceptButton, Button).PerformClick()
                             End Sub
        tmr.Start()
        oChart.MouseDown(enuMouseButtons.enuLeftButton, 0, x, y)
        oChart.MouseUp(enuMouseButtons.enuLeftButton, 0, x, y)
        tmr.Dispose()
    End Sub

    ' A trend line drawn from the chart menu and a text label from the Drawing toolbar's text command on a chart of the
    ' book: opening the profile again gives the chart with both, each of its own kind, the line where it was (a press
    ' on its middle selects it) and the label with its text.
    <Fact>
    Public Sub ChartDrawingsAreSavedAndReloadedWithTheChartBook()
        Dim oCallback As IOTProcessCallback = OTUtility2016.modUtilityMain.goOTProcessCallback
        Dim sName As String = "G" & Guid.NewGuid.ToString("N").Substring(0, 8)
        oCallback.CmdRequest(enuCommandId.enuNewProfile, sName, enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQG.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt"}.Concat(
            Enumerable.Range(0, 20).Select(Function(i) #1/4/2021#.AddDays(i).ToString("MM\/dd\/yyyy") & "," & (10 + i) & "," & (11 + i) & "," & (9 + i) & "," & (10 + i) & ",1000,0")))
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQG', 'US', 'NYSE', 1)")
        oCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQG", enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        Application.DoEvents()
        Dim oChart As CChart = Chart("QQG").Chart, L As enuMouseButtons = enuMouseButtons.enuLeftButton
        Dim oPicture As IOTPicture = oChart
        Dim x1 As Single = oPicture.XUserToDev(oChart.DP.TBO(4), enuChartArea.enuChartAreaPrice), y1 As Single = oPicture.YUserToDev(14, enuChartArea.enuChartAreaPrice)
        Dim x2 As Single = oPicture.XUserToDev(oChart.DP.TBO(14), enuChartArea.enuChartAreaPrice), y2 As Single = oPicture.YUserToDev(24, enuChartArea.enuChartAreaPrice)
        oChart.ChartMenuClick("", "mnuSegment")
        oChart.MouseDown(L, 0, x1, y1) : oChart.MouseMove(L, 0, x2, y2) : oChart.MouseUp(L, 0, x2, y2)
        OTToolbars2016.modMain.goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawText)
        PlaceTextLabel(oChart, "Gap", x1, y2)
        Assert.Equal(2, oChart.Graphs.Count)
        oCallback.CmdRequest(enuCommandId.enuOpenProfile, sName, enuProcessRequire.None)
        oCallback.ProcessCommands(True, True)
        Application.DoEvents()
        oChart = Chart("QQG").Chart
        Assert.NotSame(oPicture, oChart)
        Dim oLine As IOTGraph = oChart.Graphs.Single(Function(g) TypeOf g Is OTGraphs2016.CDrawTrendline)
        Assert.Equal(enuGraphType.enuGraphTypeSegment, oLine.Type)
        Assert.Contains("Gap", System.Text.Encoding.UTF8.GetString(CType(oChart.Graphs.Single(Function(g) TypeOf g Is OTGraphs2016.CDrawText).GetSettings(), Byte())))
        oPicture = oChart
        oChart.MouseDown(L, 0, (oPicture.XUserToDev(oChart.DP.TBO(4), enuChartArea.enuChartAreaPrice) + oPicture.XUserToDev(oChart.DP.TBO(14), enuChartArea.enuChartAreaPrice)) / 2,
                         oPicture.YUserToDev(19, enuChartArea.enuChartAreaPrice))
        Assert.Same(oLine, oChart.SelectedGraph)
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

    ' The editor's check for changes in a ProfitView folder without a settings file yet (no default trend): the copy
    ' with a trend added differs from the one without, so the edit is kept.
    <Fact>
    Public Sub DynamicTrendAddedInAFolderWithoutSettingsCountsAsAChange()
        Dim sTemp As String = IO.Path.Combine(IO.Path.GetTempPath(), "pv_" & Guid.NewGuid.ToString("N"))
        Dim oEdited As New CDynamicTrendManager, oLive As New CDynamicTrendManager
        oEdited.Load(sTemp)
        oLive.Load(sTemp)
        oEdited.Add(New CDynamicTrend("Swing", "Close", "", 0, 1, 0, CIndicatorLibBase.enuDynamicTrendMethod.dtrRecent))
        Assert.NotEqual(0, oEdited.CompareTo(oLive))
    End Sub

    ' A ProfitView with its own scale (a fractional minimum and maximum) saved where numbers take a decimal comma: the
    ' folder loaded again gives the same scale.
    <Fact>
    Public Sub DynamicTrendScaleSavedUnderADecimalCommaIsReloaded()
        Dim sTemp As String = IO.Path.Combine(IO.Path.GetTempPath(), "pv_" & Guid.NewGuid.ToString("N"))
        Dim oSaved As New CDynamicTrendManager, oLoaded As New CDynamicTrendManager
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        oSaved.Load(sTemp)
        oSaved.Add(New CDynamicTrend("Swing", "Close", "", 0, 1, 0, CIndicatorLibBase.enuDynamicTrendMethod.dtrRecent) With {.AutomaticScaling = False, .MinimumValue = 0.5!, .MaximumValue = 2.5!})
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            oSaved.Save()
            oLoaded.Load(sTemp)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
        End Try
        Assert.Equal(0.5!, oLoaded.Trend("Swing").MinimumValue)
        Assert.Equal(2.5!, oLoaded.Trend("Swing").MaximumValue)
    End Sub

End Class
