Imports DrasaDex
Imports OTBrokerageEngine2016
Imports OTBrokerageUI2016
Imports Xunit

Public Class BrokerManagerTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTBrokerageEngine2016.Tests.log")
    End Sub

    <Fact>
    Public Sub ListsTheStoredBrokersAndWidensTheChartOnceConnected()
        Dim oManager As IBrokerManager = New CBrokerManager
        Try
            Dim oIni As New OTUtility2016.CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            oIni.SaveData("Brokerage Settings", "Interactive Brokers_UserID", "u1")
            oIni.SaveData("Brokerage Settings", "Interactive Brokers_Password", "p1")
            Dim asBrokers() As String = Nothing
            Assert.Equal(2, oManager.BrokerList(asBrokers))
            Assert.Equal({"Interactive Brokers", "Paper"}, asBrokers)

            Dim oDP As New CNSDPBase
            Assert.Equal("Paper", oManager.DefaultBroker.Name)
            Assert.Equal(0, oManager.ChevronAreaWidth("C1", Nothing, oDP))
            oManager.DefaultBroker.Connect("u", "p", "Paper", "", 0, 0, "", "", 60, 0, "", "", "", "", False, "")
            Assert.True(oManager.ChevronAreaWidth("C1", Nothing, oDP) > 0)
        Finally
            oManager.Dispose()
        End Try
    End Sub

    ' View > Portfolio / the toolbar's order buttons: the manager's order window connects the paper broker, adds an account (the new default one) and places an order on it that shows as its position.
    <Fact>
    Public Sub OrderFromTheOrderWindow_ShowsAsPosition()
        Dim oManager As IBrokerManager = New CBrokerManager
        Assert.NotNull(oManager.DefaultBroker.DefaultAccount) ' the brokerage toolbar shows its name when it loads
        oManager.ShowOrderInfo()
        Using frm As frmPortfolio = frmPortfolio.ShowPortfolio(oManager)
            frm.cmdConnect.PerformClick()
            frm.txtAccount.Text = "Main"
            frm.cmdAddAccount.PerformClick()
            frm.txtSymbol.Text = "dell"
            frm.cmbAction.SelectedItem = IOrder.enuOrderAction.enuSellShort
            frm.txtQuantity.Text = "30"
            frm.cmdPlace.PerformClick()
            Assert.Equal(30.0F, oManager.DefaultBroker.OpenPositionCollection.Position("Main", "DELL", "", "", enuSymbolType.enuSymbolTypeStock)("DELL", enuSymbolType.enuSymbolTypeStock).PendingSellQuantity)
            Assert.Equal({"Main", "DELL", "0", "0", "30"}, frm.lvPositions.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(o) o.Text))
            ' the brokerage toolbar's Exit: closing the position cancels its open order and the position goes
            Assert.True(oManager.DefaultBroker.CloseEntirePosition("Main", "DELL", "", "", enuSymbolType.enuSymbolTypeStock, False, ""))
            Assert.False(oManager.DefaultBroker.OpenPositionCollection.ContainsPosition("Main", "DELL", "", "", enuSymbolType.enuSymbolTypeStock))
        End Using
        oManager.Dispose()
    End Sub

    ' The action run while a timer answers the windows it opens: the trade plan template dialog with OK (given the name
    ' sName where one is given), and Mono's message box closed, its text kept
    Friend Shared Function MessageOf(oAction As Action, Optional sName As String = Nothing) As String
        Dim sShown As String = Nothing, oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If frm.GetType().Name = "MessageBoxForm" Then
                                            sShown = CStr(frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm))
                                            frm.Close()
                                        ElseIf frm.Text = TL("Trade Plan Template") Then
                                            If sName IsNot Nothing Then CType(frm.Controls.OfType(Of PropertyGrid).Single().SelectedObject, OTTradePlanEngine2016.CTradePlanTemplate).TemplateName = sName
                                            frm.AcceptButton.PerformClick()
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        oAction()
        oTimer.Dispose()
        Return sShown
    End Function

    ' The TradeView toolbar's button with no strategy-runner server at the program's address: the program's message, no exception.
    <Fact>
    Public Sub TradeViewWithNoServer_SaysTheServerCannotBeReached()
        Dim oManager As IBrokerManager = New CBrokerManager
        Assert.Equal(TL("The TradeView server can't be reached."), MessageOf(Sub() oManager.ShowTradeViewUI(Nothing)))
        oManager.Dispose()
    End Sub

    ' Edit > Trade Plans, New: a template left without a name is not saved, and the user is told why.
    <Fact>
    Public Sub TradePlanTemplateWithoutName_TellsTheUser()
        Dim oManager As IBrokerManager = New CBrokerManager, sError As String = ""
        oManager.TradePlanManager.ManageTemplates(False, sError)
        Dim frm As OTTradePlanEngine2016.frmTradePlans = Application.OpenForms.OfType(Of OTTradePlanEngine2016.frmTradePlans).Last()
        Dim cmdNew As Button = frm.lstTemplates.Parent.Controls.OfType(Of FlowLayoutPanel).Single().Controls.OfType(Of Button).First(Function(b) b.Text = TL("New..."))
        Assert.Equal(TL("The template needs a name."), MessageOf(Sub() cmdNew.PerformClick()))
        frm.Close()
        oManager.Dispose()
    End Sub

    ' Edit > Trade Plans: a template saved in the brokerage database is listed back by the next start's manager.
    <Fact>
    Public Sub TradePlanTemplate_IsSavedAndListedBack()
        Dim oManager As IBrokerManager = New CBrokerManager, sError As String = ""
        Assert.True(oManager.TradePlanManager.SaveTemplate(New OTTradePlanEngine2016.CTradePlanTemplate With {.TemplateName = "Swing", .Quantity = 50}, sError), sError)
        oManager.Dispose()
        oManager = New CBrokerManager
        Assert.Contains("Swing", oManager.TradePlanManager.TemplateNames())
        Assert.Equal(50.0F, CType(oManager.TradePlanManager.TradePlanTemplate("Swing"), OTTradePlanEngine2016.CTradePlanTemplate).Quantity)
        oManager.Dispose()
    End Sub

    ' The brokerage toolbar's long button over a chart: a trade plan from the default template places its entry order in the paper broker's default account.
    <Fact>
    Public Sub TradePlanFromAChart_PlacesItsEntryOrderAtThePaperBroker()
        Dim oManager As IBrokerManager = New CBrokerManager, sError As String = ""
        OTUtility2016.modUtilityMain.goBrokerManager = oManager
        oManager.TradePlanManager.SaveTemplate(New OTTradePlanEngine2016.CTradePlanTemplate With {.TemplateName = "Swing", .Quantity = 50}, sError)
        Dim oDP As New CNSDPBase
        oDP.Initialize("QQX", "", "", enuSymbolType.enuSymbolTypeStock, 0.01, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim oTPM As ITradePlanManager = oManager.TradePlanManager, sAccount As String = oManager.DefaultBroker.DefaultAccount.AccountName
        Assert.False(oTPM.CreateTradePlan(oDP, 0, 12.5, IOrder.enuOrderAction.enuBuy, "", False, False, sError)) ' the paper broker is not connected yet
        oManager.DefaultBroker.Connect("u", "p", "Paper", "", 0, 0, "", "", 60, 0, "", "", "", "", False, "")
        Assert.True(oTPM.CreateTradePlan(oDP, 0, 12.5, IOrder.enuOrderAction.enuBuy, "", False, False, sError), sError)
        Dim fQuantity As Single = CType(oTPM.TradePlanTemplate(oTPM.DefaultTemplate), OTTradePlanEngine2016.CTradePlanTemplate).Quantity
        Assert.Equal(fQuantity, oManager.DefaultBroker.OpenPositionCollection.Position(sAccount, "QQX", "", "", enuSymbolType.enuSymbolTypeStock)("QQX", enuSymbolType.enuSymbolTypeStock).PendingBuyQuantity)
        Assert.Equal(1, oTPM.NumActiveTradeplans(sAccount))
        Assert.True(oTPM.CloseTradePlan(sAccount, "QQX", "", "", enuSymbolType.enuSymbolTypeStock, False, sError))
        Assert.Equal(0, oTPM.NumActiveTradeplans(sAccount))
        Assert.False(oManager.DefaultBroker.OpenPositionCollection.ContainsPosition(sAccount, "QQX", "", "", enuSymbolType.enuSymbolTypeStock)) ' its entry order cancelled
        oManager.Dispose()
    End Sub

    ' The chart's Add Alert and View > Alerts: the alerts the manager adds and keeps (in the brokerage database) are listed in the next start's alerts window.
    <Fact>
    Public Sub AlertAdded_IsListedUntilRemoved()
        Dim oManager As IBrokerManager = New CBrokerManager, nID1, nID2 As Integer
        Dim oSymbol As INSSymbol = New OTProcess2016.CSymbol ' no profile open: the symbol has no name
        Assert.True(oManager.AlertManager.AddRegularAlert(oSymbol, 12.5, True, nID1))
        Assert.True(oManager.AlertManager.AddRegularAlert(oSymbol, 14, True, nID2))
        oManager.AlertManager.RemoveAlert(nID1, True)
        oManager.Dispose()
        oManager = New CBrokerManager
        oManager.AlertManager.ViewAlerts()
        Dim frm As frmAlerts = Application.OpenForms.OfType(Of frmAlerts).Last()
        Assert.Equal({"14"}, frm.lvAlerts.Items.Cast(Of ListViewItem).Where(Function(o) {nID1, nID2}.Contains(CInt(o.Tag))).Select(Function(o) o.SubItems(2).Text))
        oManager.AlertManager.RemoveAlert(nID2, True)
        oManager.AlertManager.HideAlerts()
        oManager.Dispose()
    End Sub

End Class
