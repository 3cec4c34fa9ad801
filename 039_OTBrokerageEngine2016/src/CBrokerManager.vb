Imports DrasaDex
Imports OTUtility2016

' The engine itself, the program's broker manager (047 goBrokerManager; CTesting's events name it "CBrokerManager"):
' the brokerage database, the managers and the paper clients as CTesting.Initialize builds them, the stored brokers
' (CBrokerSettings), the default broker and the charts' broker area. Members no job calls yet throw.
Public Class CBrokerManager
	Implements IBrokerManager

	''' <summary>
	''' Section and item that hold the default broker's name in the INI table of the brokerage
	''' database; CBrokerSettings reads broker user IDs from the same section.
	''' </summary>
	Private Const INI_SECTION_SETTINGS As String = "Brokerage Settings"
	Private Const INI_ITEM_DEFAULT_BROKER As String = "Default Broker"
	''' <summary>
	''' Registration names of the three paper clients in mcolBrokers. PAPER_BROKER is also the
	''' fallback default broker and is always included in BrokerList.
	''' </summary>
	Private Const PAPER_BROKER As String = "Paper"
	Private Const LAB_PAPER_BROKER As String = "Paper-LabMode"
	Private Const GAME_PAPER_BROKER As String = "Paper-GameMode"
	' the personal paper broker's account while it has none (the brokerage toolbar shows the default account)
	Private Const PAPER_ACCOUNT As String = "Paper Account"
	''' <summary>
	''' Starting cash, used only when Initialize finds the paper client without a default account.
	''' </summary>
	Private Const PAPER_ACCOUNT_CASH As Double = 100000
	' the chart's broker (chevron) column, in pixels, while a broker is connected
	Private Const CHEVRON_AREA_WIDTH As Integer = 60

	''' <summary>
	''' Emptied by Shutdown and refilled by Initialize; BrokerClients hands out this same instance.
	''' </summary>
	Private ReadOnly mcolBrokers As New CBrokerClientCollection
	''' <summary>
	''' Either a client held in mcolBrokers or Nothing after Shutdown, which is why members read it
	''' through null checks.
	''' </summary>
	Private moDefaultClient As IBrokerClient
	Private moBrokerageDB As dao.Database
	Private moNotifyManager As CNotificationManager
	Private moDataManager As IDataManager
	Private moAnalyzeManager As IAnalyzeManager
	Private moOTUtility As IOTUtility
	Private moAlertManager As IAlertManager
	Private moTradePlanMgr As ITradePlanManager
	Private moGameControl As IGameControl
	Private moLabControl As ILabControl
	Private mbTradeViewEnabled As Boolean
	''' <summary>
	''' The last data object and plot passed to DrawIntoBuffers for each chart ID; a later call for
	''' the same chart replaces the pair, and DestroyPlot and Shutdown drop it.
	''' </summary>
	Private ReadOnly moPlots As New Dictionary(Of String, KeyValuePair(Of CNSDPBase, CSystemPlotBase))

	Public Sub New()
		' With every sink Nothing and customer number 0, the engine is fully built, but no broker
		' events are advised because oOTBrokerNotify is Nothing.
		Initialize(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
	End Sub

	Public Sub Initialize(oSignalWatch As IOTSignalWatch, oDPManager As IOTDPMgr, oOTAlertNotify As IAlertNotify, oOTFulcrumNotify As IFulcrumNotify, oOTOrderNotify As IOrderEventsNotify, oOTPositionNotify As IPositionEventsNotify, oOTOrderNotificationNotify As IOrderNotificationEventsNotify, oOTBrokerNotify As IBrokerEventsNotify, nCustNum As Integer) Implements IBrokerManager.Initialize
		' Shutdown first, so a second Initialize disconnects the old clients, closes the old
		' database and empties the collection; without this, AddClient would throw on the
		' duplicate paper names.
		Shutdown()
		' Creates the database folder if it is missing. The backslash path from CDBUtils is
		' converted to the platform separator, so this also works where '\' is not a separator.
		IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(CDBUtils.BrokerageDBPath.Replace("\"c, IO.Path.DirectorySeparatorChar)))
		' One synch form is shared by the trade plan manager and all three paper clients.
		Dim frmSynch As New frmThreadSynch
		moBrokerageDB = goDBEngine().OpenDatabase(CDBUtils.BrokerageDBPath)
		' Order matters: the utility, data, analyze and alert managers are built before the trade
		' plan manager and clients, because those take them as constructor arguments.
		moOTUtility = New COTUtility(oSignalWatch, oOTAlertNotify, oOTFulcrumNotify, oOTOrderNotify, oOTPositionNotify, oOTOrderNotificationNotify, oOTBrokerNotify, oDPManager, nCustNum)
		moNotifyManager = New CNotificationManager
		moDataManager = New CDataManager(oSignalWatch, oDPManager)
		moAnalyzeManager = New CAnalyzeManager(moOTUtility)
		moAlertManager = New CAlertManager(moDataManager, moAnalyzeManager, moOTUtility, CDBUtils.BrokerageDBPath)
		moTradePlanMgr = New OTTradePlanEngine2016.CTradePlanManager(Nothing, Nothing, Nothing, moOTUtility, Nothing, frmSynch, moBrokerageDB, True)
		' The plain paper client gets an empty name and REAL_MODE; the lab and game clients get
		' their registration names and modes. All share the same managers, database and synch
		' form.
		mcolBrokers.AddClient(PAPER_BROKER, New OTNirvanaBroker2016.CPaperClient(moDataManager, moAnalyzeManager, moOTUtility, moTradePlanMgr, moNotifyManager, moBrokerageDB, frmSynch, "", enuMode.REAL_MODE, False))
		mcolBrokers.AddClient(LAB_PAPER_BROKER, New OTNirvanaBroker2016.CPaperClient(moDataManager, moAnalyzeManager, moOTUtility, moTradePlanMgr, moNotifyManager, moBrokerageDB, frmSynch, LAB_PAPER_BROKER, enuMode.LAB_MODE, False))
		mcolBrokers.AddClient(GAME_PAPER_BROKER, New OTNirvanaBroker2016.CPaperClient(moDataManager, moAnalyzeManager, moOTUtility, moTradePlanMgr, moNotifyManager, moBrokerageDB, frmSynch, GAME_PAPER_BROKER, enuMode.GAME_MODE, False))
		' The lab control gets the lab paper client looked up by name, so it must come after the
		' AddClient calls above.
		moLabControl = New CLabControl(moDataManager, moAnalyzeManager, mcolBrokers.Client(LAB_PAPER_BROKER), moOTUtility, moNotifyManager, moAlertManager, moBrokerageDB)
		Dim sError As String = ""
		' Adds an account only when the paper client has none yet: PAPER_ACCOUNT as both name and
		' description, with 100000 cash. AddAccount's error text goes into sError and Initialize
		' carries on either way.
		If mcolBrokers.Client(PAPER_BROKER).DefaultAccount Is Nothing Then mcolBrokers.Client(PAPER_BROKER).AddAccount(PAPER_ACCOUNT, PAPER_ACCOUNT, PAPER_ACCOUNT_CASH, Nothing, 1, True, Now, sError)
		moGameControl = New CGameControl(moDataManager, moAnalyzeManager, mcolBrokers.Client(GAME_PAPER_BROKER), moOTUtility, moNotifyManager, moBrokerageDB)
		' Broker events are advised to every client registered at this point, the three paper
		' clients, and only when a sink was passed; the handles that come back are not kept.
		If oOTBrokerNotify IsNot Nothing Then
			For Each oClient In mcolBrokers.Clients
				Dim sHandle As String = ""
				oClient.AdviseBrokerEvents(oOTBrokerNotify, sHandle)
			Next
		End If
		' Falls back to "Paper" when no name is stored. Example: a stored "paper" finds the paper
		' client because lookups ignore case.
		Dim sBroker As String = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName).LoadData(INI_SECTION_SETTINGS, INI_ITEM_DEFAULT_BROKER, PAPER_BROKER)
		' A stored name with no registered client (say "BrokerA", known only to CBrokerSettings)
		' makes Client return Nothing, so the paper client becomes the default.
		moDefaultClient = If(mcolBrokers.Client(sBroker), mcolBrokers.Client(PAPER_BROKER))
	End Sub

	' The brokers whose settings are stored, then the paper broker; returns their count.
	Public Function BrokerList(ByRef asBrokers() As String) As Integer Implements IBrokerManager.BrokerList
		Dim asStored() As String = Nothing
		' Using opens a second connection to the same database file and closes it when the names
		' are read.
		Using oSettings As New CBrokerSettings(CDBUtils.BrokerageDBPath)
			oSettings.GetNames(asStored)
		End Using
		Dim colNames As New List(Of String)(asStored)
		' Paper is added only if no stored name matches it ignoring case, so it appears once.
		' Example: stored {"BrokerA"} gives {"BrokerA","Paper"} and 2; stored {"BrokerA","paper"}
		' gives those two unchanged.
		If Not colNames.Contains(PAPER_BROKER, StringComparer.OrdinalIgnoreCase) Then colNames.Add(PAPER_BROKER)
		' Names here need not be registered clients; SetDefaultBroker accepts only names held in
		' mcolBrokers.
		asBrokers = colNames.ToArray()
		Return asBrokers.Length
	End Function

	Public Function SetDefaultBroker(sBroker As String, bFromUI As Boolean, ByRef sError As String) As Boolean Implements IBrokerManager.SetDefaultBroker
		' An unknown name leaves the current default and the stored setting untouched. The check
		' ignores case, like the collection.
		If Not mcolBrokers.ContainsClient(sBroker) Then sError = TL("The broker '%1' is not known.", sBroker) : Return False
		moDefaultClient = mcolBrokers.Client(sBroker)
		' The name is saved as the caller spelled it, and the next Initialize reads that spelling
		' back.
		Call New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName).SaveData(INI_SECTION_SETTINGS, INI_ITEM_DEFAULT_BROKER, sBroker)
		Return True
	End Function

	' The chart's broker column: none while the default broker is not connected.
	Public Function ChevronAreaWidth(sChartID As String, oPicture As IOTPicture, oDP As CNSDPBase) As Integer Implements IBrokerManager.ChevronAreaWidth
		' Example: with the default broker connected and a data object given, this returns 60. A
		' disconnected broker, no default (as after Shutdown) or no data object gives 0. Chart ID
		' and picture do not change the result.
		If moDefaultClient Is Nothing OrElse Not moDefaultClient.Connected OrElse oDP Is Nothing Then Return 0
		Return CHEVRON_AREA_WIDTH
	End Function

	Public Sub DrawIntoBuffers(oDP As CNSDPBase, oPlot As CSystemPlotBase, sChartID As String) Implements IBrokerManager.DrawIntoBuffers
		' Only records the pair (adding or replacing it); nothing is drawn here.
		moPlots(sChartID) = New KeyValuePair(Of CNSDPBase, CSystemPlotBase)(oDP, oPlot)
	End Sub

	Public Sub DestroyPlot(sChartID As String) Implements IBrokerManager.DestroyPlot
		' An unknown chart ID is ignored.
		moPlots.Remove(sChartID)
	End Sub

	Public Function EnableTradeView(bEnable As Boolean, bFromUI As Boolean) As Boolean Implements IBrokerManager.EnableTradeView
		' Only records the flag; it returns True for either value, and TradeViewEnabled is the
		' only member that reads it.
		mbTradeViewEnabled = bEnable
		Return True
	End Function

	Public ReadOnly Property TradeViewEnabled As Boolean Implements IBrokerManager.TradeViewEnabled
		Get
			Return mbTradeViewEnabled
		End Get
	End Property

	' No elite (portfolio server) connection is made by this engine.
	Public Function ConnectToElite() As Boolean Implements IBrokerManager.ConnectToElite
		Return False
	End Function

	Public ReadOnly Property EliteConnected As Boolean Implements IBrokerManager.EliteConnected
		Get
			Return False
		End Get
	End Property

	Public Function HasAPIBroker() As Boolean Implements IBrokerManager.HasAPIBroker
		' Checks every client in the live collection; an empty collection, as after Shutdown,
		' gives False.
		Return mcolBrokers.Clients.Any(Function(o) Not o.PaperBased)
	End Function

	Public Sub Shutdown() Implements IBrokerManager.Shutdown
		' Connected clients are disconnected before the collection is cleared; the loop runs over
		' the Clients snapshot, so clearing afterwards is safe for the loop.
		For Each oClient In mcolBrokers.Clients
			If oClient.Connected Then oClient.Disconnect()
		Next
		mcolBrokers.ClearClients()
		moDefaultClient = Nothing
		moPlots.Clear()
		' Closes the database only if it is open, so Shutdown can run more than once: Initialize
		' calls it first and Dispose calls it again.
		If moBrokerageDB IsNot Nothing Then moBrokerageDB.Close()
		moBrokerageDB = Nothing
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Shutdown()
	End Sub

	Public ReadOnly Property BrokerClients As IBrokerClientCollection Implements IBrokerManager.BrokerClients
		Get
			' Returns the live collection, so clients added or removed through it are seen by
			' HasAPIBroker, SetDefaultBroker and Shutdown.
			Return mcolBrokers
		End Get
	End Property

	Public ReadOnly Property DefaultBroker As IBrokerClient Implements IBrokerManager.DefaultBroker
		Get
			Return moDefaultClient
		End Get
	End Property

	Public ReadOnly Property GlobalTradePlanManager As ITradePlanManager Implements IBrokerManager.GlobalTradePlanManager
		Get
			' GlobalTradePlanManager and TradePlanManager return the same manager built in
			' Initialize.
			Return moTradePlanMgr
		End Get
	End Property

	Public ReadOnly Property TradePlanManager As ITradePlanManager Implements IBrokerManager.TradePlanManager
		Get
			Return moTradePlanMgr
		End Get
	End Property

	Public ReadOnly Property AlertManager As IAlertManager Implements IBrokerManager.AlertManager
		Get
			Return moAlertManager
		End Get
	End Property

	Public ReadOnly Property AnalyzeManager As IAnalyzeManager Implements IBrokerManager.AnalyzeManager
		Get
			Return moAnalyzeManager
		End Get
	End Property

	Public ReadOnly Property DataManager As IDataManager Implements IBrokerManager.DataManager
		Get
			Return moDataManager
		End Get
	End Property

	Public ReadOnly Property GameControl As IGameControl Implements IBrokerManager.GameControl
		Get
			Return moGameControl
		End Get
	End Property

	Public ReadOnly Property LabControl As ILabControl Implements IBrokerManager.LabControl
		Get
			Return moLabControl
		End Get
	End Property

	Public ReadOnly Property OTUtility As IOTUtility Implements IBrokerManager.OTUtility
		Get
			Return moOTUtility
		End Get
	End Property

	Public ReadOnly Property BrokerageDB As Object Implements IBrokerManager.BrokerageDB
		Get
			' The DAO database opened in Initialize, typed as Object for the interface; it is
			' Nothing after Shutdown.
			Return moBrokerageDB
		End Get
	End Property

	' The portfolio window (040): the brokers, the default broker's accounts and positions, and its order entry
	Public Sub ShowAccountInfo() Implements IBrokerManager.ShowAccountInfo, IBrokerManager.ShowPositionInfo, IBrokerManager.ShowOrderInfo, IBrokerManager.UpdatePortfolio
		' One method implements four interface members, so the account, position, order and
		' portfolio-update requests all open the same window.
		OTBrokerageUI2016.frmPortfolio.ShowPortfolio(Me)
	End Sub

	' The broker settings: which broker is the default one and its connection, in the same window
	Public Function EditSettings() As Boolean Implements IBrokerManager.EditSettings
		OTBrokerageUI2016.frmPortfolio.ShowPortfolio(Me)
		' Returns True whatever the user does in the window.
		Return True
	End Function

	' TradeView, the strategy-runner server's trader community (046): a session for the default account, opened at the
	' address of the program's StrategyRunnerServerAddress setting; a message tells whether it started, the server's refusal
	' or that the server can't be reached.
	Public Sub ShowTradeViewUI(oParent As System.Windows.Forms.IWin32Window) Implements IBrokerManager.ShowTradeViewUI
		' The binding uses no security over net.tcp, and each call builds a new channel with a new
		' callback object; the address is read from the application's config settings.
		Dim oChannel As New StrategyRunner.StrategyRunnerServerChannel(New ServiceModel.InstanceContext(New CTradeViewCallback), New ServiceModel.NetTcpBinding(ServiceModel.SecurityMode.None), New ServiceModel.EndpointAddress(Configuration.ConfigurationManager.AppSettings("StrategyRunnerServerAddress")))
		' Mono's channel leaves a transaction of its own as the thread's ambient one, which the program's later database
		' connections would join (and lock each other out): the thread gets its own back
		Dim oAmbient As Transactions.Transaction = Transactions.Transaction.Current
		Try
			' The account is empty when there is no default broker or it has no default account.
			' The null-conditional keeps the first read from throwing when moDefaultClient is
			' Nothing.
			Dim sAccount As String = If(moDefaultClient?.DefaultAccount Is Nothing, "", moDefaultClient.DefaultAccount.AccountName)
			' The Begin and End calls run back to back, so this blocks the calling thread until
			' the server answers or the call fails.
			Dim oResult As OmniVest.OmniVestResult = oChannel.Server.EndStartTradeViewSession(oChannel.Server.BeginStartTradeViewSession(sAccount, False, Nothing, Nothing))
			' Traders data is requested only after a successful start. Its result replaces
			' oResult, so when both calls run, the message reflects the second one.
			If oResult.Success Then oResult = oChannel.Server.EndGetTradeViewTradersData(oChannel.Server.BeginGetTradeViewTradersData(Nothing, Nothing))
			System.Windows.Forms.MessageBox.Show(oParent, If(oResult.Success, TL("TradeView session started."), TL("The TradeView server refused: %1", oResult.ErrorMessage)), TL("TradeView"))
		Catch ex As Exception When TypeOf ex Is ServiceModel.CommunicationException OrElse TypeOf ex Is TimeoutException OrElse TypeOf ex Is Net.Sockets.SocketException
			' Mono's channel that could not be made can't be aborted either
			If TypeOf ex Is Net.Sockets.SocketException Then oChannel = Nothing
			System.Windows.Forms.MessageBox.Show(oParent, TL("The TradeView server can't be reached."), TL("TradeView"))
		Finally
			' Runs on every path and aborts rather than closes. The null-conditional covers the
			' socket case, where oChannel was set to Nothing.
			oChannel?.Abort()
			' Restores whatever ambient transaction the thread had before, including Nothing, even
			' when a call threw.
			Transactions.Transaction.Current = oAmbient
		End Try
	End Sub

	' The default broker's open order notifications
	Public Sub ShowNotifications() Implements IBrokerManager.ShowNotifications
		' Does nothing when there is no default broker, for example after Shutdown.
		moDefaultClient?.ShowNotifications()
	End Sub

	' Elite Trader's settings are kept by the maker's Elite account service, which this engine never connects to (ConnectToElite)
	Public Sub EditEliteTraderSettings() Implements IBrokerManager.EditEliteTraderSettings
		' Shows the message only; no connection is tried.
		System.Windows.Forms.MessageBox.Show(TL("The account service cannot be reached."), TL("Elite Trader"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
	End Sub

#Region "Not called by any job yet"
	Public Function GenerateReport(oDPMgr As IOTDPMgr, nReportType As enuReportTypes, sAccountName As String, dBeginDate As Date, dEndDate As Date, bShortTerm As Boolean, bPrint As Boolean) As Boolean Implements IBrokerManager.GenerateReport
		' Every member in this region throws NotSupportedException, so any caller that reaches one
		' fails at once.
		Throw New NotSupportedException()
	End Function
	Public Sub RefreshEliteTraderAccounts() Implements IBrokerManager.RefreshEliteTraderAccounts
		Throw New NotSupportedException()
	End Sub
	Public Function HasGXTrader() As Boolean Implements IBrokerManager.HasGXTrader
		Throw New NotSupportedException()
	End Function
	Public Function HasTradeKing() As Boolean Implements IBrokerManager.HasTradeKing
		Throw New NotSupportedException()
	End Function
	Public Sub SynchOpenPositions() Implements IBrokerManager.SynchOpenPositions
		Throw New NotSupportedException()
	End Sub
	Public Sub ReInitSecurity() Implements IBrokerManager.ReInitSecurity
		Throw New NotSupportedException()
	End Sub
	Public Sub ImportPortfolio(sPortfolioDBPath As String, sOTDBPath As String) Implements IBrokerManager.ImportPortfolio
		Throw New NotSupportedException()
	End Sub
	Public Function GetSimulationAccounts(ByRef asAccountNames() As String) As Integer Implements IBrokerManager.GetSimulationAccounts
		Throw New NotSupportedException()
	End Function
	Public Function GetSimulationOrdersFromPortfolio(sAccountName As String, ByRef aoOrders() As CEquityOrder) As Integer Implements IBrokerManager.GetSimulationOrdersFromPortfolio
		Throw New NotSupportedException()
	End Function
	Public Sub DrawBuffers(sChartID As String) Implements IBrokerManager.DrawBuffers
		Throw New NotSupportedException()
	End Sub
	Public Function MouseMove(nButton As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, sChartID As String) As Boolean Implements IBrokerManager.MouseMove
		Throw New NotSupportedException()
	End Function
	Public Function MouseDown(nButton As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, sChartID As String) As Boolean Implements IBrokerManager.MouseDown
		Throw New NotSupportedException()
	End Function
	Public Function MouseUp(Button As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, sChartID As String) As Boolean Implements IBrokerManager.MouseUp
		Throw New NotSupportedException()
	End Function
	Public Function PublishStrategyStarted(sStrategy As String, ByRef sErrors As String) As Boolean Implements IBrokerManager.PublishStrategyStarted
		Throw New NotSupportedException()
	End Function
	Public Function PublishStrategyFinished(sStrategy As String, sClientErrors As String, ByRef sServerErrors As String) As Boolean Implements IBrokerManager.PublishStrategyFinished
		Throw New NotSupportedException()
	End Function
	Public Sub CreateEliteTraderDeferred() Implements IBrokerManager.CreateEliteTraderDeferred
		Throw New NotSupportedException()
	End Sub
	Public Sub SendOrderAndPositionToOmniVest(oOrder As IOrder, oPosition As IPosition) Implements IBrokerManager.SendOrderAndPositionToOmniVest
		Throw New NotSupportedException()
	End Sub
	Public Function EliteSupportsOrder(sAccount As String, nOrderType As IOrder.enuOrderType, sSymbol As String, nSymbolType As enuSymbolType, ByRef sReason As String) As Boolean Implements IBrokerManager.EliteSupportsOrder
		Throw New NotSupportedException()
	End Function
	Public Function AccountTradedIntoElite(sAccount As String) As Boolean Implements IBrokerManager.AccountTradedIntoElite
		Throw New NotSupportedException()
	End Function
	Public ReadOnly Property GlobalFulcrumManager As IFulcrumManager Implements IBrokerManager.GlobalFulcrumManager
		Get
			' Property getters in this region throw too, so even reading them fails.
			Throw New NotSupportedException()
		End Get
	End Property
	Public ReadOnly Property PortfolioDateUpdated As Date Implements IBrokerManager.PortfolioDateUpdated
		Get
			Throw New NotSupportedException()
		End Get
	End Property
#End Region

End Class
