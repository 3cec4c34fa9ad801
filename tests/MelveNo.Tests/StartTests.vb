Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit
Imports Xunit.Abstractions
Imports Xunit.Sdk

' File > Exit ends the program (Application.Exit): the start's tests run after every other class, the menu tests on its program just before them.
<Assembly: TestCollectionOrderer("MelveNo.Tests.StartLastOrderer", "MelveNo.Tests")>
Public Class StartLastOrderer
    Implements ITestCollectionOrderer
    Public Function OrderTestCollections(ByVal testCollections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        modWatchdog.Start()
        Return testCollections.OrderBy(Function(c) c.DisplayName.EndsWith(".StartTests")).ThenBy(Function(c) c.DisplayName.EndsWith(".MenuTests"))
    End Function
End Class

' Runs a class's tests by name, so the one that closes the program comes last.
Public Class ByNameOrderer
    Implements ITestCaseOrderer
    Public Function OrderTestCases(Of TTestCase As ITestCase)(ByVal testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name)
    End Function
End Class

' The program as it starts (its own start, as Sub Main runs it) and its main window's menus, clicked as a user does.
<TestCaseOrderer("MelveNo.Tests.ByNameOrderer", "MelveNo.Tests")>
Public Class StartTests

    Friend Shared moMain As mdiMain

    Public Sub New()
        If moMain Is Nothing Then moMain = modStart.StartProgram()
    End Sub

    Private Shared Function Member(Of T)(ByVal sName As String) As T
        Return CType(GetType(mdiMain).GetProperty(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(moMain), T)
    End Function

    Private Shared Sub Click(ByVal sItem As String)
        Dim oItem As ToolStripMenuItem = Member(Of ToolStripMenuItem)(sItem)
        oItem.Enabled = True
        oItem.PerformClick()
    End Sub

    Private Shared Function WaitFor(ByVal fDone As Func(Of Boolean)) As Boolean
        Dim dEnd As Date = Now.AddSeconds(5)
        Do Until fDone() OrElse Now > dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return fDone()
    End Function

    <Fact>
    Public Sub A_StartShowsTheMainWindowWithItsMenusAndStatusBar()
        Assert.True(moMain.Visible)
        Assert.Same(moMain, DrasaDex.modMain.goProcess)
        Assert.NotNull(OTToolbars2016.modMain.goToolBars)
        Dim asMenus As String() = Member(Of MenuStrip)("MenuStripMain").Items.Cast(Of ToolStripItem).Where(Function(o) o.Visible).Select(Function(o) o.Name).ToArray()
        Assert.Subset(New HashSet(Of String)(asMenus), New HashSet(Of String)({"mnuFile", "mnuEdit", "mnuView", "mnuMode", "mnuTools", "mnuWindows", "mnuHelp"}))
        Dim sbStatus As StatusStrip = Member(Of StatusStrip)("sbStatus")
        Assert.True(sbStatus.Visible AndAlso sbStatus.Items.Count >= 1)
    End Sub

    ' Mode > Lab goes through the command queue that the running timer works off: the lab starts at the date and with the
    ' balance its dialog asks (the lab broker's account opened with it)
    <Fact>
    Public Sub B_ModeLabSwitchesTheModeThroughTheCommandQueue()
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmLabmodeBegin" AndAlso f.Visible)
                                 If frm Is Nothing Then Exit Sub
                                 frm.Controls("txtLabMarketDate").Text = "01/08/2021" : frm.Controls("txtBalance").Text = "25000"
                                 CType(frm.Controls("cmdOK"), Button).PerformClick()
                             End Sub
        tmr.Start()
        Try
            Click("mnuModeLab")
            Assert.True(WaitFor(Function() OTUtility2016.modUtilityMain.goGlobals.Mode = enuMode.LAB_MODE))
            Assert.True(Member(Of ToolStripMenuItem)("mnuModeLab").Checked)
            Assert.Equal(#1/8/2021#, OTUtility2016.modUtilityMain.goGlobals.LabMarketDate)
            Assert.Equal(25000.0, OTUtility2016.modUtilityMain.goBrokerManager.LabControl.Client.DefaultAccount.OpeningBalance)
        Finally
            tmr.Dispose() : OTUtility2016.modUtilityMain.goGlobals.LabModeBegin = False
        End Try
    End Sub

    <Fact>
    Public Sub C_WindowTileVerticalTilesTheCharts()
        Click("mnuWindowTileVertical")
        Assert.Equal(MdiLayout.TileVertical, moMain.TileMode)
    End Sub

    ' Help > Contents hands the main help file on to the viewer
    <Fact>
    Public Sub D_HelpContentsOpensTheMainHelpFile()
        Click("mnuHelpContents")
        Assert.StartsWith(OTUtility2016.modAppUtils.AppPath() & "\", modHtmlHelp.LastHelpTarget)
        Assert.EndsWith("_Help.chm", modHtmlHelp.LastHelpTarget)
    End Sub

    ' File > New's command makes the profile (AppPath\PROFILES\<name>.otp) and opens it: title, recent-profile menu;
    ' a focus-list symbol's quick chart then opens a chart window over the bars of its data file
    <Fact>
    Public Sub E_NewProfileIsOpenedAndASymbolsChartShowsItsDataFile()
        Dim sName As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 8)
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, sName, enuProcessRequire.None)
        Assert.True(WaitFor(Function() OTUtility2016.modUtilityMain.goProfile IsNot Nothing AndAlso OTUtility2016.modUtilityMain.goProfile.Name = sName))
        Assert.True(IO.File.Exists(OTUtility2016.modAppUtils.AppPath() & "\PROFILES\" & sName & ".otp"))
        Assert.EndsWith(" - " & sName, moMain.Text)
        Assert.Equal(sName, Member(Of ToolStripMenuItem)("mnuFileRecentProfile1").Tag)

        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQX.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt",
            "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0", "01/07/2021,11.75,12.5,11,12.25,1200,0"})
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQX', 'US', 'NYSE', 1)")
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQX", enuProcessRequire.None)
        Assert.True(WaitFor(Function() moMain.MdiChildren.OfType(Of frmChart).Any(Function(f) f.Symbol = "QQX")))
        Dim oChart As frmChart = moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQX")
        Assert.Equal(3, oChart.Chart.DP.NumRec)
        Assert.Equal(12.25F, CType(oChart.Chart.DP, CNSDPBase).Close(2))
    End Sub

    ' The Strategy Finder item (shown through IOTProcessStatus) opens 030's wizard over the open profile; behind the
    ' refusing licence gate its statistics lack the profit-factor columns
    <Fact>
    Public Sub F_StrategyFinderOpensTheWizardBehindItsLicenceGate()
        Assert.True(WaitFor(Function() OTUtility2016.modUtilityMain.goProfile IsNot Nothing))
        Dim asColumns As String() = Nothing
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim oWizard As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().FullName = "OTStrategyWizard2016.frmStrategyFinder")
                                 If oWizard Is Nothing OrElse Not oWizard.Visible Then Exit Sub
                                 tmr.Stop()
                                 Dim oExpt As Object = oWizard.GetType().GetField("moExperiment", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oWizard)
                                 asColumns = CType(CType(oExpt, OTStrategyWizard2016.CExperiment).mdtStatistics.Columns.Cast(Of Data.DataColumn).Select(Function(c) c.ColumnName).ToArray(), String())
                                 oWizard.Close()
                             End Sub
        tmr.Start()
        moMain.mnuStrategyFinderVisible = True
        Click("mnuStrategyFinder")
        tmr.Dispose()
        Assert.Contains("BT ROI", asColumns)
        Assert.DoesNotContain("BT Profit Factor", asColumns)
    End Sub

    ' File > Delete of the open profile (chosen in its file dialog, confirmed), then File > Exit: the program closes
    ' with no error logged
    <Fact>
    Public Sub Z_FileExitAfterDeletingTheOpenProfileClosesTheProgram()
        Dim sFile As String = OTUtility2016.modUtilityMain.goProfile.ProfileDatabase
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f IsNot moMain).ToArray()
                                     If frm.Text = "Delete Profile" Then
                                         frm.Controls.OfType(Of ComboBox).Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = IO.Path.GetFileName(sFile.Replace("\", "/"))
                                         frm.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                     ElseIf frm.GetType().Name = "MessageBoxForm" Then
                                         frm.DialogResult = DialogResult.Yes
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Click("mnuFileDelete")
        tmr.Dispose()
        Assert.False(IO.File.Exists(sFile))
        DrasaDex.modOTError.ResetError()
        Click("mnuFileExit")
        Assert.True(WaitFor(Function() Not moMain.Visible))
        Assert.False(DrasaDex.modOTError.ErrorOccurred())
    End Sub

End Class
