Imports DrasaDex
Imports OTToolbars2016
Imports Xunit

' The toolbars as the main program starts them: CToolBars.Initialize over the host's window,
' tool pads and callbacks, one set for the whole run (the library's globals allow one).
Public Class ToolbarsTests

    ''' <summary>
    ''' Both fields are Shared because xUnit builds a new ToolbarsTests for every test. The
    ''' constructor fills them only on its first run, so each later test starts from the mode and
    ''' toolbar state that earlier tests left behind.
    ''' </summary>
    Private Shared moHost As Host
    Private Shared moToolBars As CToolBars

    Public Sub New()
        ' This runs before the early return, so every test gets the error log, not only the first.
        ' The Chart Book test relies on this when it calls ResetError and ErrorOccurred.
        modOTError.InitError(IO.Path.GetTempPath(), "ottb_tests.log")
        If moHost IsNot Nothing Then Return
        OTUtility2016.modUtilityMain.goGlobals = New OTUtility2016.CGlobals
        DrasaDex.modMain.goProcess = New OTUtility2016.CBusy
        moHost = New Host
        moHost.Show()
        moToolBars = New CToolBars
        ' The settings file is a new GUID-named path in the temp folder, so every run starts
        ' without toolbar positions or hidden toolbars saved by an earlier run.
        moToolBars.Initialize(IO.Path.Combine(IO.Path.GetTempPath(), "ottb_" & Guid.NewGuid.ToString("N") & ".otp"), moHost, moHost, New Host.FocusList, moHost.aoPads, moHost.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' Finds an open toolbar window by its Name. It returns Nothing when that toolbar is not open,
    ''' and the calling test then fails on the Nothing.
    ''' </summary>
    Private Shared Function ToolbarForm(ByVal sFormName As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = sFormName)
    End Function

    ''' <summary>
    ''' The host and the toolbars are both given the mode, so the host's own mode matches what the
    ''' toolbars were told.
    ''' </summary>
    Private Shared Sub SetMode(ByVal nMode As enuMode)
        moHost.nMode = nMode
        moToolBars.Mode = nMode
    End Sub

    <Fact>
    Public Sub ToolbarShownInAModeComesBackFromItsSettingsAndItsButtonReachesTheHost()
        SetMode(enuMode.LAB_MODE)
        moToolBars.Activate("Windows", 400)
        Dim oForm As Form = ToolbarForm("frmTBWindows")
        ' The location is taken while the toolbar shows, so the return to LAB_MODE can be checked
        ' against it.
        Dim oWhere As Point = oForm.Location
        SetMode(enuMode.REAL_MODE)
        Assert.False(oForm.Visible)
        SetMode(enuMode.LAB_MODE)
        Assert.True(oForm.Visible)
        Assert.Equal(oWhere, oForm.Location)
        ' Earlier callbacks are cleared, so the one expected entry can only come from the radio
        ' button below.
        moHost.colCalls.Clear()
        CType(oForm.Controls.Find("optCascade", True)(0), RadioButton).Checked = True
        ' Checking the cascade option is expected to reach the host as exactly one call, with
        ' argument 0.
        Assert.Equal({"WindowsTile 0"}, moHost.colCalls)
    End Sub

    <Fact>
    Public Sub StrategyEditIsOfferedOnlyInRealAndLabModes()
        Dim oEdit As Control = Nothing
        SetMode(enuMode.GAME_MODE)
        moToolBars.Activate("Strategies", 400)
        ' The same control object is checked across the mode change, so the form must update it in
        ' place.
        oEdit = ToolbarForm("frmTBStrategy").Controls.Find("cmdEdit", True)(0)
        Assert.False(oEdit.Enabled)
        SetMode(enuMode.REAL_MODE)
        Assert.True(oEdit.Enabled)
    End Sub

    <Fact>
    Public Sub ModeBarButtonSwitchesTheModeThroughTheHost()
        SetMode(enuMode.REAL_MODE)
        moToolBars.ModeBarVis = True
        Dim oGame As CheckBox = ToolbarForm("frmTBModeBar").Controls.Find("chkGameMode", True)(0)
        ' CheckBox has no PerformClick and OnClick is protected, so it is invoked by reflection to
        ' raise Click as a user's click would.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGame, {EventArgs.Empty})
        Assert.Equal(enuMode.GAME_MODE, moToolBars.Mode)
        ' Besides the mode change, the box itself is expected to end up checked.
        Assert.True(oGame.Checked)
    End Sub

    <Fact>
    Public Sub ToolbarsDialogHidesAToolbarForGood()
        SetMode(enuMode.LAB_MODE)
        moToolBars.Activate("Windows", 400)
        moToolBars.TB.ShowToolbarsForm()
        ' Unchecking the toolbar's box in the Toolbars dialog is expected to hide it at once.
        CType(ToolbarForm("frmToolBars").Controls.Find("Windows", True)(0), CheckBox).Checked = False
        Assert.False(ToolbarForm("frmTBWindows").Visible)
        SetMode(enuMode.REAL_MODE)
        SetMode(enuMode.LAB_MODE)
        ' Unlike the first test, leaving the mode and coming back must not show the toolbar again.
        Assert.False(ToolbarForm("frmTBWindows").Visible)
    End Sub

    <Fact>
    Public Sub ChartMonthsSendsOnlyThePeriodPicked()
        SetMode(enuMode.LAB_MODE)
        moToolBars.Activate("Chart Months", 400)
        Dim oForm As Form = ToolbarForm("frmTBChartMonths")
        ' Another period is picked first and the calls are cleared, so only the switch to 6 is
        ' judged.
        CType(oForm.Controls.Find("opt3", True)(0), RadioButton).Checked = True
        moHost.colCalls.Clear()
        CType(oForm.Controls.Find("opt6", True)(0), RadioButton).Checked = True
        ' Exactly one call is expected, so unchecking the old option sends nothing to the host.
        Assert.Equal({"ChartMonths 6"}, moHost.colCalls)
    End Sub

    <Fact>
    Public Sub ChartBookPageNumberPastTheEndSelectsTheLastPage()
        SetMode(enuMode.LAB_MODE)
        moToolBars.Activate("Chart Book", 400)
        moToolBars.ChartBookSetNumTabs(3)
        moToolBars.ChartBookCurrentTab = 5
        ' With 3 tabs, asking for tab 5 gives the last tab, 3.
        Assert.Equal(3, moToolBars.ChartBookCurrentTab)
        ' The error state is cleared so that only the zero-tab call below is judged.
        modOTError.ResetError()
        moToolBars.ChartBookSetNumTabs(0)
        Assert.False(modOTError.ErrorOccurred())
    End Sub

End Class
