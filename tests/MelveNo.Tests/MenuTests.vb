Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' The running program's other menu groups, status-bar panel menu, tool pads, timers and toolbars, used as a user
' does (on the program StartTests starts; these run before it closes the program)
Public Class MenuTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Function Member(Of T)(ByVal sName As String) As T
        Return CType(GetType(mdiMain).GetProperty(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(StartTests.moMain), T)
    End Function

    Private Shared Sub Raise(ByVal oSource As Object, ByVal sOnEvent As String, ByVal oArgs As EventArgs)
        oSource.GetType().GetMethod(sOnEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oSource, {oArgs})
    End Sub

    Private Shared Function OpenForm(ByVal sName As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = sName AndAlso f.Visible)
    End Function

    ' A command queued (here a mode change) runs when the command timer ticks
    Friend Shared Sub SwitchMode(ByVal nMode As enuMode)
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, nMode, enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Assert.Equal(nMode, OTUtility2016.modUtilityMain.goGlobals.Mode)
    End Sub

    <Fact>
    Public Sub ToolsOptionsOpensTheOptionsDialog()
        Dim bShown As Boolean
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 If OpenForm("frmOptions") Is Nothing Then Exit Sub
                                 bShown = True
                                 OpenForm("frmOptions").Close()
                             End Sub
        tmr.Start()
        Member(Of ToolStripMenuItem)("mnuToolsOptions").PerformClick()
        tmr.Dispose()
        Assert.True(bShown)
    End Sub

    ' Insert Panel adds an empty panel right after the one clicked
    <Fact>
    Public Sub StatusBarPanelMenuInsertsAPanelAfterTheClickedOne()
        Dim sbStatus As StatusStrip = Member(Of StatusStrip)("sbStatus")
        Dim oClicked As ToolStripItem = sbStatus.Items(1), nCount As Integer = sbStatus.Items.Count
        Raise(sbStatus, "OnItemClicked", New ToolStripItemClickedEventArgs(oClicked))
        Member(Of ToolStripMenuItem)("mnuSB_InsertPanel").PerformClick()
        Member(Of ContextMenuStrip)("mnuStatusbar").Hide()
        Assert.Equal(nCount + 1, sbStatus.Items.Count)
        Assert.Same(oClicked, sbStatus.Items(1))
        Assert.Equal(mdiMain.enumStatusBarType.OTSB_None, CType(sbStatus.Items(2).Tag, mdiMain.enumStatusBarType))
    End Sub

    ' A new installation's status bar (the options file the build ships): besides the process image, panels whose menu
    ' offers Remove Panel and the panel kinds; the local time panel shows the time, written each second
    <Fact>
    Public Sub StatusBarOfANewInstallationShowsTheLocalTime()
        Dim sbStatus As StatusStrip = Member(Of StatusStrip)("sbStatus")
        Dim oTime As ToolStripItem = sbStatus.Items.Cast(Of ToolStripItem).Single(Function(o) CType(o.Tag, mdiMain.enumStatusBarType) = mdiMain.enumStatusBarType.OTSB_LocalTime)
        Raise(sbStatus, "OnItemClicked", New ToolStripItemClickedEventArgs(oTime))
        Member(Of ContextMenuStrip)("mnuStatusbar").Hide()
        Assert.True(Member(Of ToolStripMenuItem)("mnuSB_RemovePanel").Enabled)
        Assert.True(Member(Of ToolStripMenuItem)("mnuSB_LocalTime").Checked)
        Dim sBefore As String = Format(Now, "Short Time")
        Raise(Member(Of Timer)("tmrPeriodicTasks"), "OnTick", EventArgs.Empty)
        Assert.Contains(oTime.Text, {sBefore, Format(Now, "Short Time")})
    End Sub

    ' Help > About (after the registration notice) shows the program's title and version
    <Fact>
    Public Sub HelpAboutShowsTheProgramsTitleAndVersion()
        Dim sInfo As String = Nothing
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToArray()
                                     If oForm.Text = "Registration" Then oForm.DialogResult = DialogResult.OK
                                     If TypeOf oForm Is frmAbout Then sInfo = oForm.Controls.OfType(Of Label).Single().Text : oForm.Close()
                                 Next
                             End Sub
        tmr.Start()
        Member(Of ToolStripMenuItem)("mnuHelpAbout").PerformClick()
        tmr.Dispose()
        Assert.StartsWith("MelveNo", sInfo)
        Assert.EndsWith("Version 22.3.26.0", sInfo)
    End Sub

    ' A right click on a tool pad opens the Toolbars dialog
    <Fact>
    Public Sub ToolPadRightClickOpensTheToolbarsDialog()
        Raise(Member(Of PictureBox)("picToolpadLeft"), "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
        Assert.NotNull(OpenForm("frmToolBars"))
        OpenForm("frmToolBars").Close()
    End Sub

    ' Exchange Info is offered at the start only, not while trading in Real mode
    <Fact>
    Public Sub EditMenuOffersExchangeInfoOnlyOutsideTheTradingModes()
        OTUtility2016.modUtilityMain.goGlobals.Mode = enuMode.STARTUP_MODE
        Member(Of ToolStripMenuItem)("mnuEdit").PerformClick()
        Assert.True(Member(Of ToolStripMenuItem)("mnuEditExchangeInfo").Enabled)
        SwitchMode(enuMode.REAL_MODE)
        Member(Of ToolStripMenuItem)("mnuEdit").PerformClick()
        Assert.False(Member(Of ToolStripMenuItem)("mnuEditExchangeInfo").Enabled)
    End Sub

    ' View > Mode Bar hides the mode bar and keeps the choice for the next start
    <Fact>
    Public Sub ViewModeBarTogglesTheModeBarAndKeepsTheChoice()
        Dim bVisible As Boolean = OTToolbars2016.modMain.goToolBars.ModeBarVis
        Member(Of ToolStripMenuItem)("mnuViewModeBar").PerformClick()
        Assert.Equal(Not bVisible, OTToolbars2016.modMain.goToolBars.ModeBarVis)
        Assert.Equal(Not bVisible, CBool(OTUtility2016.modUtilityMain.goGlobals.goIni.LoadData("Options", "ModeBar", bVisible)))
        Member(Of ToolStripMenuItem)("mnuViewModeBar").PerformClick()
    End Sub

    ' In Real mode the Windows toolbar's Cascade button lays the charts out as the Windows menu's Cascade does (after
    ' the menu's Tile Vertically), through the program's CToolbarExecute
    <Fact>
    Public Sub WindowsToolbarCascadesTheChartsInRealMode()
        SwitchMode(enuMode.REAL_MODE)
        OTToolbars2016.modMain.goToolBars.Activate("Windows", 400)
        Member(Of ToolStripMenuItem)("mnuWindowTileVertical").PerformClick()
        Assert.Equal(MdiLayout.TileVertical, StartTests.moMain.TileMode)
        CType(OpenForm("frmTBWindows").Controls.Find("optCascade", True)(0), RadioButton).Checked = True
        Assert.Equal(MdiLayout.Cascade, StartTests.moMain.TileMode)
    End Sub

    ' The mode bar's Game button switches the program's mode through its command queue
    <Fact>
    Public Sub ModeBarGameButtonSwitchesTheProgramsMode()
        OTToolbars2016.modMain.goToolBars.ModeBarVis = True
        Raise(OpenForm("frmTBModeBar").Controls.Find("chkGameMode", True)(0), "OnClick", EventArgs.Empty)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Assert.Equal(enuMode.GAME_MODE, OTUtility2016.modUtilityMain.goGlobals.Mode)
    End Sub

    ' Mode > Simulation shows the portfolio simulation of the open profile, which the simulation timer fits to the
    ' client area; another mode closes it
    <Fact>
    Public Sub ModeSimulationShowsThePortfolioSimulationOfTheProfile()
        Dim fSimulation As Func(Of Form) = Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "frmPortfolioSimulation" AndAlso f.Visible)
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "M" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        Member(Of ToolStripMenuItem)("mnuModeSimulation").Enabled = True
        Member(Of ToolStripMenuItem)("mnuModeSimulation").PerformClick()
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Raise(Member(Of Timer)("tmrSimulationMode"), "OnTick", EventArgs.Empty)
        Assert.Equal(CInt(OTToolbars2016.modMain.goToolBars.ClientAreaRight), fSimulation().Right)
        SwitchMode(enuMode.REAL_MODE)
        Assert.Null(fSimulation())
    End Sub

    ' File > Copy copies the open profile under the name typed and opens the copy
    <Fact>
    Public Sub FileCopyCopiesTheOpenProfileAndOpensTheCopy()
        Dim sCopy As String = "C" & Guid.NewGuid.ToString("N").Substring(0, 8)
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "O" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim oAsk As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "Copy Profile")
                                 If oAsk Is Nothing Then Exit Sub
                                 tmr.Stop()
                                 oAsk.Controls.OfType(Of TextBox).First().Text = sCopy
                                 CType(oAsk.AcceptButton, Button).PerformClick()
                             End Sub
        tmr.Start()
        Member(Of ToolStripMenuItem)("mnuFileCopy").Enabled = True
        Member(Of ToolStripMenuItem)("mnuFileCopy").PerformClick()
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        tmr.Dispose()
        Assert.Equal(sCopy, OTUtility2016.modUtilityMain.goProfile.Name)
        Assert.True(IO.File.Exists(OTUtility2016.modAppUtils.AppPath() & "\PROFILES\" & sCopy & ".otp"))
    End Sub

    ' Charts to reload while a process runs are reloaded (their data files read again) once it ends, through the
    ' message the main window posts itself
    <Fact>
    Public Sub ChartsReloadDeferredDuringAProcessAreReloadedWhenItEnds()
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "R" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Dim sData As String = IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQR.csv")
        IO.File.WriteAllLines(sData, {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQR', 'US', 'NYSE', 1)")
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQR", enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Application.DoEvents()
        IO.File.AppendAllLines(sData, {"01/07/2021,11.75,12.5,11,12.25,1200,0"})
        Dim oStatus As IOTProcessStatus = StartTests.moMain
        oStatus.ProcessIsDone = False
        StartTests.moMain.ProcessChartsWhenDone()
        oStatus.ProcessIsDone = True
        Application.DoEvents()
        Assert.Equal(3, StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQR").Chart.DP.NumRec)
    End Sub

    ' The Chart Months toolbar's 3-month button shows the active chart's bars of its last three months
    <Fact>
    Public Sub ChartMonthsToolbarShowsTheActiveChartsLastMonths()
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "H" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQM.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt",
            "01/04/2021,10,11,9,10,100,0", "02/01/2021,10,11,9,10,100,0", "03/01/2021,10,11,9,10,100,0", "04/01/2021,10,11,9,10,100,0", "05/03/2021,10,11,9,10,100,0", "06/01/2021,10,11,9,10,100,0"})
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQM', 'US', 'NYSE', 1)")
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQM", enuProcessRequire.None)
        SwitchMode(enuMode.REAL_MODE)
        Application.DoEvents()
        OTToolbars2016.modMain.goToolBars.Activate("Chart Months", 400)
        CType(OpenForm("frmTBChartMonths").Controls.Find("opt3", True)(0), RadioButton).Checked = True
        Assert.Equal(3, StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQM").ChartDays)
    End Sub

    ' The Drawing toolbar's Support button hands the active chart a support line to place
    <Fact>
    Public Sub DrawingToolbarSupportButtonGivesTheActiveChartASupportLine()
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "D" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQD.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQD', 'US', 'NYSE', 1)")
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQD", enuProcessRequire.None)
        SwitchMode(enuMode.REAL_MODE)
        OTToolbars2016.modMain.goToolBars.Activate("Drawing", 400)
        Raise(OpenForm("frmTBDrawings").Controls.Find("optSupport", True)(0), "OnClick", EventArgs.Empty)
        Dim oGraph As IOTGraph = StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQD").Chart.SelectedGraph
        Assert.Equal(enuGraphType.enuGraphTypeSupport, CType(oGraph.GetProperties(-9996), enuGraphType))
    End Sub

    ' The Windows menu lists the open charts (two of one profile); choosing one there activates it
    <Fact>
    Public Sub WindowsMenuListsTheOpenChartsAndActivatesTheOneChosen()
        Dim frmFirst As frmChart = ToolbarCommandTests.OpenChart("QWA"), sData As String = OTUtility2016.modAppUtils.AppPath() & "\QW"
        IO.File.Copy(sData & "A.csv", sData & "B.csv", True)
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QWB', 'US', 'NYSE', 1)")
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QWB", enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Dim aoItems As ToolStripItem() = Member(Of ToolStripMenuItem)("mnuWindows").DropDownItems.Cast(Of ToolStripItem).ToArray()
        Assert.Contains(aoItems, Function(o) o.Text.EndsWith("QWB - Day"))
        aoItems.Single(Function(o) o.Text.EndsWith(frmFirst.Text)).PerformClick()
        Assert.Same(frmFirst, StartTests.moMain.ActiveMdiChild)
    End Sub

    ' A press on the chart after typing in a toolbar box gives the chart the keyboard focus, where the wheel and keys go
    <Fact>
    Public Sub PressOnTheChartGivesItTheKeyboardFocus()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QWF")
        OTToolbars2016.modMain.goToolBars.Activate("Quick Chart", 400)
        Assert.True(OpenForm("frmTBQuickChart").Controls.Find("txtSymbol", True)(0).Focus())
        Raise(frm.ctlChart, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0))
        Assert.True(frm.ctlChart.Focused)
    End Sub

    ' Mode > Lab, the lab's start dialog handed to fAnswer when it shows
    Private Shared Sub ModeLab(ByVal fAnswer As Action(Of Form))
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 If OpenForm("frmLabmodeBegin") Is Nothing Then Exit Sub
                                 fAnswer(OpenForm("frmLabmodeBegin"))
                             End Sub
        tmr.Start()
        Member(Of ToolStripMenuItem)("mnuModeLab").PerformClick()
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        tmr.Dispose()
    End Sub

    ' Mode > Lab, a session from the date given
    Friend Shared Sub StartLab(ByVal sDate As String)
        ModeLab(Sub(f)
                    f.Controls("txtLabMarketDate").Text = sDate
                    CType(f.Controls("cmdOK"), Button).PerformClick()
                End Sub)
    End Sub

    ' Mode > Real after a lab session ends it: the lab date cleared and the charts drawn up to their latest bars again
    <Fact>
    Public Sub RealAfterALabSessionClearsTheLabDateAndShowsTheLatestBars()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QQL")
        SwitchMode(enuMode.REAL_MODE)
        StartLab("01/06/2021")
        Try
            Assert.Equal(1, frm.Chart.EndRec)
            SwitchMode(enuMode.REAL_MODE)
            Assert.False(OTUtility2016.modUtilityMain.goGlobals.LabModeBegin)
            Assert.Equal(2, frm.Chart.EndRec)
        Finally
            OTUtility2016.modUtilityMain.goGlobals.LabModeBegin = False
        End Try
    End Sub

    ' In Lab mode the Toolbars dialog offers the Date Advance toolbar, and its date box is enabled
    <Fact>
    Public Sub LabModeOffersTheDateAdvanceToolbarWithItsDateBoxEnabled()
        CommandTests.NewProfile()
        SwitchMode(enuMode.REAL_MODE)
        StartLab("01/06/2021")
        Try
            Raise(Member(Of PictureBox)("picToolpadLeft"), "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
            Dim bOffered As Boolean = OpenForm("frmToolBars").Controls.Find("Date Advance", True)(0).Enabled
            OpenForm("frmToolBars").Close()
            Assert.True(bOffered)
            Assert.True(Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = "frmTBAdvanceDate").Controls.Find("txtDate", True)(0).Enabled)
        Finally
            SwitchMode(enuMode.REAL_MODE) : OTUtility2016.modUtilityMain.goGlobals.LabModeBegin = False
        End Try
    End Sub

    ' In Lab mode Windows > Close All closes the open charts, while the user's Ctrl+F4 on a chart is still refused
    <Fact>
    Public Sub LabModeCloseAllClosesTheChartsThoughCtrlF4IsRefused()
        SwitchMode(enuMode.REAL_MODE)
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QQZ")
        StartLab("01/06/2021")
        Try
            GetType(Form).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, {New Message(), Keys.Control Or Keys.F4})
            Assert.False(frm.IsFormClosed)
            Member(Of ToolStripMenuItem)("mnuWindowCloseAll").PerformClick()
            Assert.True(frm.IsFormClosed)
        Finally
            SwitchMode(enuMode.REAL_MODE) : OTUtility2016.modUtilityMain.goGlobals.LabModeBegin = False
        End Try
    End Sub

    ' Mode > Lab: Cancel in the lab's start dialog keeps the mode as it was
    <Fact>
    Public Sub CancelInTheLabStartDialogKeepsTheMode()
        SwitchMode(enuMode.REAL_MODE)
        Dim bShown As Boolean
        ModeLab(Sub(f)
                    bShown = True
                    CType(f.Controls("cmdCancel"), Button).PerformClick()
                End Sub)
        Assert.True(bShown)
        Assert.Equal(enuMode.REAL_MODE, OTUtility2016.modUtilityMain.goGlobals.Mode)
    End Sub

    ' Mode > Auto: once the timer window's event time has come its tick runs the usual to-do (the charts' data read
    ' again: a bar added to the file shows); closing the window goes back to Real
    <Fact>
    Public Sub AutoModeTimerRunsTheToDoWhenItsTimeHasCome_AndClosingItLeavesAutoMode()
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "A" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Dim sFile As String = IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQA.csv")
        IO.File.WriteAllLines(sFile, {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQA', 'US', 'NYSE', 1)")
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQA", enuProcessRequire.None)
        Member(Of ToolStripMenuItem)("mnuModeAuto").PerformClick()
        Raise(Member(Of Timer)("tmrProcessCmds"), "OnTick", EventArgs.Empty)
        Dim frmTimer As frmAutoTimer = CType(OpenForm("frmAutoTimer"), frmAutoTimer)
        IO.File.AppendAllLines(sFile, {"01/07/2021,11.75,12.5,11,12,1200,0"})
        OTUtility2016.modUtilityMain.goOTProcessCallback.GetType().GetField("mdAutoModeTarget", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(OTUtility2016.modUtilityMain.goOTProcessCallback, Now.AddMinutes(-1))
        Raise(GetType(frmAutoTimer).GetProperty("tmrAuto", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frmTimer), "OnTick", EventArgs.Empty)
        Assert.Equal(3, StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQA").Chart.DP.NumRec)
        frmTimer.Close()
        Assert.Equal(enuMode.REAL_MODE, OTUtility2016.modUtilityMain.goGlobals.Mode)
    End Sub

End Class
