using System;
using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Collections.Generic;

using TELDAREL;

namespace OmniVest
{
	/// <summary>
	/// service contract for omnivestserver
	/// </summary>
	[ServiceContract(SessionMode = SessionMode.Required, CallbackContract = typeof(IOmniVestServerCallback))]
	[GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
	public interface IOmniVestServer
	{
		[OperationContract]
		bool Connect(out string latestAPIVersion, out string requiredAPIVersion);

		[OperationContract]
		void ImAlive();

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLogin(byte[] anDalrizaID, byte[] anPassword, string sUserName, string sProduct, string sProductVersion, string sProtocolVersion, string sOSVersion, string sReserved, AsyncCallback oCallback, object oAsyncState);

		LoginResult EndLogin(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginGetOpenOrders(AsyncCallback oCallback, object oAsyncState);

		OpenOrdersResult EndGetOpenOrders(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginGetOpenPositions(AsyncCallback oCallback, object oAsyncState);

		OpenPositionsResult EndGetOpenPositions(IAsyncResult oResult);


		[OperationContract]
		void OrderPlaced(OrderInfo order, bool notifyClients);

		[OperationContract]
		void PositionUpdated(PositionInfo position, bool notifyClients);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginUploadSimulation(int strategyId, List<OrderInfo> orders, List<PositionInfo> positions, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndUploadSimulation(IAsyncResult oResult);

		[OperationContract]
		void CleanupStrategy(int strategyId, DateTime startDate, bool simulationOnly);

		[OperationContract]
		decimal[] GetLastPrice(SymbolInfo[] symbols);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSetClientOpenPositions(List<string> positionIds, AsyncCallback oCallback, object oAsyncState);

		SetClientOpenPositionsResult EndSetClientOpenPositions(IAsyncResult oResult);


		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginAddSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndAddSymbolsInterest(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginRemoveSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndRemoveSymbolsInterest(IAsyncResult oResult);


		[OperationContract]
		bool Disconnect();

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveConnectionSettings(string connectionXml, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndSaveConnectionSettings(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveTradeSettings(string settingsXml, AsyncCallback oCallback, object oAsyncState);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveAccountVersion(string settingsXml, AsyncCallback oCallback, object oAsyncState);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveLastCloseUnmanaged(string settingsXml, AsyncCallback oCallback, object oAsyncState);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveLastReport(string settingsXml, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndSaveTradeSettings(IAsyncResult oResult);

		LoadAccountResult EndSaveAccountVersion(IAsyncResult oResult);

		LoadAccountResult EndSaveLastCloseUnmanaged(IAsyncResult oResult);

		LoadAccountResult EndSaveLastReport(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSavePreferences(string settingsXml, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndSavePreferences(IAsyncResult oResult);


		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveBrokerLink(string brokerLinkXml, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndSaveBrokerLink(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveConnectionStatus(string statusXml, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndSaveConnectionStatus(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveTradeStatus(string statusXml, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndSaveTradeStatus(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveTradeHistory(string historyXml, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndSaveTradeHistory(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginSaveClosedTrade(string tradeXml, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndSaveClosedTrade(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginTrackExecutedOrder(string orderXml, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndTrackExecutedOrder(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginTrackClosedTrade(string orderXml, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndTrackClosedTrade(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginDeleteTradeHistory(string historyXml, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndDeleteTradeHistory(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginDeleteClosedTrade(string historyXml, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndDeleteClosedTrade(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginUpdateBrokerInfo(string brokerInfoXml, AsyncCallback oCallback, object oAsyncState);

		UpdateBrokerInfoResult EndUpdateBrokerInfo(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLoadConnectionSettings(string sUserID, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndLoadConnectionSettings(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLoadTradeSettings(int nAccountID, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndLoadTradeSettings(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLoadPreferences(int nAccountID, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndLoadPreferences(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLoadBrokerLink(int nAccountID, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndLoadBrokerLink(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLoadTradeStatus(int nAccountID, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndLoadTradeStatus(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLoadTradeHistory(int nAccountID, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndLoadTradeHistory(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginLoadClosedTrades(int nAccountID, AsyncCallback oCallback, object oAsyncState);

		LoadAccountResult EndLoadClosedTrades(IAsyncResult oResult);

	}

}
