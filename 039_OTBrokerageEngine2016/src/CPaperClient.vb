Imports DrasaDex

Namespace Global.OTNirvanaBroker2016

	' The paper broker the engine trades against locally (CTesting: "Paper", "Paper-LabMode", "Paper-GameMode"):
	' accounts, and orders kept as pending quantities of the account's open positions. Members no job calls yet throw.
	Public Class CPaperClient
		Implements IBrokerClient

		''' <summary>
		''' Serves both as the fixed Broker value and as the Name this client uses when it is
		''' constructed with a null or empty name.
		''' </summary>
		Private Const PAPER_BROKER As String = "Paper"

		Private ReadOnly moDataManager As IDataManager
		Private ReadOnly moAnalyzeManager As IAnalyzeManager
		Private ReadOnly moOTUtility As IOTUtility
		Private ReadOnly moNotifyManager As OTBrokerageEngine2016.CNotificationManager
		Private ReadOnly moBrokerageDB As dao.Database
		Private ReadOnly moThreadSynch As Form
		Private ReadOnly msName As String
		Private ReadOnly mnMode As enuMode
		Private ReadOnly mbOther As Boolean
		''' <summary>
		''' The five subscriber tables map a GUID handle from Advise to a subscriber; the matching
		''' Unadvise call removes an entry by that handle, and Dispose empties every table. Connect
		''' and Disconnect raise events only to the broker table.
		''' </summary>
		Private ReadOnly moBrokerNotify As New Dictionary(Of String, IBrokerEventsNotify)
		Private ReadOnly moAccountNotify As New Dictionary(Of String, IAccountEventsNotify)
		Private ReadOnly moOrderNotify As New Dictionary(Of String, IOrderEventsNotify)
		Private ReadOnly moOrderNotificationNotify As New Dictionary(Of String, IOrderNotificationEventsNotify)
		Private ReadOnly moPositionNotify As New Dictionary(Of String, IPositionEventsNotify)
		''' <summary>
		''' Counts the orders this instance has placed and is never reset or decreased, so every
		''' token built from it stays unique for the client's lifetime, even after its order is
		''' canceled.
		''' </summary>
		Private mnOrderNumber As Integer
		''' <summary>
		''' Open orders keyed by their token: PlaceOrder adds an entry, CancelOrder removes it, and
		''' CancelOrders scans it by account and symbol to find the tokens to cancel.
		''' </summary>
		Private ReadOnly moOrders As New Dictionary(Of String, CTypePlaceOrderDetails)
		''' <summary>
		''' Open order notifications in the order they were added; AddOpenNotification appends,
		''' ClearOpenNotifications removes by key, and ShowNotifications displays them.
		''' </summary>
		Private ReadOnly moNotifications As New List(Of IOrderNotification)

		''' <summary>
		''' Only stores its arguments; the client starts disconnected, so PlaceOrder refuses orders
		''' until Connect has been called.
		''' </summary>
		Public Sub New(oDataManager As IDataManager, oAnalyzeManager As IAnalyzeManager, oOTUtility As IOTUtility, oTradePlanManager As ITradePlanManager, oNotifyManager As OTBrokerageEngine2016.CNotificationManager, oBrokerageDB As dao.Database, oThreadSynch As Form, sName As String, nMode As enuMode, bOther As Boolean)
			moDataManager = oDataManager : moAnalyzeManager = oAnalyzeManager : moOTUtility = oOTUtility : TradePlanManager = oTradePlanManager
			moNotifyManager = oNotifyManager : moBrokerageDB = oBrokerageDB : moThreadSynch = oThreadSynch : msName = sName : mnMode = nMode : mbOther = bOther
		End Sub

		''' <summary>
		''' No broker is contacted and every argument except user, password and timeout is ignored,
		''' so the call always succeeds. The connected flag is set before any event is raised, so a
		''' subscriber that reads Connected from inside OnConnect already sees True.
		''' </summary>
		Public Function Connect(sUserID As String, sPassword As String, sBrokerName As String, sHost As String, nPort As Integer, nClientID As Integer, sToken As String, sTokenSecret As String, nTimeout As Integer, fMaxLeverage As Single, sForexSpotCode As String, sForexContributor As String, sPrimaryExchange As String, sDefaultCurrency As String, ByRef bUnrecoverableError As Boolean, ByRef sError As String) As Boolean Implements IBrokerClient.Connect
			mbConnected = True : msUserID = sUserID : msPassword = sPassword : mnTimeout = nTimeout
			' Enumerating a ToArray snapshot lets a subscriber unadvise from inside its handler
			' without breaking the loop over the dictionary.
			For Each o In moBrokerNotify.Values.ToArray()
				' Each subscriber gets OnConnect followed by OnLogon reporting success, both
				' carrying this client's Name.
				o.OnConnect(Name) : o.OnLogon(Name, True)
			Next
			Return True
		End Function

		''' <summary>
		''' Only the flag changes; accounts, positions and open orders stay in place, but PlaceOrder
		''' rejects new orders until the client reconnects.
		''' </summary>
		Public Function Disconnect() As Boolean Implements IBrokerClient.Disconnect
			mbConnected = False
			For Each o In moBrokerNotify.Values.ToArray()
				o.OnDisconnect(Name, False)
			Next
			Return True
		End Function

		' A paper order is taken when the account exists; it waits as a pending buy or sell quantity of the account's position in the symbol.
		Public Function PlaceOrder(oOrderDetails As CTypePlaceOrderDetails, ByRef sOrderToken As String, ByRef aoOrdersToSubmit As List(Of ITradePlanOrder)) As Boolean Implements IBrokerClient.PlaceOrder
			With oOrderDetails
				' Rejects the order when the client is disconnected, the account is unknown, or
				' the quantity is zero or negative. It returns False before the counter moves, so
				' sOrderToken keeps whatever value the caller passed in.
				If Not mbConnected OrElse Not AccountCollection.ContainsAccount(.sAccountName) OrElse .fQuantity <= 0 Then Return False
				' The counter is incremented before the token is built, so the first order gets 1.
				' For example, the third order of a client named "Paper" gets the token "Paper-3".
				mnOrderNumber += 1
				sOrderToken = Name & "-" & mnOrderNumber
				' Dictionary.Add throws on a duplicate key; because the counter only grows and
				' Name is fixed, each token is new.
				moOrders.Add(sOrderToken, oOrderDetails)
				' Lookup uses empty country and exchange with the stock type, the same key that
				' CancelOrder and CloseEntirePosition use. CPositionCollection matches these keys
				' case-insensitively and treats Nothing as empty.
				Dim oManager As IPositionManager = OpenPositionCollection.Position(.sAccountName, .sSymbol, "", "", enuSymbolType.enuSymbolTypeStock)
				If oManager Is Nothing Then
					' A new manager takes the token of the order that opened it as its ID, so
					' looking up a position by ID finds it under that first order's token.
					oManager = New OTBrokerageEngine2016.CPositionManager With {.ID = sOrderToken, .AccountName = oOrderDetails.sAccountName, .Symbol = oOrderDetails.sSymbol, .Country = "", .Exchange = "", .SymbolType = enuSymbolType.enuSymbolTypeStock}
					OpenPositionCollection.AddPosition(oManager)
				End If
				Dim oPosition As IPosition = oManager.Position(.sSymbol, enuSymbolType.enuSymbolTypeStock)
				If oPosition Is Nothing Then
					' The position is created on the first order for the symbol, with price factor
					' 1 and the periodicity and compression of that order; later orders do not
					' change these.
					oPosition = New OTBrokerageEngine2016.CPosition With {.AccountName = oOrderDetails.sAccountName, .Symbol = oOrderDetails.sSymbol, .Country = "", .Exchange = "", .SymbolType = enuSymbolType.enuSymbolTypeStock, .Periodicity = oOrderDetails.nPeriodicity, .Compression = oOrderDetails.nCompression, .PriceFactor = 1}
					oManager.AddPosition(oPosition)
				End If
				' Buy and Cover go to the pending buy quantity, and every other action goes to the
				' pending sell quantity. The two are never netted: buying 100 and then selling 40
				' leaves PendingBuy 100 and PendingSell 40, and AggregateQuantity stays 0 because
				' nothing fills.
				Select Case .nOrderAction
					Case IOrder.enuOrderAction.enuBuy, IOrder.enuOrderAction.enuCover
						oPosition.PendingBuyQuantity += .fQuantity
					Case Else
						oPosition.PendingSellQuantity += .fQuantity
				End Select
			End With
			Return True
		End Function

		Public Function AddAccount(sAccountName As String, sAccountNumber As String, dCash As Double, ByRef oCommissions As DrasaDex.ICommissions, dMargin As Double, bDefaultAccount As Boolean, dDate As Date, ByRef sError As String) As Boolean Implements IBrokerClient.AddAccount
			' Account names must be unique; a duplicate returns False with a translated message,
			' and the existing account is left unchanged.
			If AccountCollection.ContainsAccount(sAccountName) Then sError = TL("The account '%1' already exists.", sAccountName) : Return False
			' The cash seeds the opening balance, current cash and equity. Buying power is cash
			' divided by margin when margin is positive, otherwise the cash itself: 10000 at
			' margin 0.5 gives 20000, at margin 1 gives 10000, and at margin 0 gives 10000.
			Dim oAccount As IAccount = New OTBrokerageEngine2016.CAccount With {.AccountNumber = sAccountNumber, .OpeningBalance = dCash, .CurrentCash = dCash, .CurrentEquity = dCash, .CurrentBP = If(dMargin > 0, dCash / dMargin, dCash), .Margin = dMargin, .TaxType = IAccount.enuTaxType.enuPaper}
			' When no commissions are passed, the account keeps whatever commissions CAccount
			' starts with.
			If oCommissions IsNot Nothing Then oAccount.Commissions.SetCommissions(oCommissions)
			' Records the opening cash as a deposit dated dDate, so the account's history starts
			' with its balance.
			oAccount.AddTransaction(dDate, IAccount.enuTransactionType.enuDeposit, dCash, TL("Opening Balance"))
			AccountCollection.AddAccount(sAccountName, oAccount)
			' The first account always becomes the default, even without bDefaultAccount; a later
			' account becomes the default only when bDefaultAccount is set.
			If bDefaultAccount OrElse AccountCollection.NumAccounts = 1 Then AccountCollection.SetDefaultAccount(sAccountName)
			Return True
		End Function

		Public Function SetDefaultAccount(sAccountName As String) As Boolean Implements IBrokerClient.SetDefaultAccount
			Return AccountCollection.SetDefaultAccount(sAccountName)
		End Function

		Public Function DeleteAccount(sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.DeleteAccount
			' An unknown account returns False with a translated message and changes nothing.
			If Not AccountCollection.ContainsAccount(sAccountName) Then sError = TL("The account '%1' does not exist.", sAccountName) : Return False
			' PositionsByAccount returns a new list, so removing managers from the collection does
			' not disturb this loop. Every position of the account is removed before the account
			' itself.
			For Each m In OpenPositionCollection.PositionsByAccount(sAccountName)
				OpenPositionCollection.RemovePosition(m)
			Next
			AccountCollection.RemoveAccount(sAccountName)
			Return True
		End Function

		' The portfolio self-test of CTesting.TestPortfolio: an order in a scratch account must show as its open position.
		Public Sub TestPortfolio(bErrorOnFailure As Boolean, ByRef nNumTests As Integer, ByRef nNumFailed As Integer)
			Const TEST_ACCOUNT As String = "Portfolio Test"
			Dim sError As String = "", sToken As String = ""
			nNumTests += 1
			' The test forces the connected flag on so that PlaceOrder accepts the order even when
			' the client is offline, then restores the saved value afterwards.
			Dim bConnected As Boolean = mbConnected
			mbConnected = True
			' AndAlso stops at the first failing step. The test passes only when the 10000 cash
			' account is added, a one-share market buy of TEST is accepted, and the position can
			' then be found under the stock key.
			Dim bPassed As Boolean = AddAccount(TEST_ACCOUNT, TEST_ACCOUNT, 10000, Nothing, 1, False, Now, sError) AndAlso
				PlaceOrder(New CTypePlaceOrderDetails With {.sAccountName = TEST_ACCOUNT, .sSymbol = "TEST", .nOrderAction = IOrder.enuOrderAction.enuBuy, .nOrderType = IOrder.enuOrderType.enuMarket, .nOrderTIF = IOrder.enuTimeInForce.enuDay, .fQuantity = 1}, sToken, Nothing) AndAlso
				OpenPositionCollection.ContainsPosition(TEST_ACCOUNT, "TEST", "", "", enuSymbolType.enuSymbolTypeStock)
			' Cleanup runs whether the test passed or failed, and before the flag is restored, so
			' the scratch account and its position do not stay in the client.
			DeleteAccount(TEST_ACCOUNT, sError)
			mbConnected = bConnected
			If Not bPassed Then
				nNumFailed += 1
				' Without bErrorOnFailure, a failure only increments nNumFailed, and the caller
				' reads the result from the counters.
				If bErrorOnFailure Then Throw New Exception("Portfolio test failed for broker: " & Name)
			End If
		End Sub

		''' <summary>
		''' Every call makes a new GUID string as the handle, so handles do not collide. The same
		''' subscriber advised twice gets two handles and receives each event twice.
		''' </summary>
		Private Shared Function Advise(Of T)(oList As Dictionary(Of String, T), oNotify As T) As String
			Dim sHandle As String = Guid.NewGuid().ToString()
			oList.Add(sHandle, oNotify)
			Return sHandle
		End Function

		Public Sub AdviseBrokerEvents(oNotify As IBrokerEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseBrokerEvents
			sHandle = Advise(moBrokerNotify, oNotify)
		End Sub
		Public Sub UnadviseBrokerEvents(sHandle As String) Implements IBrokerClient.UnadviseBrokerEvents
			' Dictionary.Remove ignores an unknown handle, so removing the same handle twice is
			' harmless.
			moBrokerNotify.Remove(sHandle)
		End Sub
		Public Sub AdviseAccountEvents(oNotify As IAccountEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseAccountEvents
			sHandle = Advise(moAccountNotify, oNotify)
		End Sub
		Public Sub UnadviseAccountEvents(sHandle As String) Implements IBrokerClient.UnadviseAccountEvents
			moAccountNotify.Remove(sHandle)
		End Sub
		Public Sub AdviseOrderEvents(oNotify As IOrderEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseOrderEvents
			sHandle = Advise(moOrderNotify, oNotify)
		End Sub
		Public Sub UnadviseOrderEvents(sHandle As String) Implements IBrokerClient.UnadviseOrderEvents
			moOrderNotify.Remove(sHandle)
		End Sub
		Public Sub AdviseOrderNotificationEvents(oNotify As IOrderNotificationEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseOrderNotificationEvents
			sHandle = Advise(moOrderNotificationNotify, oNotify)
		End Sub
		Public Sub UnadviseOrderNotificationEvents(sHandle As String) Implements IBrokerClient.UnadviseOrderNotificationEvents
			moOrderNotificationNotify.Remove(sHandle)
		End Sub
		Public Sub AdvisePositionEvents(oNotify As IPositionEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdvisePositionEvents
			sHandle = Advise(moPositionNotify, oNotify)
		End Sub
		Public Sub UnadvisePositionEvents(sHandle As String) Implements IBrokerClient.UnadvisePositionEvents
			moPositionNotify.Remove(sHandle)
		End Sub

		Public Function SupportedMode(nMode As enuMode) As Boolean Implements IBrokerClient.SupportedMode
			' A paper client supports exactly one mode, the one it was constructed with.
			Return nMode = mnMode
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
			' Only the subscriber tables are cleared; accounts, positions, orders and
			' notifications stay.
			moBrokerNotify.Clear() : moAccountNotify.Clear() : moOrderNotify.Clear() : moOrderNotificationNotify.Clear() : moPositionNotify.Clear()
		End Sub

		''' <summary>
		''' Connect sets these fields and Disconnect clears only the flag, so UserID, Password and
		''' Timeout keep the values from the last Connect.
		''' </summary>
		Private mbConnected As Boolean
		Private msUserID As String
		Private msPassword As String
		Private mnTimeout As Integer

		' The personal paper client is made with an empty name: it goes by the broker's name.
		Public ReadOnly Property Name As String Implements IBrokerClient.Name
			Get
				' Nothing counts as empty here too, so both kinds of unnamed client report
				' "Paper".
				Return If(String.IsNullOrEmpty(msName), PAPER_BROKER, msName)
			End Get
		End Property
		Public ReadOnly Property Broker As String Implements IBrokerClient.Broker
			Get
				' Fixed for every instance, whatever Name it carries.
				Return PAPER_BROKER
			End Get
		End Property
		Public ReadOnly Property PaperBased As Boolean Implements IBrokerClient.PaperBased
			Get
				Return True
			End Get
		End Property
		Public ReadOnly Property Connected As Boolean Implements IBrokerClient.Connected
			Get
				Return mbConnected
			End Get
		End Property
		Public ReadOnly Property DefaultAccount As DrasaDex.IAccount Implements IBrokerClient.DefaultAccount
			Get
				' Reflects AddAccount's rule, where the first account added becomes the default.
				Return AccountCollection.DefaultAccount
			End Get
		End Property
		Public ReadOnly Property UserID As String Implements IBrokerClient.UserID
			Get
				Return msUserID
			End Get
		End Property
		Public ReadOnly Property Password As String Implements IBrokerClient.Password
			Get
				Return msPassword
			End Get
		End Property
		Public ReadOnly Property Timeout As Integer Implements IBrokerClient.Timeout
			Get
				Return mnTimeout
			End Get
		End Property
		''' <summary>
		''' Each client instance creates its own collections, so accounts and positions are never
		''' shared between paper clients.
		''' </summary>
		Public ReadOnly Property AccountCollection As DrasaDex.IAccountCollection = New OTBrokerageEngine2016.CAccountCollection Implements IBrokerClient.AccountCollection
		Public ReadOnly Property OpenPositionCollection As DrasaDex.IPositionCollection = New OTBrokerageEngine2016.CPositionCollection Implements IBrokerClient.OpenPositionCollection
		''' <summary>
		''' Assigned only in the constructor.
		''' </summary>
		Public ReadOnly Property TradePlanManager As DrasaDex.ITradePlanManager Implements IBrokerClient.TradePlanManager

		Public Sub ShowAccountInfo() Implements IBrokerClient.ShowAccountInfo
			Throw New NotSupportedException()
		End Sub
		Public Sub ShowPositionInfo() Implements IBrokerClient.ShowPositionInfo
			Throw New NotSupportedException()
		End Sub
		Public Sub ShowOrderInfo() Implements IBrokerClient.ShowOrderInfo
			Throw New NotSupportedException()
		End Sub
		Public Function EditSettings() As Boolean Implements IBrokerClient.EditSettings
			Throw New NotSupportedException()
		End Function
		Public Function OrderSupport() As DrasaDex.IOrderSupport Implements IBrokerClient.OrderSupport
			Throw New NotSupportedException()
		End Function
		Public Function ReplaceOrder(sOrderNumber As String, oOrderDetails As DrasaDex.CTypePlaceOrderDetails, ByRef sError As String) As Boolean Implements IBrokerClient.ReplaceOrder
			Throw New NotSupportedException()
		End Function
		' An open order leaves its position's pending quantity; a position left with nothing goes.
		Public Function CancelOrder(sOrderNumber As String, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrder
			Dim oOrder As CTypePlaceOrderDetails = Nothing
			' A token that is unknown or already canceled returns False with a translated message.
			If Not moOrders.TryGetValue(sOrderNumber, oOrder) Then sError = TL("The order '%1' is not open.", sOrderNumber) : Return False
			' The order leaves the open order table before the quantities change, so CancelOrders
			' never sees it again.
			moOrders.Remove(sOrderNumber)
			' Uses the same stock key as PlaceOrder, which created both the manager and the
			' position when the order was placed.
			Dim oManager As IPositionManager = OpenPositionCollection.Position(oOrder.sAccountName, oOrder.sSymbol, "", "", enuSymbolType.enuSymbolTypeStock)
			Dim oPosition As IPosition = oManager.Position(oOrder.sSymbol, enuSymbolType.enuSymbolTypeStock)
			' Reverses what PlaceOrder added, with the same split: Buy and Cover come off the
			' pending buy quantity, and every other action comes off the pending sell quantity.
			Select Case oOrder.nOrderAction
				Case IOrder.enuOrderAction.enuBuy, IOrder.enuOrderAction.enuCover
					oPosition.PendingBuyQuantity -= oOrder.fQuantity
				Case Else
					oPosition.PendingSellQuantity -= oOrder.fQuantity
			End Select
			' The whole manager is removed once nothing is pending and nothing is held. For
			' example, placing a buy of 100 and then canceling it brings both pending quantities
			' to 0 with aggregate 0, so the position disappears.
			If oPosition.PendingBuyQuantity = 0 AndAlso oPosition.PendingSellQuantity = 0 AndAlso oPosition.AggregateQuantity = 0 Then OpenPositionCollection.RemovePosition(oManager)
			Return True
		End Function
		Public Function CancelOrders(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrders
			' Matches only account and symbol, case-insensitively; the country, exchange and type
			' arguments play no part. A ToArray snapshot of the tokens is needed because
			' CancelOrder removes entries from moOrders during the loop.
			For Each sToken In moOrders.Where(Function(o) String.Equals(o.Value.sAccountName, sAccountName, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(o.Value.sSymbol, sSymbol, StringComparison.OrdinalIgnoreCase)).Select(Function(o) o.Key).ToArray()
				CancelOrder(sToken, sError)
			Next
			' Returns True even when no order matched; the message from each CancelOrder call
			' overwrites sError.
			Return True
		End Function
		Public Function CancelOrders(sAccountName As String, sSymbol As String, sCountry As String, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrders
			Throw New NotSupportedException()
		End Function
		Public Function CancelOrdersByUnderlyer(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrdersByUnderlyer
			Throw New NotSupportedException()
		End Function
		Public Function CancelAllOrdersInAccount(sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CancelAllOrdersInAccount
			Throw New NotSupportedException()
		End Function
		' A paper position holds its open orders (none fills here): closing it cancels them.
		Public Function CloseEntirePosition(sAccountName As String, sUnderlyer As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, bIgnoreCancelFailure As Boolean, ByRef sError As String) As Boolean Implements IBrokerClient.CloseEntirePosition
			' The underlyer is looked up as a stock symbol with empty country and exchange.
			' Without such a position the call fails with a message.
			If Not OpenPositionCollection.ContainsPosition(sAccountName, sUnderlyer, "", "", enuSymbolType.enuSymbolTypeStock) Then sError = TL("The account '%1' holds no position in %2.", sAccountName, sUnderlyer) : Return False
			' Closing here means canceling every open order in the symbol; the last cancel also
			' removes the position, by CancelOrder's rule.
			Return CancelOrders(sAccountName, sUnderlyer, sCountry, sExchange, nSymbolType, sError)
		End Function
		Public Function CloseSubPosition(oSubPosition As IPosition, ByRef sError As String) As Boolean Implements IBrokerClient.CloseSubPosition
			Throw New NotSupportedException()
		End Function
		Public Function CloseAllPositionsInAccount(sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CloseAllPositionsInAccount
			Throw New NotSupportedException()
		End Function
		Public Function CloseLongPositionsInAccount(sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CloseLongPositionsInAccount
			Throw New NotSupportedException()
		End Function
		Public Function CloseShortPositionsInAccount(sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CloseShortPositionsInAccount
			Throw New NotSupportedException()
		End Function
		Public Function CloseAllPositions(ByRef sError As String) As Boolean Implements IBrokerClient.CloseAllPositions
			Throw New NotSupportedException()
		End Function
		Public Function ResetAccount(sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.ResetAccount
			Throw New NotSupportedException()
		End Function
		Public Function DeleteAllAccounts(ByRef sError As String) As Boolean Implements IBrokerClient.DeleteAllAccounts
			Throw New NotSupportedException()
		End Function
		Public Sub CloseManagers() Implements IBrokerClient.CloseManagers
			Throw New NotSupportedException()
		End Sub
		Public Sub ImportPortfolio(sDBPath As String) Implements IBrokerClient.ImportPortfolio
			Throw New NotSupportedException()
		End Sub
		' The open order notifications (a position's profit and loss stops), in the brokerage UI's window
		Public Sub ShowNotifications() Implements IBrokerClient.ShowNotifications
			' Hands the brokerage UI this client's Name and its own notification list.
			OTBrokerageUI2016.frmNotifications.ShowNotifications(Name, moNotifications)
		End Sub
		Public Sub AddOpenNotification(oNotification As IOrderNotification) Implements IBrokerClient.AddOpenNotification
			' Duplicates are not checked, so adding the same notification twice stores it twice.
			moNotifications.Add(oNotification)
		End Sub
		Public Sub ClearOpenNotifications(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) Implements IBrokerClient.ClearOpenNotifications
			' Removes every notification whose account, symbol, country, exchange and type all
			' match; a notification that differs in any one key stays.
			moNotifications.RemoveAll(Function(o) o.AccountName = sAccountName AndAlso o.Symbol = sSymbol AndAlso o.Country = sCountry AndAlso o.Exchange = sExchange AndAlso o.SymbolType = nSymbolType)
		End Sub
		Public Function ValidateTradePlan(oTradePlan As ITradePlan, ByRef sError As String) As Boolean Implements IBrokerClient.ValidateTradePlan
			Throw New NotSupportedException()
		End Function
		Public Sub ProcessSymbolPortfolio(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short) Implements IBrokerClient.ProcessSymbolPortfolio
			Throw New NotSupportedException()
		End Sub
		Public Sub ProcessEntirePortfolio(nPeriodicity As enuPeriodicity, nCompression As Short) Implements IBrokerClient.ProcessEntirePortfolio
			Throw New NotSupportedException()
		End Sub
		Public Function SafeToClosePosition(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, ByRef sError As String) As Boolean Implements IBrokerClient.SafeToClosePosition
			Throw New NotSupportedException()
		End Function
		Public Function GetBrokerSymbol(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As String Implements IBrokerClient.GetBrokerSymbol
			Throw New NotSupportedException()
		End Function
		Public Sub UpdateEquityCurve(sAccountName As String) Implements IBrokerClient.UpdateEquityCurve
			Throw New NotSupportedException()
		End Sub
		''' <summary>
		''' These auto properties are never assigned, so they return their type's default value:
		''' False, Nothing or 0.
		''' </summary>
		Public ReadOnly Property AllowMultiLegOrders As Boolean Implements IBrokerClient.AllowMultiLegOrders
		Public ReadOnly Property AllowNaked As Boolean Implements IBrokerClient.AllowNaked
		Public ReadOnly Property OpenConfirmationCollection As DrasaDex.IOrderCollection Implements IBrokerClient.OpenConfirmationCollection
		Public ReadOnly Property OpenOrderCollection As DrasaDex.IOrderCollection Implements IBrokerClient.OpenOrderCollection
		Public ReadOnly Property HistConfirmationCollection As DrasaDex.IOrderCollection Implements IBrokerClient.HistConfirmationCollection
		Public ReadOnly Property HistOrderCollection As DrasaDex.IOrderCollection Implements IBrokerClient.HistOrderCollection
		Public ReadOnly Property HistPositionCollection As DrasaDex.IPositionHistCollection Implements IBrokerClient.HistPositionCollection
		Public ReadOnly Property Country As String Implements IBrokerClient.Country
		Public ReadOnly Property Host As String Implements IBrokerClient.Host
		Public ReadOnly Property Port As Integer Implements IBrokerClient.Port
		Public ReadOnly Property ClientID As Integer Implements IBrokerClient.ClientID
		Public ReadOnly Property UsesSeperateHost As Boolean Implements IBrokerClient.UsesSeperateHost
		Public ReadOnly Property UsesForexTranslation As Boolean Implements IBrokerClient.UsesForexTranslation
		Public ReadOnly Property MaxLeverage As Single Implements IBrokerClient.MaxLeverage
		Public ReadOnly Property ForexSpotCode As String Implements IBrokerClient.ForexSpotCode
		Public ReadOnly Property ForexContributor As String Implements IBrokerClient.ForexContributor
	End Class

End Namespace
