' A COM-visible test harness that builds the brokerage engine's managers and three paper broker
' clients, then runs connection, ordering, account-serialization and portfolio checks against
' them. Initialize must run first: it opens the brokerage database, creates the shared utility,
' data, analysis, alert and trade-plan objects, registers the paper clients by name, gives the lab
' and game clients to their controllers, and subscribes this object to every client's events. Each
' test adds to ByRef test and failure counters supplied by the caller, and bErrorOnFailure chooses
' between throwing at the first failure and only counting. Broker events only update the process
' status text.
Imports DrasaDex
Imports OTUtility2016
Imports OTBrokerageUtility2016
Imports OTTradePlanEngine2016

<ComClass("16474D8B-67BA-4A92-84E2-756A90B7B7AC", "D849425F-CE41-476F-AA55-FC18F853C3D1")>
Public Class CTesting
	Implements IBrokerEventsNotify

#Region "Private Members"
	Private Const INI_SECTION_SETTINGS As String = "Brokerage Settings"

	Private Const INI_ITEM_DEFAULT_BROKER As String = "Default Broker"
	Private Const INI_ITEM_PASSWORD As String = "_Password"
	Private Const INI_ITEM_USERID As String = "_UserID"

	Private Const NIRVANA_USERID As String = "<NIRVANA_USERID>"
	Private Const NIRVANA_Password As String = "<NIRVANA_PASSWORD>"

	Private Const MBTRADING_USERID As String = "<MBTRADING_USERID>"
	Private Const MBTRADING_PW As String = "<MBTRADING_PASSWORD>"

	Private Const PAPER_BROKER As String = "Paper"
	Private Const LAB_PAPER_BROKER As String = "Paper-LabMode"
	Private Const GAME_PAPER_BROKER As String = "Paper-GameMode"
	Private Const NIRVANA_BROKER As String = "Nirvana"
	Private Const NO_BROKER As String = "None"
	Private Const MB_TRADING As String = "MB Trading"

	Private Const INERACTIVE_BROKERS As String = "Interactive Brokers"


	''' <summary>
	''' Created with the object and filled in Initialize; clients are stored and fetched back by
	''' their broker-name constants.
	''' </summary>
	Private mcolBrokers As IBrokerClientCollection = New CBrokerClientCollection

	Private moDefaultClient As IBrokerClient

	Private moBrokerageDB As dao.Database
	Private moNotifyManager As CNotificationManager

	Private moDataManager As IDataManager
	Private moAnalyzeManager As IAnalyzeManager

	Private moOTUtility As IOTUtility

	Private moAlertManager As IAlertManager

	Private moDefaultTradePlanMgr As ITradePlanManager

	Private moGameControl As IGameControl
	Private moLabControl As ILabControl

	Private moOTWeb As COTWeb

	''' <summary>
	''' Handed to each client's AdviseBrokerEvents in Initialize.
	''' </summary>
	Private msBrokerHandle As String

#End Region


	''' <summary>
	''' Must be called before any test, since the tests iterate mcolBrokers and the clients need the
	''' database and managers built here.
	''' </summary>
	Public Sub Initialize(oSignalWatch As IOTSignalWatch, oOTAlertNotify As IAlertNotify, oOTOrderNotify As IOrderEventsNotify, oOTOrderNotificationNotify As IOrderNotificationEventsNotify, nCustNum As Int32)
		Dim sErrMsg As String = String.Empty

		Try
			' One synchronization form is shared by the trade plan manager and all three paper
			' clients.
			Dim frmThreadSynch As New frmThreadSynch

			goProcess.ProcessMajor = TL("Initializing Brokerage Engine")

			goSecurity.Initialize()

			moBrokerageDB = goDBEngine.OpenDatabase(CDBUtils.BrokerageDBPath)

			moOTUtility = New COTUtility(oSignalWatch, oOTAlertNotify, Nothing, oOTOrderNotify, Nothing, oOTOrderNotificationNotify, Nothing, Nothing, nCustNum)
			moNotifyManager = New CNotificationManager

			moDataManager = New CDataManager(oSignalWatch, Nothing)
			moAnalyzeManager = New CAnalyzeManager(moOTUtility)

			moAlertManager = New CAlertManager(moDataManager, moAnalyzeManager, moOTUtility, CDBUtils.BrokerageDBPath)

			moDefaultTradePlanMgr = New OTTradePlanEngine2016.CTradePlanManager(Nothing, Nothing, Nothing, moOTUtility, Nothing, frmThreadSynch, moBrokerageDB, True)

			moOTWeb = New COTWeb

			' The plain paper client gets an empty name string and REAL_MODE, while the lab and
			' game clients get their own names and modes.
			mcolBrokers.AddClient(PAPER_BROKER, New OTNirvanaBroker2016.CPaperClient(moDataManager, moAnalyzeManager, moOTUtility, Nothing, moNotifyManager, moBrokerageDB, frmThreadSynch, "", enuMode.REAL_MODE, False))
			mcolBrokers.AddClient(LAB_PAPER_BROKER, New OTNirvanaBroker2016.CPaperClient(moDataManager, moAnalyzeManager, moOTUtility, Nothing, moNotifyManager, moBrokerageDB, frmThreadSynch, LAB_PAPER_BROKER, enuMode.LAB_MODE, False))
			mcolBrokers.AddClient(GAME_PAPER_BROKER, New OTNirvanaBroker2016.CPaperClient(moDataManager, moAnalyzeManager, moOTUtility, Nothing, moNotifyManager, moBrokerageDB, frmThreadSynch, GAME_PAPER_BROKER, enuMode.GAME_MODE, False))

			' The controllers fetch the lab and game clients back by the names just registered, so
			' these lines must follow the AddClient calls.
			moLabControl = New CLabControl(moDataManager, moAnalyzeManager, mcolBrokers.Client(LAB_PAPER_BROKER), moOTUtility, moNotifyManager, moAlertManager, moBrokerageDB)
			moGameControl = New CGameControl(moDataManager, moAnalyzeManager, mcolBrokers.Client(GAME_PAPER_BROKER), moOTUtility, moNotifyManager, moBrokerageDB)

			Dim loClient As IBrokerClient
			' Runs after all clients are added, so every registered client reports its events to
			' the handlers in this class.
			For Each loClient In mcolBrokers.Clients
				loClient.AdviseBrokerEvents(Me, msBrokerHandle)
			Next loClient


			' Clears the status only on success; an exception skips this and leaves the
			' initializing text.
			goProcess.ProcessMajor = ""

		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sErrMsg)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrMsg, False)
		End Try
	End Sub

	''' <summary>
	''' Counts one test per client and one failure per failed connect. For example, three clients
	''' with one failing and bErrorOnFailure False add 3 to lNumTests and 1 to lNumFailed, and the
	''' loop goes on to the next client.
	''' </summary>
	Private Sub TestConnection(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
		Dim loClient As IBrokerClient
		Dim loIni As CIni

		loIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

		Dim sErrMsg As String
		Dim sUser As String
		Dim sPW As String

		For Each loClient In mcolBrokers.Clients
			lNumTests = lNumTests + 1
			' Credentials come from the INI table under the settings section, keyed by client name
			' plus suffix, such as Paper_UserID; a missing key yields an empty string.
			sUser = loIni.LoadData(INI_SECTION_SETTINGS, loClient.Name & INI_ITEM_USERID, "")
			sPW = loIni.LoadData(INI_SECTION_SETTINGS, loClient.Name & INI_ITEM_PASSWORD, "")

			If loClient.Connect(sUser, sPW, "Test", "", 0, 0, "", "", 60, 0.0F, "", "", String.Empty, String.Empty, False, sErrMsg) = False Then
				lNumFailed = lNumFailed + 1
				If bErrorOnFailure Then
					' Disposed here because the throw skips the Dispose at the end of the method.
					loIni.Dispose()
					Throw New Exception("Failed to connect to broker: " & loClient.Name)
				End If
			End If

			' Disconnect is called even after a failed connect when failures are only being
			' counted.
			loClient.Disconnect()
		Next

		loIni.Dispose()
	End Sub

	''' <summary>
	''' Connects each client and places one order; a client adds at most one failure, either for the
	''' connect or for the order, never both.
	''' </summary>
	Private Sub TestBasicOrdering(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
		Dim loClient As IBrokerClient
		Dim loIni As CIni

		loIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

		'PLACE A MARKET ORDER FOR EACH . . .
		Dim loPlaceOrderDetails As New CTypePlaceOrderDetails
		Dim sErrMsg As String
		Dim sOrderID As String
		Dim sUser As String
		Dim sPW As String
		For Each loClient In mcolBrokers.Clients
			lNumTests = lNumTests + 1
			sUser = loIni.LoadData(INI_SECTION_SETTINGS, loClient.Name & INI_ITEM_USERID, "")
			sPW = loIni.LoadData(INI_SECTION_SETTINGS, loClient.Name & INI_ITEM_PASSWORD, "")

			If loClient.Connect(sUser, sPW, "Test", "", 0, 0, "", "", 60, 0.0F, "", "", String.Empty, String.Empty, False, sErrMsg) = False Then
				lNumFailed = lNumFailed + 1
				If bErrorOnFailure Then
					loIni.Dispose()
					Throw New Exception("Failed to connect to broker: " & loClient.Name)
				End If
			Else
				'Place a Market order for DELL . . .
				loPlaceOrderDetails.sAccountName = loClient.AccountCollection.Accounts(0).AccountName
				' The same details object is reused for every client; each field is reassigned
				' before each order.
				loPlaceOrderDetails.sSymbol = "DELL"
				loPlaceOrderDetails.nPeriodicity = enuPeriodicity.enuPeriodDaily
				loPlaceOrderDetails.nCompression = 1
				loPlaceOrderDetails.nOrderAction = DrasaDex.IOrder.enuOrderAction.enuBuy
				loPlaceOrderDetails.nOrderType = IOrder.enuOrderType.enuMarketClose
				loPlaceOrderDetails.nOrderTIF = IOrder.enuTimeInForce.enuGTC
				loPlaceOrderDetails.sOrderRoute = "Default"
				loPlaceOrderDetails.fQuantity = 1

				' The order ID returned through sOrderID is not checked further.
				If loClient.PlaceOrder(loPlaceOrderDetails, sOrderID, Nothing) = False Then
					lNumFailed = lNumFailed + 1
					If bErrorOnFailure Then
						' Disconnects and disposes before throwing, since the cleanup after the
						' loop will not run.
						loClient.Disconnect()
						loIni.Dispose()
						Throw New Exception("Failed to place Market order for broker: " & loClient.Name)
					End If
				End If
			End If

			loClient.Disconnect()
		Next

		loIni.Dispose()
	End Sub

	Private Sub TestBinaryData(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
	End Sub

	''' <summary>
	''' Round-trip check: builds a fully populated account, writes it to a memory stream, reads it
	''' into a new account and requires the two to compare equal. It always counts exactly one test.
	''' </summary>
	Private Sub TestAccountBinary(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
		lNumTests = lNumTests + 1

		Dim loIAccount1 As IAccount
		Dim loIAccount2 As IAccount
		Dim loCommissions As ICommissions = New OTUtility2016.CCommissions
		Dim loABinR As IO.BinaryReader
		Dim loABinW As IO.BinaryWriter
		Dim loStrm As IO.Stream

		' Share-based stock commission of 0.03 with a floor of 0.01 and an enabled cap of 1,
		' applied to the account below so commissions are part of the round trip.
		loCommissions.CommissionStocks = 0.03
		loCommissions.MaxCommissionType = enuCalculationMethod.enuCalculationMethodSharesBased
		loCommissions.CommissionTypeStocks = enuCalculationMethod.enuCalculationMethodSharesBased
		loCommissions.MinCommission = 0.01
		loCommissions.MaxCommission = 1
		loCommissions.MaxCommissionEnabled = True

		loIAccount2 = New CAccount
		loIAccount2.AccountName = "Test"
		loIAccount2.AccountNumber = "TestNumber"
		loIAccount2.AccountType = IAccount.enuAccountType.enuMoneyMarket
		loIAccount2.Bank = "Chase"
		loIAccount2.Branch = "Oak Street"
		loIAccount2.Credit = 50000.0#
		loIAccount2.CurrentBP = 100000.0#
		loIAccount2.CurrentCash = 50000.0#
		loIAccount2.CurrentEquity = 50000.0#
		loIAccount2.CustomerInfo = "Test Customer"
		loIAccount2.DefaultAccount = True
		loIAccount2.Margin = 0.5
		loIAccount2.OpeningBalance = 50000.0#
		loIAccount2.TaxType = IAccount.enuTaxType.enuTaxDeferred

		'Add a Deposit...
		loIAccount2.AddTransaction(Now, DrasaDex.IAccount.enuTransactionType.enuDeposit, 50000.0#, "Test Deposit")

		loIAccount2.Commissions.SetCommissions(loCommissions)


		'Convert to and from binary
		loStrm = New IO.MemoryStream()
		loABinW = New IO.BinaryWriter(loStrm)
		loIAccount2.ToBinary(loABinW)
		' Rewinds to the start of the written data; without this the reader would begin at the end
		' of the stream.
		loStrm.Position = 0
		loABinR = New IO.BinaryReader(loStrm)

		loIAccount1 = New CAccount
		loIAccount1.FromBinary(loABinR)

		' Equality means CAccount's CompareTo returns 0 for the rebuilt and the original account.
		If loIAccount1.CompareTo(loIAccount2) = 0 Then
			'Passed
		Else
			lNumFailed = lNumFailed + 1
			If bErrorOnFailure Then
				Throw New Exception("Binary data conversion failed for an IAccount object.")
			End If
		End If
	End Sub

	''' <summary>
	''' Delegates to the paper client's own portfolio test with the same counters. The DirectCast
	''' throws if the client is not a CPaperClient, and that exception goes to the filtered handler.
	''' </summary>
	Public Sub TestPortfolio(oPaperClient As IBrokerClient, bErrorOnFailure As Boolean, ByRef nNumTests As Integer, ByRef nNumFailed As Integer)
		Dim sErrMsg As String = String.Empty

		Try
			DirectCast(oPaperClient, OTNirvanaBroker2016.CPaperClient).TestPortfolio(bErrorOnFailure, nNumTests, nNumFailed)

		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sErrMsg)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrMsg, False)
		End Try
	End Sub

#Region "Broker Event Handling"


	Private Sub IBrokerEventsNotify_OnConnect(sBroker As String) Implements IBrokerEventsNotify.OnConnect
		' Each handler sets the status line through TL, passing the broker name for the %1
		' placeholder.
		goProcess.ProcessMajor = TL("Connection made to the '%1' Order Server.", sBroker)
	End Sub

	Private Sub IBrokerEventsNotify_OnDisconnect(sBroker As String, bAutoReconnect As Boolean) Implements IBrokerEventsNotify.OnDisconnect
		goProcess.ProcessMajor = TL("Disconnected from the '%1' Order Server.", sBroker)
	End Sub

	''' <summary>
	''' Order-server and quote-server logons use separate handlers so the message can name which
	''' server failed.
	''' </summary>
	Private Sub IBrokerEventsNotify_OnLogon(sBroker As String, bSucceeded As Boolean) Implements IBrokerEventsNotify.OnLogon
		If bSucceeded Then
			goProcess.ProcessMajor = TL("Successful login made to the '%1' Order Server.", sBroker)
		Else
			goProcess.ProcessMajor = TL("Failed login to the '%1' Order Server.", sBroker)
		End If
	End Sub

	Private Sub IBrokerEventsNotify_QuotesOnLogon(sBroker As String, bSucceeded As Boolean) Implements IBrokerEventsNotify.QuotesOnLogon
		If bSucceeded Then
			goProcess.ProcessMajor = TL("Successful login made to the '%1' Quote Server.", sBroker)
		Else
			goProcess.ProcessMajor = TL("Failed login to the '%1' Quote Server.", sBroker)
		End If
	End Sub
	Private Sub IBrokerEventsNotify_QuotesOnConnect(sBroker As String) Implements IBrokerEventsNotify.QuotesOnConnect
		goProcess.ProcessMajor = TL("Connection made to the '%1' Quote Server.", sBroker)
	End Sub
	Private Sub IBrokerEventsNotify_QuotesOnDisconnect(sBroker As String) Implements IBrokerEventsNotify.QuotesOnDisconnect
		goProcess.ProcessMajor = TL("Disconnected from the '%1' Quote Server.", sBroker)
	End Sub

	''' <summary>
	''' Fixed identity this listener reports to the broker clients.
	''' </summary>
	Private ReadOnly Property IBrokerEventsNotify_Name As String Implements IBrokerEventsNotify.Name
		Get
			Return "CBrokerManager"
		End Get
	End Property

#End Region

End Class
