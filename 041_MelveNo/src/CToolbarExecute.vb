Option Strict Off
Option Explicit On

Imports OTToolbars2016
Imports OTUtility2016

' The toolbars' side of the main window: what 028's toolbar buttons execute (INSToolbarExecute) and what they
' read of the window (INSToolbarsInfo), over mdiMain, the command processor and the chart book.
' Buttons whose job belongs to a part not in the build yet (chart date, drawing) do nothing.
Public Class CToolbarExecute
    Implements INSToolbarExecute, INSToolbarsInfo

    Private ReadOnly moMain As mdiMain
    Private ReadOnly mfrmFL As frmFocusList

    Public Sub New(ByVal oMain As mdiMain, ByVal frmFL As frmFocusList)
        moMain = oMain
        mfrmFL = frmFL
    End Sub

    Private Sub Cmd(ByVal nCommand As enuCommandId, Optional ByVal vParam As Object = Nothing)
        goOTProcessCallback.CmdRequest(nCommand, vParam, enuProcessRequire.None)
    End Sub

    ' ---- INSToolbarExecute ----

    ' In a lab session the market date moves to the next bar (the walk-forward engine); the toolbar shows it, the charts reload
    ' and are drawn up to it
    Public Sub AdvanceDate() Implements INSToolbarExecute.AdvanceDate
        If Not goGlobals.LabModeBegin Then Exit Sub
        Dim dDate As Date = DrasaDex.modMain.goOTWalkForward.AdvanceBar()
        goToolBars.TB.AdvanceDateSetDate(Format(dDate, "MM/dd/yyyy"))
        goChartBook.ReLoad(True, "")
        CCoreLib.ChartsToDate(dDate)
    End Sub
    Public Sub BrokerageEnterLong() Implements INSToolbarExecute.BrokerageEnterLong
        EnterTradePlan(DrasaDex.IOrder.enuOrderAction.enuBuy)
    End Sub
    Public Sub BrokerageEnterShort() Implements INSToolbarExecute.BrokerageEnterShort
        EnterTradePlan(DrasaDex.IOrder.enuOrderAction.enuSellShort)
    End Sub
    ' With a chart active, a trade plan for its symbol entered at its last bar (default template and account); else the order window.
    Private Sub EnterTradePlan(ByVal nAction As DrasaDex.IOrder.enuOrderAction)
        Dim frm As frmChart = TryCast(moMain.ActiveMdiChild, frmChart), sError As String = ""
        If frm Is Nothing OrElse frm.Chart.DP Is Nothing OrElse frm.Chart.DP.NumRec = 0 Then goBrokerManager.ShowOrderInfo() : Return
        Dim oDP As CNSDPBase = CType(frm.Chart.DP, CNSDPBase)
        If Not goBrokerManager.TradePlanManager.CreateTradePlan(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), nAction, "", False, False, sError) Then MsgBox(sError, MsgBoxStyle.Exclamation)
    End Sub
    ' The default account's position in the active chart's symbol closed at the default broker
    Public Sub BrokerageClosePosition() Implements INSToolbarExecute.BrokerageClosePosition
        Dim frm As frmChart = TryCast(moMain.ActiveMdiChild, frmChart), sError As String = ""
        If frm Is Nothing OrElse frm.Chart.DP Is Nothing Then Return
        With goBrokerManager.DefaultBroker
            If Not .CloseEntirePosition(.DefaultAccount.AccountName, frm.Chart.DP.Symbol, frm.Chart.DP.Country, frm.Chart.DP.Exchange, frm.Chart.DP.SymbolType, False, sError) Then MsgBox(sError, MsgBoxStyle.Exclamation)
        End With
    End Sub
    Public Sub BrokerageViewNotifications() Implements INSToolbarExecute.BrokerageViewNotifications
        goBrokerManager.ShowNotifications()
    End Sub
    Public Sub BrokerageViewPortfolio() Implements INSToolbarExecute.BrokerageViewPortfolio
        Cmd(enuCommandId.enuUpdatePortfolio)
    End Sub
    Public Sub BrokerageViewAlerts() Implements INSToolbarExecute.BrokerageViewAlerts
        goBrokerManager.AlertManager.ViewAlerts()
    End Sub
    Public Sub BrokerageViewEliteTraderSettings() Implements INSToolbarExecute.BrokerageViewEliteTraderSettings
        Cmd(enuCommandId.enuEditEliteTraderSettings)
    End Sub
    Public Sub BrokerageSelectBroker(ByVal sBroker As String) Implements INSToolbarExecute.BrokerageSelectBroker
        goBrokerManager.SetDefaultBroker(sBroker, True, "")
    End Sub

    Public Sub ChartBookNewTab(ByVal sCaption As String) Implements INSToolbarExecute.ChartBookNewTab
        goChartBook.NewTab(sCaption)
    End Sub
    Public Sub ChartbookCurrentTab(ByVal nTab As Integer) Implements INSToolbarExecute.ChartbookCurrentTab
        goChartBook.SelectPage(goToolBars.TB.ChartBookTabCaption)
    End Sub
    Public Sub ChartBookInsertTab() Implements INSToolbarExecute.ChartBookInsertTab
        goChartBook.InsertTab("")
    End Sub
    Public Sub ChartBookLabelTab() Implements INSToolbarExecute.ChartBookLabelTab
        goChartBook.LabelTab()
    End Sub
    Public Sub ChartBookPrint() Implements INSToolbarExecute.ChartBookPrint
        goChartBook.PrintBook()
    End Sub
    Public Sub ChartBookRemoveTab() Implements INSToolbarExecute.ChartBookRemoveTab
        goChartBook.RemoveTab()
    End Sub
    Public Sub ChartBookReset() Implements INSToolbarExecute.ChartBookReset
        goChartBook.Reset()
    End Sub

    ' The Chart Date toolbar's bar: the active chart drawn up to the bar at nTBO (at its end, up to the last bar as bars come;
    ' in a lab session the bar ends at the lab date's bar)
    Public Sub ChartDateSetTBO(ByVal nTBO As Integer, ByVal bLastBar As Boolean) Implements INSToolbarExecute.ChartDateSetTBO
        If gfrmActiveChart Is Nothing OrElse gfrmActiveChart.Chart.DP Is Nothing OrElse gfrmActiveChart.Chart.DP.NumRec = 0 Then Exit Sub
        gfrmActiveChart.ChartDate = If(bLastBar AndAlso Not goGlobals.LabModeBegin, Date.MaxValue, gfrmActiveChart.Chart.DP.Date(gfrmActiveChart.Chart.DP.FindRecordByTBO(nTBO)))
        goOTProcessCallback.UpdateChartDate()
    End Sub
    ' The chart toolbars act on the active chart: the date of its last bar, its bars of the last months (-1: all), its number of bars
    Public Sub ChartDateSetDate(ByVal dDate As Date, ByVal nCurrentTBO As Integer, ByVal nMinTBO As Integer, ByVal nMaxTBO As Integer) Implements INSToolbarExecute.ChartDateSetDate
        If gfrmActiveChart IsNot Nothing Then gfrmActiveChart.ChartDate = If(goGlobals.LabModeBegin AndAlso dDate > goGlobals.OT_Now(), goGlobals.OT_Now(), dDate)
        goOTProcessCallback.UpdateChartDate()
    End Sub
    Public Sub ChartMonths(ByVal nMonths As Integer) Implements INSToolbarExecute.ChartMonths
        If gfrmActiveChart Is Nothing OrElse gfrmActiveChart.Chart.DP Is Nothing OrElse gfrmActiveChart.Chart.DP.NumRec = 0 Then Exit Sub
        Dim oDP As IOTDP = gfrmActiveChart.Chart.DP, dFrom As Date = oDP.Date(oDP.NumRec - 1).AddMonths(-nMonths)
        ChartPeriodsSetPeriods(If(nMonths < 0, oDP.NumRec, Enumerable.Range(0, oDP.NumRec).Count(Function(i) oDP.Date(i) > dFrom)))
    End Sub
    Public Sub ChartPeriodsSetPeriods(ByVal nPeriods As Integer) Implements INSToolbarExecute.ChartPeriodsSetPeriods
        If gfrmActiveChart Is Nothing Then Exit Sub
        gfrmActiveChart.ChartDays = nPeriods
        goOTProcessCallback.SetupChartControls()
    End Sub
    Public Sub DrawCommand(ByVal nCommand As enuDrawCommand) Implements INSToolbarExecute.DrawCommand
        If gfrmActiveChart IsNot Nothing Then modMain.DrawCommand(gfrmActiveChart.ctlChart, gfrmActiveChart.Chart, nCommand)
    End Sub
    Public Sub DrawDynamicTarget(ByVal nMode As enuTargetMode) Implements INSToolbarExecute.DrawDynamicTarget
    End Sub
    Public Sub FastCharting(ByVal bChartFast As Boolean) Implements INSToolbarExecute.FastCharting
    End Sub

    Public Sub PatternsEdit() Implements INSToolbarExecute.PatternsEdit
        Cmd(enuCommandId.enuViewPatternSettings)
    End Sub
    ' The toolbar holds the power the charts read when they plot their patterns: the charts are plotted again
    Public Sub PatternsSetPower(ByVal nPower As enuPatternPower) Implements INSToolbarExecute.PatternsSetPower
        goChartBook.ReLoad(True, "")
    End Sub
    ' The period chosen becomes the charts' main one; the active chart is drawn in it (the chart toolbars follow). One typed
    ' that the profile lacks is refused and the toolbar lists the profile's periods again
    Public Sub PeriodicitySetPeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements INSToolbarExecute.PeriodicitySetPeriodicityCompression
        If goVote(nPeriodicity, nCompression) Is Nothing Then
            MsgBox(TL("The profile has no %1 data period. Add it with Edit > Data Periods.", New CPeriod(nPeriodicity, nCompression).DescriptionTL), MsgBoxStyle.Exclamation, TL("Data Periods"))
            goToolBars.TB.PeriodicityFillPeriodNameComboBox(CType(goVote, OTVotingEngine2016.CStrategyManager), goGlobals.MainPeriodicity, goGlobals.MainCompression, goProfile.ProfileMode = enuProfileMode.enuEOD)
            Exit Sub
        End If
        goGlobals.MainPeriodicity = nPeriodicity
        goGlobals.MainCompression = nCompression
        If gfrmActiveChart Is Nothing Then Exit Sub
        gfrmActiveChart.PeriodicityCompression(nPeriodicity, nCompression)
        goOTProcessCallback.SetupChartControls()
    End Sub
    Public Sub QuickChartChartSymbol(ByVal sSymbol As String) Implements INSToolbarExecute.QuickChartChartSymbol
        Cmd(enuCommandId.enuFL_SetQuickChart, sSymbol)
    End Sub

    Public Sub RemoteChangeMode(ByVal nMode As enuMode) Implements INSToolbarExecute.RemoteChangeMode
        SwitchMode(nMode)
    End Sub
    Public Sub MoneyZoneDisplay() Implements INSToolbarExecute.MoneyZoneDisplay
    End Sub
    Public Sub SeasonalityDisplay() Implements INSToolbarExecute.SeasonalityDisplay
    End Sub
    Public Sub StrategiesEditStrategy(ByVal sStrategy As String) Implements INSToolbarExecute.StrategiesEditStrategy
        Cmd(enuCommandId.enuProfile_EditStrategy, True)
    End Sub
    ' The strategy chosen becomes the best one; "All Strategies" (no strategy of that name) leaves none the best
    Public Sub StrategiesSwitchStrategy(ByVal sStrategy As String) Implements INSToolbarExecute.StrategiesSwitchStrategy
        goVote.BestStrategy = If(goVote.StrategyLoaded(sStrategy), sStrategy, "")
    End Sub
    Public Sub TradeScopesSwitchTradeScope(ByVal bSymbol As Boolean, ByVal sTradeScope As String) Implements INSToolbarExecute.TradeScopesSwitchTradeScope
        goOTProcessCallback.InitializeTradeScopes(sTradeScope, False, bSymbol)
    End Sub
    Public Sub TradeScopesEditTradeScope() Implements INSToolbarExecute.TradeScopesEditTradeScope
        If gfrmActiveChart IsNot Nothing Then gfrmActiveChart.Chart.EditTradeScope()
    End Sub

    Public Sub SwitchMode(ByVal nMode As enuMode) Implements INSToolbarExecute.SwitchMode
        goProcess.CancelProcess()
        Cmd(enuCommandId.enuModeChange, nMode)
    End Sub

    ' The options of the active chart's template (frmChartOptions saves them on closing), the charts showing it plotted again
    Public Sub ViewChartOptions() Implements INSToolbarExecute.ViewChartOptions
        If gfrmActiveChart Is Nothing Then Exit Sub
        Dim oTemplate As CChartTemplate = CType(gfrmActiveChart.Chart.Template, CChartTemplate)
        Using frm As New frmChartOptions
            frm.Init(goChartTemplateMgr, oTemplate, AppPath() & INI_DB, CChartTemplateMgr.enuTemplateCategory.enuDefault, goGlobals.Mode)
            frm.ShowDialog(moMain)
        End Using
        oTemplate.Refresh()
    End Sub
    ' First shown, the Focus List opens at the top-left of the main window's charts area, below its menus and tool pads
    Public Sub ViewFocuslist() Implements INSToolbarExecute.ViewFocuslist
        If mfrmFL.Location.IsEmpty Then mfrmFL.Location = moMain.Controls.OfType(Of MdiClient)().First().PointToScreen(Point.Empty)
        FLVisible = Not FLVisible
        moMain.mnuViewFLChecked = FLVisible
    End Sub
    Public Sub ViewToDo() Implements INSToolbarExecute.ViewToDo
        Cmd(enuCommandId.enuViewTODOList)
    End Sub
    Public Sub ViewFulcrumList() Implements INSToolbarExecute.ViewFulcrumList
    End Sub

    Public Sub WindowsTile(ByVal nTile As Integer) Implements INSToolbarExecute.WindowsTile
        moMain.Tile(CType(nTile, MdiLayout), True, False)
    End Sub
    Public Sub WindowsTileAuto(ByVal bLock As Boolean) Implements INSToolbarExecute.WindowsTileAuto
        moMain.TileLock = bLock
    End Sub

    Public Sub ScreenCaptureFrom(ByVal sImgpath As String) Implements INSToolbarExecute.ScreenCaptureFrom
    End Sub

    Public Sub UpdateAllSessions(ByVal bAllSessions As Boolean) Implements INSToolbarExecute.UpdateAllSessions
        Cmd(enuCommandId.enuUpdateAllSessions, bAllSessions)
    End Sub

    ' ---- INSToolbarsInfo: the window in pixels, as the toolbars place themselves ----

    Public Sub FLMove(ByVal fLeft As Single, ByVal fTop As Single) Implements INSToolbarsInfo.FLMove
        mfrmFL.Location = New Point(CInt(fLeft), CInt(fTop))
    End Sub
    Public Property FLVisible As Boolean Implements INSToolbarsInfo.FLVisible
        Get
            Return mfrmFL.Visible
        End Get
        Set(ByVal bVisible As Boolean)
            mfrmFL.Visible = bVisible
        End Set
    End Property
    Public ReadOnly Property MDILeft As Single Implements INSToolbarsInfo.MDILeft
        Get
            Return moMain.Left
        End Get
    End Property
    Public ReadOnly Property MDITop As Single Implements INSToolbarsInfo.MDITop
        Get
            Return moMain.Top
        End Get
    End Property
    Public ReadOnly Property MDIWidth As Single Implements INSToolbarsInfo.MDIWidth
        Get
            Return moMain.Width
        End Get
    End Property
    Public ReadOnly Property MDIHeight As Single Implements INSToolbarsInfo.MDIHeight
        Get
            Return moMain.Height
        End Get
    End Property
    Public ReadOnly Property MDITitleHeight As Single Implements INSToolbarsInfo.MDITitleHeight
        Get
            Return SystemInformation.CaptionHeight
        End Get
    End Property
    Public ReadOnly Property MDIBorderWidth As Single Implements INSToolbarsInfo.MDIBorderWidth
        Get
            Return SystemInformation.FrameBorderSize.Width
        End Get
    End Property
    Public ReadOnly Property MDIEnabled As Boolean Implements INSToolbarsInfo.MDIEnabled
        Get
            Return moMain.Enabled
        End Get
    End Property
    Public ReadOnly Property MDIMenuEnabled As Boolean Implements INSToolbarsInfo.MDIMenuEnabled
        Get
            Return moMain.MenusEnabled
        End Get
    End Property
    Public ReadOnly Property MDIWindowState As Integer Implements INSToolbarsInfo.MDIWindowState
        Get
            Return moMain.WindowState
        End Get
    End Property
    Public ReadOnly Property MDIWindowHandle As Integer Implements INSToolbarsInfo.MDIWindowHandle
        Get
            Return moMain.Handle.ToInt32
        End Get
    End Property
    Public Sub MDIRetile() Implements INSToolbarsInfo.MDIRetile
        moMain.Retile(True, False)
    End Sub
    Public Sub MDISetModeBarStatus(ByVal bModeBarVisible As Boolean) Implements INSToolbarsInfo.MDISetModeBarStatus
        moMain.mnuViewModeBar.Checked = bModeBarVisible
    End Sub
    Public ReadOnly Property MDISTBStatusBarTop As Single Implements INSToolbarsInfo.MDISTBStatusBarTop
        Get
            Return moMain.SBTop
        End Get
    End Property
    Public ReadOnly Property MDISTBStatusBarHeight As Single Implements INSToolbarsInfo.MDISTBStatusBarHeight
        Get
            Return moMain.SBHeight
        End Get
    End Property
    Public Property MDISTBStatusBarVisible As Boolean Implements INSToolbarsInfo.MDISTBStatusBarVisible
        Get
            Return moMain.sbStatusVisible
        End Get
        Set(ByVal bVisible As Boolean)
            moMain.sbStatusVisible = bVisible
        End Set
    End Property
    Public Sub ShowChartBookCharts(ByVal bVisible As Boolean) Implements INSToolbarsInfo.ShowChartBookCharts
        For Each oForm As Form In moMain.MdiChildren
            oForm.Visible = bVisible
        Next
    End Sub
    Public ReadOnly Property Mode As enuMode Implements INSToolbarsInfo.Mode
        Get
            Return goGlobals.Mode
        End Get
    End Property

End Class
