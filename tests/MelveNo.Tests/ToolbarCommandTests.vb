Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports OTUtility2016.modUtilityMain
Imports Xunit

' The Date Advance and Patterns toolbars' buttons and Debug > Pattern Manager Tool in the running program (on the
' program StartTests starts)
Public Class ToolbarCommandTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Sub Raise(ByVal oSource As Object, ByVal sOnEvent As String, ByVal oArgs As EventArgs)
        oSource.GetType().GetMethod(sOnEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oSource, {oArgs})
    End Sub

    Private Shared Function ToolbarControl(ByVal sForm As String, ByVal sControl As String) As Control
        Return Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = sForm).Controls.Find(sControl, True)(0)
    End Function

    Private Shared Sub NewProfile()
        goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "P" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
    End Sub

    ' A quick chart of a symbol of a new profile over three bars (5 to 7 January 2021), the active chart
    Friend Shared Function OpenChart(ByVal sSymbol As String) As frmChart
        NewProfile()
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), sSymbol & ".csv"), {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0", "01/07/2021,11.75,12.5,11,12,1200,0"})
        goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('" & sSymbol & "', 'US', 'NYSE', 1)")
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, sSymbol, enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
        Return StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = sSymbol)
    End Function

    ' The Chart Date toolbar follows the active chart's bars; its bar a step back has the chart drawn up to the bar
    ' before the last, whose date it shows
    <Fact>
    Public Sub ChartDateBarDrawsTheActiveChartUpToItsBar()
        Dim frm As frmChart = OpenChart("QQC")
        OTToolbars2016.modMain.goToolBars.Activate("Chart Date", 400)
        Dim hsc As HScrollBar = CType(ToolbarControl("frmTBChartDate", "hscDate"), HScrollBar)
        Assert.Equal(2, hsc.Maximum)
        hsc.Value = 1
        Assert.Equal(1, frm.Chart.EndRec)
        Assert.Equal("01/06/2021", ToolbarControl("frmTBChartDate", "cmdDate").Text)
    End Sub

    ' A date typed in the Chart Date toolbar's date button (its dialog answered)
    Private Shared Sub TypeChartDate(ByVal sDate As String)
        EditMenuTests.Answering(New Dictionary(Of String, Action(Of Form)) From {{"Chart Date", Sub(f)
                                                                                                  f.Controls.Find("txtInput", True)(0).Text = sDate
                                                                                                  CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                                                                              End Sub}},
                                Sub() Raise(ToolbarControl("frmTBChartDate", "cmdDate"), "OnClick", EventArgs.Empty))
    End Sub

    ' In a lab session (Mode > Lab from 01/06/2021) the Chart Date toolbar reaches the lab date's bar and no further: its
    ' bar ends there and at its end draws the chart up to that bar, and a later date typed draws it up to that bar too
    <Fact>
    Public Sub ChartDateToolbarStopsAtTheLabDate()
        Dim frm As frmChart = OpenChart("QDL")
        MenuTests.SwitchMode(enuMode.REAL_MODE)
        MenuTests.StartLab("01/06/2021")
        Try
            OTToolbars2016.modMain.goToolBars.Activate("Chart Date", 400)
            Dim hsc As HScrollBar = CType(ToolbarControl("frmTBChartDate", "hscDate"), HScrollBar)
            hsc.Value = 0
            hsc.Value = hsc.Maximum
            Assert.Equal(1, frm.Chart.EndRec)
            Assert.Equal("01/06/2021", ToolbarControl("frmTBChartDate", "cmdDate").Text)
            TypeChartDate("01/07/2021")
            Assert.Equal(1, frm.Chart.EndRec)
        Finally
            MenuTests.SwitchMode(enuMode.REAL_MODE) : goGlobals.LabModeBegin = False
        End Try
    End Sub

    ' A date typed in the Chart Date toolbar draws the chart up to it; the toolbar shows it and its arrow steps back from it
    <Fact>
    Public Sub ChartDateTypedIsShownByTheToolbar()
        Dim frm As frmChart = OpenChart("QDT")
        OTToolbars2016.modMain.goToolBars.Activate("Chart Date", 400)
        TypeChartDate("01/06/2021")
        Assert.Equal(1, frm.Chart.EndRec)
        Assert.Equal("01/06/2021", ToolbarControl("frmTBChartDate", "cmdDate").Text)
        Dim hsc As HScrollBar = CType(ToolbarControl("frmTBChartDate", "hscDate"), HScrollBar)
        hsc.Value -= 1
        Assert.Equal(0, frm.Chart.EndRec)
    End Sub

    ' The Drawing toolbar's Edit Properties opens the settings of the active chart's selected drawing (a segment just
    ' drawn), as the chart menu's Properties does: the width chosen there is the segment's
    <Fact>
    Public Sub DrawingPropertiesButtonEditsTheSelectedDrawing()
        Dim frm As frmChart = OpenChart("QQE")
        Dim oPicture As IOTPicture = frm.Chart, L As enuMouseButtons = enuMouseButtons.enuLeftButton
        Dim x1 As Single = oPicture.XUserToDev(frm.Chart.DP.TBO(0), enuChartArea.enuChartAreaPrice), y1 As Single = oPicture.YUserToDev(10.5, enuChartArea.enuChartAreaPrice)
        Dim x2 As Single = oPicture.XUserToDev(frm.Chart.DP.TBO(2), enuChartArea.enuChartAreaPrice), y2 As Single = oPicture.YUserToDev(12, enuChartArea.enuChartAreaPrice)
        frm.Chart.ChartMenuClick("", "mnuSegment")
        frm.Chart.MouseDown(L, 0, x1, y1) : frm.Chart.MouseMove(L, 0, x2, y2) : frm.Chart.MouseUp(L, 0, x2, y2)
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick,
            Sub()
                Dim oDlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "TrendLine Settings")
                If oDlg Is Nothing Then Exit Sub
                oTimer.Stop()
                CType(oDlg.Controls.Find("UdLineWidth", True)(0), NumericUpDown).Value = 3
                CType(oDlg.Controls.Find("cmdOK", True)(0), Button).PerformClick()
            End Sub
        oTimer.Start()
        OTToolbars2016.modMain.goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawProp)
        oTimer.Dispose()
        Assert.Equal(3, CInt(frm.Chart.Graphs.Single().GetProperties(101)))
    End Sub

    ' The Chart Options toolbar's button opens the options of the active chart's template; closed, they are kept in it and
    ' the chart is drawn in them (the Reversed scheme's black background)
    <Fact>
    Public Sub ChartOptionsButtonEditsTheActiveChartsTemplate()
        Dim frm As frmChart = OpenChart("QQO")
        frm.Chart.Template = New CChartTemplateMgr().GetTemplate("TB" & Guid.NewGuid.ToString("N").Substring(0, 8), True)
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick,
            Sub()
                Dim oDlg As Form = Application.OpenForms.OfType(Of frmChartOptions).FirstOrDefault()
                If oDlg Is Nothing Then Exit Sub
                oTimer.Stop()
                CType(oDlg.Controls.Find("chkShowStops", True)(0), CheckBox).Checked = True
                oDlg.Controls.Find("cmbColorScheme", True)(0).Text = CType(oDlg, frmChartOptions).enuChartColorSchemeToString(enuChartColorScheme.enuChartColorSchemeReversed)
                oDlg.Close()
            End Sub
        oTimer.Start()
        OTToolbars2016.modMain.goToolBars.Activate("Chart Options", 400)
        Raise(ToolbarControl("frmTBChartOptions", "cmdChartOptSmall"), "OnClick", EventArgs.Empty)
        Assert.True(CType(frm.Chart.Template, CChartTemplate).ShowStops)
        Assert.Equal(Drawing.Color.Black.ToArgb, frm.Controls.OfType(Of ctlChart).First.BackColor.ToArgb)
    End Sub

    ' The Periodicity toolbar lists the profile's data periods (when it opens and when Edit > Data Periods adds one);
    ' the period chosen draws the active chart in it (its three days of one week a single weekly bar)
    <Fact>
    Public Sub PeriodicityBarListsTheProfilesPeriodsAndDrawsTheActiveChartInTheOneChosen()
        Dim frm As frmChart = OpenChart("QQW")
        OTToolbars2016.modMain.goToolBars.Activate("Periodicity", 400)
        Dim cmb As ComboBox = ToolbarControl("frmTBPeriodicity", "ctlCmbPC1").Controls.OfType(Of ComboBox).Single()
        Assert.Equal(1, cmb.Items.Count)
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick,
            Sub()
                Dim oDlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "Add Data Period")
                If oDlg Is Nothing Then Exit Sub
                oTimer.Stop()
                oDlg.Controls.OfType(Of ComboBox).First().SelectedItem = enuPeriodicity.enuPeriodWeekly
                CType(oDlg.AcceptButton, Button).PerformClick()
            End Sub
        oTimer.Start()
        goOTProcessCallback.ViewDataPeriod()
        oTimer.Dispose()
        Assert.Equal(2, cmb.Items.Count)
        cmb.SelectedIndex = 1
        Try
            Assert.Equal(enuPeriodicity.enuPeriodWeekly, frm.Periodicity)
            Assert.Equal(1, frm.Chart.DP.NumRec)
            Assert.Equal(12.5F, CType(frm.Chart.DP, CNSDPBase).High(0))
        Finally
            cmb.SelectedIndex = 0
        End Try
    End Sub

    ' A period typed in the Periodicity toolbar that the profile lacks (Weekly, no Edit > Data Periods) has the program
    ' say so; the chart, the main period and the list stay as they were, and no error is logged
    <Fact>
    Public Sub PeriodicityBarRefusesAPeriodTheProfileLacks()
        Dim frm As frmChart = OpenChart("QQWK")
        OTToolbars2016.modMain.goToolBars.Activate("Periodicity", 400)
        Dim cmb As ComboBox = ToolbarControl("frmTBPeriodicity", "ctlCmbPC1").Controls.OfType(Of ComboBox).Single()
        Dim asItems() As String = cmb.Items.Cast(Of String).ToArray()
        modOTError.ResetError()
        cmb.Text = "Weekly"
        Assert.Contains("Edit > Data Periods", FocusListTests.MessageOf(Sub() Raise(cmb, "OnKeyDown", New KeyEventArgs(Keys.Enter))))
        Assert.Equal(enuPeriodicity.enuPeriodDaily, frm.Periodicity)
        Assert.Equal(3, frm.Chart.DP.NumRec)
        Assert.Equal(enuPeriodicity.enuPeriodDaily, goGlobals.MainPeriodicity)
        Assert.Equal(asItems, cmb.Items.Cast(Of String).ToArray())
        Assert.Equal(asItems(0), cmb.Text)
        Assert.False(modOTError.ErrorOccurred())
    End Sub

    ' The Strategies toolbar lists the strategies of the profile opened, its best one chosen
    <Fact>
    Public Sub StrategiesBarListsTheStrategiesOfTheProfileOpened()
        NewProfile()
        Dim sStrategy As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim sPath As String = IO.Path.Combine(OTVotingEngine2016.CStrategyManager.StrategyFolder, sStrategy & OTVotingEngine2016.CStrategyManager.STRATEGY_EXT)
        IO.Directory.CreateDirectory(OTVotingEngine2016.CStrategyManager.StrategyFolder)
        Call New OTVotingEngine2016.CStrategyMain With {.Name = sStrategy}.SaveSettings(sPath, False)
        Try
            Using oIni As New OTUtility2016.CIni(goProfile.ProfileDatabase, "INI")
                oIni.SaveData("Strategies", sStrategy, True)
            End Using
            goOTProcessCallback.CmdRequest(enuCommandId.enuOpenProfile, goProfile.Name, enuProcessRequire.None)
            goOTProcessCallback.ProcessCommands(True, True)
            OTToolbars2016.modMain.goToolBars.Activate("Strategies", 400)
            Dim cmb As ComboBox = CType(ToolbarControl("frmTBStrategy", "cmbStrategy"), ComboBox)
            Assert.Equal({"All Strategies", sStrategy}, cmb.Items.Cast(Of String).ToArray())
            Assert.Equal(sStrategy, cmb.Text)
        Finally
            IO.File.Delete(sPath)
        End Try
    End Sub

    ' The Chart Periods toolbar follows the chart activated: its bar runs over the chart's bars and shows how many are
    ' drawn; a step back draws (and shows) one bar less; it shows the bars Chart Months and the wheel's zoom draw too. The
    ' month button pressed stays checked until the wheel changes the bars, so the same button pressed again draws its months
    <Fact>
    Public Sub ChartPeriodsBarFollowsTheActiveChartsBars()
        Dim frm As frmChart = OpenChart("QQN")
        OTToolbars2016.modMain.goToolBars.Activate("Chart Periods", 400)
        Raise(frm, "OnActivated", EventArgs.Empty)
        Dim hsc As HScrollBar = CType(ToolbarControl("frmTBChartPeriods", "hscPeriods"), HScrollBar)
        Assert.Equal(3, hsc.Maximum)
        Assert.Equal("3", ToolbarControl("frmTBChartPeriods", "cmdPeriods").Text)
        hsc.Value = 2
        Assert.Equal(2, frm.ChartDays)
        Assert.Equal("2", ToolbarControl("frmTBChartPeriods", "cmdPeriods").Text)
        OTToolbars2016.modMain.goToolBars.Activate("Chart Months", 400)
        Dim opt6 As RadioButton = CType(ToolbarControl("frmTBChartMonths", "opt6"), RadioButton)
        opt6.Checked = True
        Assert.Equal("3", ToolbarControl("frmTBChartPeriods", "cmdPeriods").Text)
        Assert.True(opt6.Checked)
        Raise(frm.Controls("mctlChart"), "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 10, 10, 120))
        Assert.Equal("2", ToolbarControl("frmTBChartPeriods", "cmdPeriods").Text)
        opt6.Checked = True
        Assert.Equal("3", ToolbarControl("frmTBChartPeriods", "cmdPeriods").Text)
    End Sub

    ' Without a TradeScope licence the TradeScope toolbar's command opens no TradeScope dialog on the active chart
    <Fact>
    Public Sub TradeScopeEditStaysUnderItsLicence()
        OpenChart("QQT")
        Dim bOpened As Boolean, oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub() If Application.OpenForms.OfType(Of frmTradeScopeSettings).Any() Then bOpened = True : oTimer.Stop() : Application.OpenForms.OfType(Of frmTradeScopeSettings).First().Close()
        oTimer.Start()
        OTToolbars2016.modMain.goToolbarExecute.TradeScopesEditTradeScope()
        Application.DoEvents()
        oTimer.Stop()
        Assert.False(bOpened)
    End Sub

    ' In a lab session the button moves the market date to the next bar, and the charts are drawn up to it; the Chart Date
    ' toolbar shows that date, not the one before
    <Fact>
    Public Sub AdvanceDateButtonMovesTheLabMarketDateABar()
        Dim frm As frmChart = OpenChart("QQV")
        goGlobals.LabMarketDate = #1/5/2021#
        goGlobals.LabModeBegin = True
        Try
            OTToolbars2016.modMain.goToolBars.Activate("Chart Date", 400)
            OTToolbars2016.modMain.goToolBars.Activate("Date Advance", 400)
            Raise(ToolbarControl("frmTBAdvanceDate", "cmdAdvance"), "OnClick", EventArgs.Empty)
            Assert.Equal(#1/6/2021#, goGlobals.LabMarketDate)
            Assert.Equal("01/06/2021", ToolbarControl("frmTBAdvanceDate", "txtDate").Text)
            Assert.Equal(1, frm.Chart.EndRec)
            Assert.Equal("01/06/2021", ToolbarControl("frmTBChartDate", "cmdDate").Text)
        Finally
            goGlobals.LabModeBegin = False
        End Try
    End Sub

    ' A power button has the open charts plotted again over their data read again (a bar added to the file shows)
    <Fact>
    Public Sub PatternPowerButtonReloadsTheCharts()
        NewProfile()
        Dim sFile As String = IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQP.csv")
        IO.File.WriteAllLines(sFile, {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQP', 'US', 'NYSE', 1)")
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQP", enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
        Dim frm As frmChart = StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQP")
        Assert.Equal(2, frm.Chart.DP.NumRec)
        IO.File.AppendAllLines(sFile, {"01/07/2021,11.75,12.5,11,12,1200,0"})
        OTToolbars2016.modMain.goToolBars.Activate("Patterns", 400)
        CType(ToolbarControl("frmTBPatternPower", "chkPower3"), CheckBox).Checked = True
        Assert.Equal(3, frm.Chart.DP.NumRec)
    End Sub

    ' The tool (over the 009 walk-forward object the menu creates) finds the pattern libraries' patterns on a file's
    ' bars (a symbol of the open profile): 25 bars trading 99 to 101, then 104 to 106 from the 13th (a gap up)
    <Fact>
    Public Sub PatternManagerToolFindsTheGapOnASymbolsBars()
        Dim asLines As New List(Of String) From {"Date,Open,High,Low,Close,Volume,OpenInt"}
        For i As Integer = 0 To 24
            Dim f As Single = If(i < 12, 99, 104)
            asLines.Add(String.Format("{0:MM/dd/yyyy},{1},{2},{3},{4},1000,0", #1/5/2015#.AddDays(i), f + 0.5, f + 2, f, f + 1.5))
        Next
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQG.csv"), asLines)
        NewProfile()
        CType(GetType(mdiMain).GetProperty("mnuDebugPatternManagerTool", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(StartTests.moMain), ToolStripMenuItem).PerformClick()
        Dim frm As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.Text = "Pattern Manager Tool")
        Dim colControls As List(Of Control) = frm.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control).Concat({c})).ToList()
        colControls.OfType(Of TextBox).First().Text = "QQG"
        colControls.OfType(Of Button).First().PerformClick()
        Dim oFound As ListViewItem = colControls.OfType(Of ListView).First().Items.Cast(Of ListViewItem).First(Function(o) o.Text = "CPatternGap")
        frm.Close()
        Assert.Equal(#1/17/2015#.ToShortDateString(), oFound.SubItems(1).Text)
    End Sub

End Class
