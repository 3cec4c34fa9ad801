// Stand-in for the maker's strategy-runner server, which can't be had here. Hosts 046's duplex
// contract IStrategyRunnerServer on NetTcp (loopback, address from App.config), keeps uploaded
// strategies with their symbols, published orders and positions, symbol interest and strategy
// subscriptions in memory, and calls the clients back (strategy added / updated / status,
// heartbeats, disconnection; a session that has not said ImAlive for the idle time is closed).
// Entitlements are always empty and the trader-community (TradeView) session always answers "not entitled". Vote lines and the server's symbol lists come from the
// maker's strategy engine, which is not rebuilt: they answer "not available".
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using OmniVest;
using StandIn;
using StrategyRunner;
using TELDAREL;

namespace StrategyRunnerServer
{
    /// <summary>
    /// Serves calls from in-memory dictionaries under one lock, as a single instance shared by
    /// concurrent calls. A session record, made on a client's first call and keyed by its WCF
    /// session id, holds the callback channel, user, subscribed strategies and symbol interest. An
    /// uploaded strategy gets the next id but stays out of logins, data, subscriptions and symbol
    /// checks until finalized, which announces it to every session. Callbacks run outside the lock,
    /// and a session whose callback throws is removed; each timer tick closes idle sessions, then
    /// heartbeats the rest. Begin methods do the work and wrap the result in a Done for End.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class StrategyRunnerService : IStrategyRunnerServer, IDisposable
    {
        class Session { public IStrategyRunnerServerCallback Client; public string User; public HashSet<int> Strategies = new HashSet<int>(); public HashSet<string> Interest = new HashSet<string>(); public DateTime LastAlive; }
        class Strategy { public StrategyInfo Info; public string Xml, Owner; public string[] Symbols; public bool Final; }

        public const string NotEntitled = "Not entitled";
        readonly object gate = new object();
        readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();
        readonly Dictionary<int, Strategy> strategies = new Dictionary<int, Strategy>();
        readonly Dictionary<string, OrderInfo> orders = new Dictionary<string, OrderInfo>();
        readonly Dictionary<string, PositionInfo> positions = new Dictionary<string, PositionInfo>();
        readonly HashSet<string> historical = new HashSet<string>();
        readonly Dictionary<string, decimal> lastPrices = new Dictionary<string, decimal>();
        readonly Dictionary<string, int> customers = new Dictionary<string, int>();
        readonly Timer heartBeat;
        readonly TimeSpan idleTime;
        int nextId;

        public StrategyRunnerService(TimeSpan heartBeatInterval) : this(heartBeatInterval, TimeSpan.FromMinutes(10)) { }

        public StrategyRunnerService(TimeSpan heartBeatInterval, TimeSpan idleTime)
        {
            this.idleTime = idleTime;
            heartBeat = new Timer(_ => { CloseIdle(); Send(s => true, c => c.HeartBeat()); }, null, heartBeatInterval, heartBeatInterval);
        }

        public static ServiceHost Start(StrategyRunnerService service, Uri address)
        {
            var host = new ServiceHost(service);
            host.AddServiceEndpoint(typeof(IStrategyRunnerServer), new NetTcpBinding(SecurityMode.None), address);
            host.Open();
            return host;
        }

        public void Dispose()
        {
            heartBeat.Dispose();
            Send(s => true, c => c.Disconnected("Server shut down", false));
        }

        Session Current()
        {
            var context = OperationContext.Current;
            lock (gate)
            {
                Session s;
                if (!sessions.TryGetValue(context.SessionId, out s))
                    sessions[context.SessionId] = s = new Session { Client = context.GetCallbackChannel<IStrategyRunnerServerCallback>(), LastAlive = DateTime.Now };
                return s;
            }
        }

        /// <summary>Calls back the sessions that match; a session whose call fails is dropped.</summary>
        void Send(Func<Session, bool> which, Action<IStrategyRunnerServerCallback> call)
        {
            KeyValuePair<string, Session>[] all;
            lock (gate) all = sessions.Where(p => which(p.Value)).ToArray();
            foreach (var p in all)
                try { call(p.Value.Client); }
                catch (Exception) { lock (gate) sessions.Remove(p.Key); }
        }

        /// <summary>Closes the sessions that have not said ImAlive for the idle time.</summary>
        void CloseIdle()
        {
            Func<Session, bool> idle = s => DateTime.Now - s.LastAlive > idleTime;
            Send(idle, c => c.Disconnected("Session idle", false));
            lock (gate) foreach (var key in sessions.Where(p => idle(p.Value)).Select(p => p.Key).ToList()) sessions.Remove(key);
        }

        void Updated(int strategyId, Action<IStrategyRunnerServerCallback> call) { Send(s => s.Strategies.Contains(strategyId), call); }

        /// <summary>The strategy with its orders and open positions as they stand now.</summary>
        StrategyInfo Info(int strategyId)
        {
            lock (gate)
            {
                Strategy st;
                if (!strategies.TryGetValue(strategyId, out st) || !st.Final) return null;
                var i = new StrategyInfo(st.Info.Id, st.Info.Name, st.Info.Allocation);
                foreach (var o in orders.Values.Where(o => o.StrategyId == strategyId)) (o.OpeningOrder ? i.OpeningOrders : i.ClosingOrders).Add(o);
                i.OpenPositions.AddRange(positions.Values.Where(p => p.StrategyId == strategyId && p.ExitDate == default(DateTime)));
                return i;
            }
        }

        void Store(OrderInfo order, bool hist)
        {
            if (order == null) return;
            var o = new OrderInfo(); order.CopyTo(o); o.AccountId = order.AccountId; o.PortfolioId = order.PortfolioId;
            lock (gate) { orders[o.Key] = o; if (hist) historical.Add("O" + o.Key); if (o.LastPrice != 0) lastPrices[o.Symbol.Key] = o.LastPrice; }
        }

        void Store(PositionInfo position, bool hist)
        {
            if (position == null) return;
            var p = new PositionInfo(); position.CopyTo(p);
            lock (gate) { positions[p.Id] = p; if (hist) historical.Add("P" + p.Id); if (p.LastPrice != 0) lastPrices[p.Symbol.Key] = p.LastPrice; }
        }

        StrategyRunnerResult Published(int strategyId, bool notifyClients)
        {
            var info = Info(strategyId);
            if (info != null && notifyClients) Updated(strategyId, c => c.StrategyUpdated(info));
            return new StrategyRunnerResult { StrategyId = strategyId, Success = info != null, ErrorMessage = info != null ? "" : "Unknown strategy " + strategyId };
        }

        static T Fail<T>(T r, string message) where T : OmniVestResult { r.Success = false; r.ErrorMessage = message; return r; }

        // Session

        public IAsyncResult BeginLogin(byte[] anNirvanaID, byte[] anPassword, string sUserName, string sProduct, string sProductVersion, string sAPIVersion, string sProtocolVersion, string sOSVersion, bool fillStrategyData, string sReserved, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Current();
            var r = new LoginResult { ServerVersion = ProtocolInfo.CurrentVersion.ToString(), Entitlements = "", Reserved = "", StrategiesOwned = new List<StrategyInfo>(), StrategiesSubscribed = new List<StrategyInfo>(), Accounts = new List<AccountInfo>() };
            lock (gate)
            {
                s.User = sUserName ?? "";
                if (!customers.TryGetValue(s.User, out r.CustNum)) customers[s.User] = r.CustNum = customers.Count + 1;
                foreach (var st in strategies.Values.Where(x => x.Final))
                {
                    var info = fillStrategyData ? Info(st.Info.Id) : new StrategyInfo(st.Info.Id, st.Info.Name, st.Info.Allocation);
                    if (st.Owner == s.User) r.StrategiesOwned.Add(info);
                    if (s.Strategies.Contains(st.Info.Id)) r.StrategiesSubscribed.Add(info);
                }
            }
            return new Done(r, oCallback, oAsyncState);
        }
        public LoginResult EndLogin(IAsyncResult oResult) { return Done.End<LoginResult>(oResult); }

        public void Logout() { var s = Current(); lock (gate) { s.User = null; s.Strategies.Clear(); s.Interest.Clear(); } }

        public void ImAlive() { Current().LastAlive = DateTime.Now; }

        public bool Disconnect() { lock (gate) return sessions.Remove(OperationContext.Current.SessionId); }

        // Strategies

        public IAsyncResult BeginUploadStrategy(string xmlStrategyInfo, string symbols, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Current();
            Strategy st;
            lock (gate)
            {
                st = new Strategy { Xml = xmlStrategyInfo, Owner = s.User, Symbols = (symbols ?? "").Split(new[] { ',', ';', '|', ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries), Info = new StrategyInfo(++nextId, "") };
                strategies[st.Info.Id] = st;
            }
            return new Done(new StrategyRunnerResult { StrategyId = st.Info.Id }, oCallback, oAsyncState);
        }
        public StrategyRunnerResult EndUploadStrategy(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public IAsyncResult BeginFinalizeStrategyUpload(int strategyId, string ovStrategyName, string ovPortfolioName, bool cancel, AsyncCallback oCallback, object oAsyncState)
        {
            Strategy st;
            var r = new StrategyRunnerResult { StrategyId = strategyId };
            lock (gate)
            {
                if (!strategies.TryGetValue(strategyId, out st) || st.Final) return new Done(Fail(r, "No upload pending for strategy " + strategyId), oCallback, oAsyncState);
                if (cancel) strategies.Remove(strategyId);
                else { st.Info.Name = ovStrategyName; st.Final = true; }
            }
            if (!cancel) { var info = Info(strategyId); Send(s => true, c => c.StrategyAdded(info)); }
            return new Done(r, oCallback, oAsyncState);
        }
        public StrategyRunnerResult EndFinalizeStrategyUpload(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public IAsyncResult BeginGetStrategyData(int strategyId, DateTime lastUpdated, bool subscribeToUpdates, string reserved, AsyncCallback oCallback, object oAsyncState)
        {
            var r = new StrategyDataResult { StrategyId = strategyId, Strategy = Info(strategyId) };
            if (r.Strategy == null) Fail(r, "Unknown strategy " + strategyId);
            else if (subscribeToUpdates) { var s = Current(); lock (gate) s.Strategies.Add(strategyId); }
            return new Done(r, oCallback, oAsyncState);
        }
        public StrategyDataResult EndGetStrategyData(IAsyncResult oResult) { return Done.End<StrategyDataResult>(oResult); }

        StrategyRunnerResult Subscribe(IEnumerable<int> ids, bool on)
        {
            var s = Current(); var r = new StrategyRunnerResult();
            lock (gate)
                foreach (var id in ids)
                {
                    if (on && !(strategies.ContainsKey(id) && strategies[id].Final)) Fail(r, "Unknown strategy " + id);
                    else if (on) s.Strategies.Add(id);
                    else s.Strategies.Remove(id);
                    r.StrategyId = id;
                }
            return r;
        }

        public IAsyncResult BeginSubscribeToStrategyUpdates(int strategyId, string reserved, AsyncCallback callback, object asyncState) { return new Done(Subscribe(new[] { strategyId }, true), callback, asyncState); }
        public StrategyRunnerResult EndSubscribeToStrategyUpdates(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }
        public IAsyncResult BeginUnsubscribeFromStrategyUpdates(int strategyId, AsyncCallback callback, object asyncState) { return new Done(Subscribe(new[] { strategyId }, false), callback, asyncState); }
        public StrategyRunnerResult EndUnsubscribeFromStrategyUpdates(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }
        public IAsyncResult BeginSubscribeToStrategiesUpdates(List<int> strategies, string reserved, AsyncCallback callback, object asyncState) { return new Done(Subscribe(strategies, true), callback, asyncState); }
        public StrategyRunnerResult EndSubscribeToStrategiesUpdates(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }
        public IAsyncResult BeginUnsubscribeFromStrategiesUpdates(List<int> strategies, AsyncCallback callback, object asyncState) { return new Done(Subscribe(strategies, false), callback, asyncState); }
        public StrategyRunnerResult EndUnsubscribeFromStrategiesUpdates(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public void CleanupSystem(int strategyId, DateTime startDate, bool simulationOnly)
        {
            lock (gate)
            {
                foreach (var o in orders.Values.Where(o => o.StrategyId == strategyId && o.Date >= startDate && (!simulationOnly || historical.Contains("O" + o.Key))).ToList()) { orders.Remove(o.Key); historical.Remove("O" + o.Key); }
                foreach (var p in positions.Values.Where(p => p.StrategyId == strategyId && p.EntryDate >= startDate && (!simulationOnly || historical.Contains("P" + p.Id))).ToList()) { positions.Remove(p.Id); historical.Remove("P" + p.Id); }
            }
        }

        public decimal[] GetLastPrice(SymbolInfo[] symbols)
        {
            lock (gate) return symbols.Select(s => { decimal d; return lastPrices.TryGetValue(s.Key, out d) ? d : 0m; }).ToArray();
        }

        public IAsyncResult BeginAddSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Current(); lock (gate) foreach (var x in symbols) s.Interest.Add(x.Key);
            return new Done(new StrategyRunnerResult(), oCallback, oAsyncState);
        }
        public StrategyRunnerResult EndAddSymbolsInterest(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public IAsyncResult BeginRemoveSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Current(); lock (gate) foreach (var x in symbols) s.Interest.Remove(x.Key);
            return new Done(new StrategyRunnerResult(), oCallback, oAsyncState);
        }
        public StrategyRunnerResult EndRemoveSymbolsInterest(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public IAsyncResult BeginGetSymbolLists(AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new SymbolListsResult(), "Symbol lists are not available"), oCallback, oAsyncState); }
        public SymbolListsResult EndGetSymbolLists(IAsyncResult oResult) { return Done.End<SymbolListsResult>(oResult); }

        public IAsyncResult BeginGetVoteLine(int strategyId, SymbolInfo symbol, int periodicity, int compression, string requestInfo, AsyncCallback callback, object asyncState) { return new Done(Fail(new VoteLineResult { StrategyId = strategyId }, "Vote lines are not available"), callback, asyncState); }
        public VoteLineResult EndGetVoteLine(IAsyncResult oResult) { return Done.End<VoteLineResult>(oResult); }

        public bool SupportsSymbol(string symbol, int symbolType)
        {
            lock (gate) return strategies.Values.Any(st => st.Final && st.Symbols.Contains(symbol, StringComparer.OrdinalIgnoreCase));
        }

        // Publishing

        public IAsyncResult BeginPublishOrder(PublisherOrder order, bool historical, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            Store(order, historical);
            return new Done(Published(order.StrategyId, notifyClients), oCallback, oAsyncState);
        }
        public StrategyRunnerResult EndPublishOrder(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public IAsyncResult BeginPublishPosition(PublisherPosition position, bool historical, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            Store(position, historical);
            return new Done(Published(position.StrategyId, notifyClients), oCallback, oAsyncState);
        }
        public StrategyRunnerResult EndPublishPosition(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public IAsyncResult BeginPublishOrderAndPosition(PublisherOrder order, PublisherPosition position, bool historical, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            Store(order, historical); Store(position, historical);
            return new Done(Published(order.StrategyId, notifyClients), oCallback, oAsyncState);
        }
        public StrategyRunnerResult EndPublishOrderAndPosition(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }

        public IAsyncResult BeginPublishSystemStarted(int systemId, AsyncCallback callback, object asyncState)
        {
            Updated(systemId, c => c.StrategyStatusChanged(systemId, "Running", ""));
            return new Done(Published(systemId, false), callback, asyncState);
        }
        public StrategyRunnerResult EndPublishSystemStarted(IAsyncResult result) { return Done.End<StrategyRunnerResult>(result); }

        public IAsyncResult BeginPublishSystemFinished(int systemId, DateTime startDate, DateTime endDate, List<PublisherOrder> todayOrders, List<PublisherPosition> todayPositions, string errors, AsyncCallback callback, object asyncState)
        {
            foreach (var o in todayOrders ?? new List<PublisherOrder>()) Store(o, false);
            foreach (var p in todayPositions ?? new List<PublisherPosition>()) Store(p, false);
            Updated(systemId, c => c.StrategyStatusChanged(systemId, "Finished", errors ?? ""));
            var p0 = Published(systemId, true);
            var r = new PublishSystemFinishedResult { StrategyId = systemId, Success = p0.Success && string.IsNullOrEmpty(errors), ErrorMessage = p0.Success ? errors ?? "" : p0.ErrorMessage };
            return new Done(r, callback, asyncState);
        }
        public PublishSystemFinishedResult EndPublishSystemFinished(IAsyncResult result) { return Done.End<PublishSystemFinishedResult>(result); }

        /// <summary>Compares the client's open positions of the systems with the ones kept here; the differences make the error text.</summary>
        public IAsyncResult BeginCheckOpenPositions(List<int> systemIds, List<PublisherPosition> clientOpenPositions, List<PublisherOrder> clientLiveOrders, AsyncCallback callback, object asyncState)
        {
            HashSet<string> server;
            lock (gate) server = new HashSet<string>(positions.Values.Where(p => systemIds.Contains(p.StrategyId) && p.ExitDate == default(DateTime)).Select(p => p.Id));
            var client = new HashSet<string>((clientOpenPositions ?? new List<PublisherPosition>()).Select(p => p.Id));
            var r = new CheckOpenPositionsResult();
            var diff = server.Except(client).Select(id => "missing " + id).Concat(client.Except(server).Select(id => "not open " + id)).ToList();
            if (diff.Count > 0) Fail(r, string.Join("; ", diff));
            return new Done(r, callback, asyncState);
        }
        public CheckOpenPositionsResult EndCheckOpenPositions(IAsyncResult result) { return Done.End<CheckOpenPositionsResult>(result); }

        public IAsyncResult BeginClosePositions(List<PublisherPosition> openPositions, AsyncCallback callback, object asyncState)
        {
            var r = new StrategyRunnerResult();
            lock (gate)
                foreach (var x in openPositions ?? new List<PublisherPosition>())
                {
                    PositionInfo p;
                    if (!positions.TryGetValue(x.Id, out p) || p.ExitDate != default(DateTime)) { Fail(r, "Position not open: " + x.Id); continue; }
                    p.ExitDate = DateTime.Now; p.ExitPrice = p.LastPrice; r.StrategyId = p.StrategyId;
                }
            return new Done(r, callback, asyncState);
        }
        public StrategyRunnerResult EndClosePositions(IAsyncResult result) { return Done.End<StrategyRunnerResult>(result); }

        // Trader community: its session is a registration with the maker, always refused here, so there is never a session.

        public IAsyncResult BeginStartTradeViewSession(string eliteAccountName, bool createEliteAccount, AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new TradeViewSessionResult(), NotEntitled), oCallback, oAsyncState); }
        public TradeViewSessionResult EndStartTradeViewSession(IAsyncResult oResult) { return Done.End<TradeViewSessionResult>(oResult); }
        const string NoSession = "No TradeView session";
        public IAsyncResult BeginGetTradeViewCommunityData(int custNum, AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new TradeViewCommunityDataResult(), NoSession), oCallback, oAsyncState); }
        public TradeViewCommunityDataResult EndGetTradeViewCommunityData(IAsyncResult oResult) { return Done.End<TradeViewCommunityDataResult>(oResult); }
        public IAsyncResult BeginGetTradeViewSymbolData(SymbolInfo symbol, int direction, AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new TradeViewSymbolDataResult(), NoSession), oCallback, oAsyncState); }
        public TradeViewSymbolDataResult EndGetTradeViewSymbolData(IAsyncResult oResult) { return Done.End<TradeViewSymbolDataResult>(oResult); }
        public IAsyncResult BeginGetTradeViewTraderData(int custNum, AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new TradeViewTraderDataResult(), NoSession), oCallback, oAsyncState); }
        public TradeViewTraderDataResult EndGetTradeViewTraderData(IAsyncResult oResult) { return Done.End<TradeViewTraderDataResult>(oResult); }
        public IAsyncResult BeginGetTradeViewActivityData(List<int> listTraders, DateTime sinceDate, AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new TradeViewActivityResult(), NoSession), oCallback, oAsyncState); }
        public TradeViewActivityResult EndGetTradeViewActivityData(IAsyncResult oResult) { return Done.End<TradeViewActivityResult>(oResult); }
        public IAsyncResult BeginSendChatMessage(int nToCustNum, string message, AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new StrategyRunnerResult(), NoSession), oCallback, oAsyncState); }
        public StrategyRunnerResult EndSendChatMessage(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }
        public IAsyncResult BeginGetTradeViewTradersData(AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new TradeViewTradersResult(), NoSession), oCallback, oAsyncState); }
        public TradeViewTradersResult EndGetTradeViewTradersData(IAsyncResult oResult) { return Done.End<TradeViewTradersResult>(oResult); }
        public IAsyncResult BeginSaveTradeViewUserSettings(List<int> followingTraders, List<TradeViewTraderAlertSettings> alertTraders, AsyncCallback oCallback, object oAsyncState) { return new Done(Fail(new StrategyRunnerResult(), NoSession), oCallback, oAsyncState); }
        public StrategyRunnerResult EndSaveTradeViewUserSettings(IAsyncResult oResult) { return Done.End<StrategyRunnerResult>(oResult); }
        public IAsyncResult BeginSetChatMessagesReadFlag(int trader, bool chatRead, AsyncCallback callback, object asyncState) { return new Done(Fail(new StrategyRunnerResult(), NoSession), callback, asyncState); }
        public StrategyRunnerResult EndSetChatMessagesReadFlag(IAsyncResult result) { return Done.End<StrategyRunnerResult>(result); }
    }
}
