namespace StrategyRunner
{
    using System;
    using System.ServiceModel;
using TELDAREL;
using System.Data;
    using System.Collections.Generic;


    [ServiceContract(CallbackContract = typeof(IStrategyRunnerServerCallback), SessionMode = SessionMode.Required)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    public interface IStrategyRunnerServer
    {

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginLogin(byte[] anNirvanaID, byte[] anPassword, string sUserName,
            string sProduct, string sProductVersion, string sAPIVersion, string sProtocolVersion,
            string sOSVersion, bool fillStrategyData, string sReserved,
            System.AsyncCallback oCallback, object oAsyncState);
        [OperationContract()]
        void Logout();

        LoginResult EndLogin(System.IAsyncResult oResult);

        [OperationContract()]
        void ImAlive();

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginUploadStrategy(string xmlStrategyInfo, string symbols, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndUploadStrategy(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginFinalizeStrategyUpload(int strategyId, string ovStrategyName, string ovPortfolioName, bool cancel,
            System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndFinalizeStrategyUpload(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginGetStrategyData(int strategyId, DateTime lastUpdated, bool subscribeToUpdates, string reserved, System.AsyncCallback oCallback, object oAsyncState);

        StrategyDataResult EndGetStrategyData(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginSubscribeToStrategyUpdates(int strategyId, string reserved, System.AsyncCallback callback, object asyncState);

        StrategyRunnerResult EndSubscribeToStrategyUpdates(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginUnsubscribeFromStrategyUpdates(int strategyId, System.AsyncCallback callback, object asyncState);

        StrategyRunnerResult EndUnsubscribeFromStrategyUpdates(System.IAsyncResult oResult);

        [OperationContract()]
        void CleanupSystem(int strategyId, System.DateTime startDate, bool simulationOnly);

        [OperationContract()]
        decimal[] GetLastPrice(SymbolInfo[] symbols);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginAddSymbolsInterest(List<SymbolInfo> symbols, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndAddSymbolsInterest(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginRemoveSymbolsInterest(List<SymbolInfo> symbols, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndRemoveSymbolsInterest(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginGetSymbolLists(System.AsyncCallback oCallback, object oAsyncState);

        SymbolListsResult EndGetSymbolLists(System.IAsyncResult oResult);

        [OperationContract()]
        bool Disconnect();

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginUnsubscribeFromStrategiesUpdates(System.Collections.Generic.List<int> strategies, System.AsyncCallback callback, object asyncState);

        StrategyRunnerResult EndUnsubscribeFromStrategiesUpdates(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginSubscribeToStrategiesUpdates(System.Collections.Generic.List<int> strategies, string reserved, System.AsyncCallback callback, object asyncState);

        StrategyRunnerResult EndSubscribeToStrategiesUpdates(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginGetVoteLine(int strategyId, TELDAREL.SymbolInfo symbol, int periodicity, int compression, string requestInfo, System.AsyncCallback callback, object asyncState);

        VoteLineResult EndGetVoteLine(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        System.IAsyncResult BeginPublishOrder(PublisherOrder order, bool historical, bool notifyClients, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndPublishOrder(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        System.IAsyncResult BeginPublishPosition(PublisherPosition position, bool historical, bool notifyClients, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndPublishPosition(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        System.IAsyncResult BeginPublishOrderAndPosition(PublisherOrder order, PublisherPosition position, bool historical, bool notifyClients, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndPublishOrderAndPosition(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        System.IAsyncResult BeginPublishSystemStarted(int systemId, System.AsyncCallback callback, object asyncState);

        StrategyRunnerResult EndPublishSystemStarted(System.IAsyncResult result);

        [OperationContract(AsyncPattern = true)]
        System.IAsyncResult BeginPublishSystemFinished(int systemId, System.DateTime startDate, System.DateTime endDate, System.Collections.Generic.List<PublisherOrder> todayOrders, System.Collections.Generic.List<PublisherPosition> todayPositions, string errors, System.AsyncCallback callback, object asyncState);

        PublishSystemFinishedResult EndPublishSystemFinished(System.IAsyncResult result);

        [OperationContract()]
        bool SupportsSymbol(string symbol, int symbolType);

        [OperationContract(AsyncPattern = true)]
        System.IAsyncResult BeginCheckOpenPositions(System.Collections.Generic.List<int> systemIds, System.Collections.Generic.List<PublisherPosition> clientOpenPositions, System.Collections.Generic.List<PublisherOrder> clientLiveOrders, System.AsyncCallback callback, object asyncState);

        CheckOpenPositionsResult EndCheckOpenPositions(System.IAsyncResult result);


        [OperationContract(AsyncPattern = true)]
        System.IAsyncResult BeginClosePositions(System.Collections.Generic.List<PublisherPosition> openPositions, System.AsyncCallback callback, object asyncState);

        StrategyRunnerResult EndClosePositions(System.IAsyncResult result);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        [FaultContract(typeof(TradeViewException))]
        System.IAsyncResult BeginStartTradeViewSession(string eliteAccountName, bool createEliteAccount, System.AsyncCallback oCallback, object oAsyncState);

        TradeViewSessionResult EndStartTradeViewSession(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        [FaultContract(typeof(TradeViewException))]
        System.IAsyncResult BeginGetTradeViewCommunityData(int custNum, System.AsyncCallback oCallback, object oAsyncState);

        TradeViewCommunityDataResult EndGetTradeViewCommunityData(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        [FaultContract(typeof(TradeViewException))]
        System.IAsyncResult BeginGetTradeViewSymbolData(SymbolInfo symbol, int direction, System.AsyncCallback oCallback, object oAsyncState);

        TradeViewSymbolDataResult EndGetTradeViewSymbolData(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        [FaultContract(typeof(TradeViewException))]
        System.IAsyncResult BeginGetTradeViewTraderData(int custNum, System.AsyncCallback oCallback, object oAsyncState);

        TradeViewTraderDataResult EndGetTradeViewTraderData(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        [FaultContract(typeof(TradeViewException))]
        System.IAsyncResult BeginGetTradeViewActivityData(System.Collections.Generic.List<int> listTraders, System.DateTime sinceDate, System.AsyncCallback oCallback, object oAsyncState);

        TradeViewActivityResult EndGetTradeViewActivityData(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        System.IAsyncResult BeginSendChatMessage(int nToCustNum, string message, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndSendChatMessage(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [FaultContract(typeof(TradeViewException))]
        [DataContractFormat]
        System.IAsyncResult BeginGetTradeViewTradersData(System.AsyncCallback oCallback, object oAsyncState);

        TradeViewTradersResult EndGetTradeViewTradersData(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [FaultContract(typeof(TradeViewException))]
        [DataContractFormat]
        System.IAsyncResult BeginSaveTradeViewUserSettings(System.Collections.Generic.List<int> followingTraders, System.Collections.Generic.List<TradeViewTraderAlertSettings> alertTraders, System.AsyncCallback oCallback, object oAsyncState);

        StrategyRunnerResult EndSaveTradeViewUserSettings(System.IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        [FaultContract(typeof(TradeViewException))]
        System.IAsyncResult BeginSetChatMessagesReadFlag(int trader, bool chatRead, System.AsyncCallback callback, object asyncState);

        StrategyRunnerResult EndSetChatMessagesReadFlag(System.IAsyncResult result);
    }

    public interface IStrategyRunnerServerCallback
    {
        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void AdminMessage(string sMessage, string format, int displayMode);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void Disconnected(string sReason, bool bManualReconnect);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void HeartBeat();

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void DataFieldsChanged(System.Collections.Generic.List<SymbolDataFieldUpdates> updates);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void AccountUpdated(AccountInfo account);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void StrategyUpdated(StrategyInfo strategy);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void StrategyAdded(StrategyInfo strategy);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void StrategyRemoved(int strategyId);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void StrategyStatusChanged(int strategyId, string status, string details);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void StrategyRunProgress(int strategyId, float progress);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void ChatMessage(System.Data.DataTable chatMessage);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void TraderDataChanged(System.Data.DataTable traderData);

        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void SymbolDataChanged(System.Data.DataTable symbolData);
    }

    public enum enuLoginInfo
    {
        enuNirvanaID,
        enuPassword,
        enuBoth
    }
}
