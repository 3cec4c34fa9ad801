''' <summary>
''' Coordinates the set of broker clients and the managers exposed alongside them, such as trade
''' plans, alerts, analysis and data. Initialize receives the signal watch, the data-provider
''' manager, a customer number, and the notification sinks for alerts, fulcrum, orders, positions,
''' order notifications and broker events. One broker is held as the default, chosen through
''' SetDefaultBroker. It also draws per-chart plots and handles mouse input for a chart named by
''' sChartID.
''' </summary>
<System.Runtime.InteropServices.Guid("406A5044-B4CF-46D4-B3B8-49DABE1313F9")> _
Public Interface IBrokerManager
    Inherits IDisposable

    Sub Initialize(oSignalWatch As IOTSignalWatch, oDPManager As IOTDPMgr, oOTAlertNotify As IAlertNotify, oOTFulcrumNotify As IFulcrumNotify, oOTOrderNotify As IOrderEventsNotify, oOTPositionNotify As IPositionEventsNotify, oOTOrderNotificationNotify As IOrderNotificationEventsNotify, oOTBrokerNotify As IBrokerEventsNotify, nCustNum As Integer)
    ''' <summary>
    ''' Fills asBrokers through ByRef and also returns an Integer. GetSimulationAccounts and
    ''' GetSimulationOrdersFromPortfolio use the same ByRef-array-plus-Integer shape.
    ''' </summary>
    Function BrokerList(ByRef asBrokers() As String) As Integer
    Function GenerateReport(oDPMgr As IOTDPMgr, nReportType As enuReportTypes, sAccountName As String, dBeginDate As Date, dEndDate As Date, bShortTerm As Boolean, bPrint As Boolean) As Boolean
    Function EditSettings() As Boolean
    Sub EditEliteTraderSettings()
    Sub RefreshEliteTraderAccounts()


#Region "API Brokers"

    Function HasAPIBroker() As Boolean
    Function HasGXTrader() As Boolean
    Function HasTradeKing() As Boolean
    ''' <summary>
    ''' Reports failure through the Boolean result together with a ByRef sError message.
    ''' </summary>
    Function SetDefaultBroker(sBroker As String, bFromUI As Boolean, ByRef sError As String) As Boolean
    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    Sub SynchOpenPositions()
    Sub Shutdown()
    Sub ReInitSecurity()
    Sub ImportPortfolio(sPortfolioDBPath As String, sOTDBPath As String)
    Sub UpdatePortfolio()
    Sub ShowNotifications()
    Function GetSimulationAccounts(ByRef asAccountNames() As String) As Integer

#End Region

#Region "Paper Trading Broker"

    Function GetSimulationOrdersFromPortfolio(sAccountName As String, ByRef aoOrders() As CEquityOrder) As Integer
    ''' <summary>
    ''' The drawing and mouse members all take sChartID, so each chart's plot state is addressed
    ''' separately. DestroyPlot takes the same ID.
    ''' </summary>
    Sub DrawIntoBuffers(oDP As CNSDPBase, oPlot As CSystemPlotBase, sChartID As String)
    Sub DrawBuffers(sChartID As String)
    Sub DestroyPlot(sChartID As String)
    ''' <summary>
    ''' Each mouse handler receives the button, key masks and pointer position, plus the chart
    ''' area's origin and size, and returns a Boolean.
    ''' </summary>
    Function MouseMove(nButton As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, sChartID As String) As Boolean
    Function MouseDown(nButton As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, sChartID As String) As Boolean
    Function MouseUp(Button As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, sChartID As String) As Boolean
    Function ChevronAreaWidth(sChartID As String, oPicture As IOTPicture, oDP As CNSDPBase) As Integer


#End Region

#Region "Elite Trader"

    Function ConnectToElite() As Boolean
    Function PublishStrategyStarted(sStrategy As String, ByRef sErrors As String) As Boolean
    ''' <summary>
    ''' Takes client-side errors in and passes server-side errors back through ByRef sServerErrors.
    ''' </summary>
    Function PublishStrategyFinished(sStrategy As String, sClientErrors As String, ByRef sServerErrors As String) As Boolean
    Sub CreateEliteTraderDeferred()
    Sub SendOrderAndPositionToOmniVest(oOrder As IOrder, oPosition As IPosition)
    ''' <summary>
    ''' Answers whether an account can take this order type and symbol, passing the reason back in
    ''' ByRef sReason.
    ''' </summary>
    Function EliteSupportsOrder(sAccount As String, nOrderType As IOrder.enuOrderType, sSymbol As String, nSymbolType As enuSymbolType, ByRef sReason As String) As Boolean
    Function AccountTradedIntoElite(sAccount As String) As Boolean

#End Region

    Function EnableTradeView(bEnable As Boolean, bFromUI As Boolean) As Boolean
    ReadOnly Property TradeViewEnabled() As Boolean
    Sub ShowTradeViewUI(oParent As System.Windows.Forms.IWin32Window)

    ReadOnly Property BrokerClients() As DrasaDex.IBrokerClientCollection
    ReadOnly Property DefaultBroker() As DrasaDex.IBrokerClient
    ReadOnly Property GlobalTradePlanManager() As DrasaDex.ITradePlanManager
    ReadOnly Property GlobalFulcrumManager() As DrasaDex.IFulcrumManager
    ReadOnly Property TradePlanManager() As DrasaDex.ITradePlanManager
    ReadOnly Property AlertManager() As DrasaDex.IAlertManager
    ReadOnly Property AnalyzeManager() As DrasaDex.IAnalyzeManager
    ReadOnly Property DataManager() As DrasaDex.IDataManager
    ReadOnly Property GameControl() As DrasaDex.IGameControl
    ReadOnly Property LabControl() As DrasaDex.ILabControl
    ReadOnly Property OTUtility() As DrasaDex.IOTUtility
    ReadOnly Property BrokerageDB() As Object
    ReadOnly Property PortfolioDateUpdated() As Date
    ReadOnly Property EliteConnected() As Boolean

End Interface
