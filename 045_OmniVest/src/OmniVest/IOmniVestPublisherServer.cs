using System;
using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Collections.Generic;

using TELDAREL;

namespace OmniVest
{
	/// <summary>
	/// server contract for publisher
	/// </summary>
	[ServiceContract(SessionMode = SessionMode.Required, CallbackContract = typeof(IOmniVestPublisherServerCallback))]
	[GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
	public interface IOmniVestPublisherServer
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
		void PositionUpdated(PublisherPosition position, bool notifyClients);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginUploadSimulation(int strategyId, List<OrderInfo> orders, List<PositionInfo> positions, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndUploadSimulation(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginUploadSimulationCompleted(int strategyId, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndUploadSimulationCompleted(IAsyncResult oResult);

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
		IAsyncResult BeginPublishStrategyStarted(string strategy, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndPublishStrategyStarted(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		[DataContractFormat]
		IAsyncResult BeginPublishStrategyFinished(string strategy, DateTime startDate, DateTime endDate, List<OrderInfo> clientOrders, List<PublisherPosition> clientPositions, string errors, AsyncCallback oCallback, object oAsyncState);

		PublishStrategyFinishedResult EndPublishStrategyFinished(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		IAsyncResult BeginPublishOrder(OrderInfo order, bool notifyClients, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndPublishOrder(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		IAsyncResult BeginPublishPosition(PublisherPosition position, bool notifyClients, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndPublishPosition(IAsyncResult oResult);

		[OperationContract(AsyncPattern = true)]
		IAsyncResult BeginPublishOrderAndPosition(OrderInfo order, PublisherPosition position, bool notifyClients, AsyncCallback oCallback, object oAsyncState);

		OmniVestResult EndPublishOrderAndPosition(IAsyncResult oResult);

	}

}
