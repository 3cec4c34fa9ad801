// Stand-in for the maker's portfolio server ("OmniVest server") and its publisher service, which
// can't be had here. Hosts 045's duplex contracts IOmniVestServer and IOmniVestPublisherServer on
// NetTcp (loopback, addresses from App.config), keeps orders, positions, strategies, symbol
// interest and the saved XML of each kind in memory, and calls the clients back (order/position
// notices, last prices, heartbeats, disconnection). Entitlements are always empty: not entitled.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using OmniVest;
using StandIn;
using TELDAREL;

namespace OmniVestServer
{
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class OmniVestService : IOmniVestServer, IOmniVestPublisherServer, IDisposable
    {
        class Session { public IOmniVestServerCallback Client; public IOmniVestPublisherServerCallback Publisher; public string User; public HashSet<string> Interest = new HashSet<string>(); public DateTime LastAlive; }

        readonly object gate = new object();
        readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();
        readonly Dictionary<string, OrderInfo> orders = new Dictionary<string, OrderInfo>();
        readonly Dictionary<string, PositionInfo> positions = new Dictionary<string, PositionInfo>();
        readonly HashSet<string> simulated = new HashSet<string>();
        readonly Dictionary<string, StrategyInfo> strategies = new Dictionary<string, StrategyInfo>();
        readonly Dictionary<string, decimal> lastPrices = new Dictionary<string, decimal>();
        readonly Dictionary<string, List<string>> saved = new Dictionary<string, List<string>>();
        readonly Dictionary<string, int> customers = new Dictionary<string, int>();
        readonly Timer heartBeat;

        public OmniVestService(TimeSpan heartBeatInterval)
        {
            heartBeat = new Timer(_ => Send(null, s => s.Client?.HeartBeat(), s => s.Publisher?.HeartBeat()), null, heartBeatInterval, heartBeatInterval);
        }

        /// <summary>Opens the host: the client contract at one address, the publisher contract at the other.</summary>
        public static ServiceHost Start(OmniVestService service, Uri clientAddress, Uri publisherAddress)
        {
            var host = new ServiceHost(service);
            host.AddServiceEndpoint(typeof(IOmniVestServer), new NetTcpBinding(SecurityMode.None), clientAddress);
            host.AddServiceEndpoint(typeof(IOmniVestPublisherServer), new NetTcpBinding(SecurityMode.None), publisherAddress);
            host.Open();
            return host;
        }

        public void Dispose()
        {
            heartBeat.Dispose();
            Send(null, s => s.Client?.Disconnected("Server shut down", false), s => s.Publisher?.Disconnected("Server shut down", false));
        }

        Session Current()
        {
            var context = OperationContext.Current;
            lock (gate)
            {
                Session s;
                if (!sessions.TryGetValue(context.SessionId, out s))
                {
                    s = new Session { LastAlive = DateTime.Now };
                    if (context.EndpointDispatcher.ContractName == "IOmniVestPublisherServer") s.Publisher = context.GetCallbackChannel<IOmniVestPublisherServerCallback>();
                    else s.Client = context.GetCallbackChannel<IOmniVestServerCallback>();
                    sessions[context.SessionId] = s;
                }
                return s;
            }
        }

        /// <summary>Calls every session but the one given back; a session whose call fails is dropped.</summary>
        void Send(Session except, Action<Session> call, Action<Session> publisherCall = null)
        {
            KeyValuePair<string, Session>[] all;
            lock (gate) all = sessions.Where(p => p.Value != except).ToArray();
            foreach (var p in all)
                try { if (p.Value.Client != null) call(p.Value); else publisherCall?.Invoke(p.Value); }
                catch (Exception) { lock (gate) sessions.Remove(p.Key); }
        }

        static OrderInfo Copy(OrderInfo order) { var o = new OrderInfo(); order.CopyTo(o); o.AccountId = order.AccountId; o.PortfolioId = order.PortfolioId; return o; }
        static PositionInfo Copy(PositionInfo position) { var p = new PositionInfo(); position.CopyTo(p); return p; }

        void Price(SymbolInfo symbol, decimal price)
        {
            if (symbol == null || price == 0) return;
            lock (gate) lastPrices[symbol.Key] = price;
            var update = new SymbolDataFieldUpdates(symbol, 1);
            update.FieldUpdates.Add(new DataFieldUpdate(enuFieldId.enuLast, price));
            var updates = new List<SymbolDataFieldUpdates> { update };
            Send(null, s => { if (s.Interest.Contains(symbol.Key)) s.Client.DataFieldsChanged(updates); },
                       s => { if (s.Interest.Contains(symbol.Key)) s.Publisher.DataFieldsChanged(updates); });
        }

        OrderInfo Store(OrderInfo order, bool simulation)
        {
            var o = Copy(order);
            lock (gate) { orders[o.Key] = o; if (simulation) simulated.Add("O" + o.Key); }
            Price(o.Symbol, o.LastPrice);
            return o;
        }

        PositionInfo Store(PositionInfo position, bool simulation)
        {
            var p = Copy(position);
            lock (gate) { positions[p.Id] = p; if (simulation) simulated.Add("P" + p.Id); }
            Price(p.Symbol, p.LastPrice);
            return p;
        }

        StrategyInfo Strategy(string name)
        {
            lock (gate)
            {
                StrategyInfo s;
                if (!strategies.TryGetValue(name, out s)) strategies[name] = s = new StrategyInfo(strategies.Count + 1, name);
                return s;
            }
        }

        LoadAccountResult Keep(string kind, string xml, bool append)
        {
            lock (gate)
            {
                List<string> list;
                if (!saved.TryGetValue(kind, out list)) saved[kind] = list = new List<string>();
                if (!append) list.Clear();
                list.Add(xml);
                return new LoadAccountResult(string.Concat(list));
            }
        }

        LoadAccountResult Drop(string kind, string xml)
        {
            lock (gate)
            {
                List<string> list;
                bool found = saved.TryGetValue(kind, out list) && list.Remove(xml);
                return new LoadAccountResult(list == null ? "" : string.Concat(list)) { Success = found, ErrorMessage = found ? "" : "Not found" };
            }
        }

        LoadAccountResult Load(string kind)
        {
            lock (gate) { List<string> list; return new LoadAccountResult(saved.TryGetValue(kind, out list) ? string.Concat(list) : ""); }
        }

        // Session

        public bool Connect(out string latestAPIVersion, out string requiredAPIVersion)
        {
            Current();
            latestAPIVersion = requiredAPIVersion = ProtocolInfo.CurrentVersion.ToString();
            return true;
        }

        public void ImAlive() { Current().LastAlive = DateTime.Now; }

        public IAsyncResult BeginLogin(byte[] anDalrizaID, byte[] anPassword, string sUserName, string sProduct, string sProductVersion, string sProtocolVersion, string sOSVersion, string sReserved, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Current();
            var r = new LoginResult { ServerVersion = ProtocolInfo.CurrentVersion.ToString(), Entitlements = "", Reserved = "", StrategiesSubscribed = new List<StrategyInfo>(), Accounts = new List<AccountInfo>() };
            lock (gate)
            {
                s.User = sUserName ?? "";
                if (!customers.TryGetValue(s.User, out r.CustNum)) customers[s.User] = r.CustNum = customers.Count + 1;
                r.StrategiesOwned = strategies.Values.ToList();
            }
            return new Done(r, oCallback, oAsyncState);
        }
        public LoginResult EndLogin(IAsyncResult oResult) { return Done.End<LoginResult>(oResult); }

        public bool Disconnect()
        {
            lock (gate) return sessions.Remove(OperationContext.Current.SessionId);
        }

        // Orders and positions

        public IAsyncResult BeginGetOpenOrders(AsyncCallback oCallback, object oAsyncState)
        {
            var r = new OpenOrdersResult(0);
            lock (gate)
                foreach (var o in orders.Values)
                {
                    PositionInfo p;
                    if (o.ExecutionDate == default(DateTime) || (o.PositionId != null && positions.TryGetValue(o.PositionId, out p) && p.ExitDate == default(DateTime))) r.AddOrder(o);
                }
            return new Done(r, oCallback, oAsyncState);
        }
        public OpenOrdersResult EndGetOpenOrders(IAsyncResult oResult) { return Done.End<OpenOrdersResult>(oResult); }

        public IAsyncResult BeginGetOpenPositions(AsyncCallback oCallback, object oAsyncState)
        {
            var r = new OpenPositionsResult(0);
            lock (gate) foreach (var p in positions.Values) if (p.ExitDate == default(DateTime)) r.AddPosition(p);
            return new Done(r, oCallback, oAsyncState);
        }
        public OpenPositionsResult EndGetOpenPositions(IAsyncResult oResult) { return Done.End<OpenPositionsResult>(oResult); }

        public void OrderPlaced(OrderInfo order, bool notifyClients)
        {
            var s = Current(); var o = Store(order, false);
            if (notifyClients) Send(s, c => c.Client.OrderPlaced(o));
        }

        public void PositionUpdated(PositionInfo position, bool notifyClients)
        {
            var s = Current(); var p = Store(position, false);
            if (notifyClients) Send(s, c => c.Client.PositionUpdated(p));
        }

        public void PositionUpdated(PublisherPosition position, bool notifyClients) { PositionUpdated((PositionInfo)position, notifyClients); }

        public IAsyncResult BeginUploadSimulation(int strategyId, List<OrderInfo> orders, List<PositionInfo> positions, AsyncCallback oCallback, object oAsyncState)
        {
            CleanupStrategy(strategyId, DateTime.MinValue, true);
            foreach (var o in orders ?? new List<OrderInfo>()) Store(o, true);
            foreach (var p in positions ?? new List<PositionInfo>()) Store(p, true);
            return new Done(new OmniVestResult(), oCallback, oAsyncState);
        }
        public OmniVestResult EndUploadSimulation(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        public IAsyncResult BeginUploadSimulationCompleted(int strategyId, AsyncCallback oCallback, object oAsyncState)
        {
            bool any;
            lock (gate) any = orders.Values.Any(o => o.StrategyId == strategyId && simulated.Contains("O" + o.Key)) || positions.Values.Any(p => p.StrategyId == strategyId && simulated.Contains("P" + p.Id));
            return new Done(new OmniVestResult { Success = any, ErrorMessage = any ? "" : "No simulation uploaded for strategy " + strategyId }, oCallback, oAsyncState);
        }
        public OmniVestResult EndUploadSimulationCompleted(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        public void CleanupStrategy(int strategyId, DateTime startDate, bool simulationOnly)
        {
            lock (gate)
            {
                foreach (var o in orders.Values.Where(o => o.StrategyId == strategyId && o.Date >= startDate && (!simulationOnly || simulated.Contains("O" + o.Key))).ToList()) { orders.Remove(o.Key); simulated.Remove("O" + o.Key); }
                foreach (var p in positions.Values.Where(p => p.StrategyId == strategyId && p.EntryDate >= startDate && (!simulationOnly || simulated.Contains("P" + p.Id))).ToList()) { positions.Remove(p.Id); simulated.Remove("P" + p.Id); }
            }
        }

        public decimal[] GetLastPrice(SymbolInfo[] symbols)
        {
            lock (gate) return symbols.Select(s => { decimal d; return lastPrices.TryGetValue(s.Key, out d) ? d : 0m; }).ToArray();
        }

        /// <summary>
        /// Hands back what the client lacks: the open positions it did not list, with their opening
        /// orders, and the closing orders of listed positions that are closed here.
        /// </summary>
        public IAsyncResult BeginSetClientOpenPositions(List<string> positionIds, AsyncCallback oCallback, object oAsyncState)
        {
            var r = new SetClientOpenPositionsResult();
            var known = new HashSet<string>(positionIds ?? new List<string>());
            lock (gate)
            {
                foreach (var p in positions.Values) if (p.ExitDate == default(DateTime) && !known.Contains(p.Id)) r.Positions.Add(new Position(p.StrategyId, "", p.Symbol) { Id = p.Id, EntryDate = p.EntryDate, EntryPrice = p.EntryPrice, Quantity = p.Quantity, QuantityPerc = p.QuantityPerc, LastPrice = p.LastPrice });
                var missing = new HashSet<string>(r.Positions.Select(p => p.Id));
                var closed = new HashSet<string>(positions.Values.Where(p => known.Contains(p.Id) && p.ExitDate != default(DateTime)).Select(p => p.Id));
                foreach (var o in orders.Values)
                {
                    var order = new Order(o.StrategyId, "", o.Symbol); o.CopyTo(order);
                    if (o.OpeningOrder && missing.Contains(o.PositionId)) r.OpeningOrders.Add(order);
                    else if (o.ClosingOrder && closed.Contains(o.PositionId)) r.ClosingOrders.Add(order);
                }
            }
            return new Done(r, oCallback, oAsyncState);
        }
        public SetClientOpenPositionsResult EndSetClientOpenPositions(IAsyncResult oResult) { return Done.End<SetClientOpenPositionsResult>(oResult); }

        public IAsyncResult BeginAddSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Current(); lock (gate) foreach (var x in symbols) s.Interest.Add(x.Key);
            return new Done(new OmniVestResult(), oCallback, oAsyncState);
        }
        public OmniVestResult EndAddSymbolsInterest(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        public IAsyncResult BeginRemoveSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Current(); lock (gate) foreach (var x in symbols) s.Interest.Remove(x.Key);
            return new Done(new OmniVestResult(), oCallback, oAsyncState);
        }
        public OmniVestResult EndRemoveSymbolsInterest(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        // Saved settings, one store per kind: Save replaces it, Track appends to it, Delete removes one entry, Load returns it.

        public IAsyncResult BeginSaveConnectionSettings(string connectionXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("ConnectionSettings", connectionXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveConnectionSettings(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveTradeSettings(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("TradeSettings", settingsXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveTradeSettings(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveAccountVersion(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("AccountVersion", settingsXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveAccountVersion(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveLastCloseUnmanaged(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("LastCloseUnmanaged", settingsXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveLastCloseUnmanaged(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveLastReport(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("LastReport", settingsXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveLastReport(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSavePreferences(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("Preferences", settingsXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSavePreferences(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveBrokerLink(string brokerLinkXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("BrokerLink", brokerLinkXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveBrokerLink(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveConnectionStatus(string statusXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("ConnectionStatus", statusXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveConnectionStatus(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveTradeStatus(string statusXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("TradeStatus", statusXml, false), oCallback, oAsyncState); }
        public LoadAccountResult EndSaveTradeStatus(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginSaveTradeHistory(string historyXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("TradeHistory", historyXml, false), oCallback, oAsyncState); }
        public OmniVestResult EndSaveTradeHistory(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }
        public IAsyncResult BeginSaveClosedTrade(string tradeXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("ClosedTrades", tradeXml, true), oCallback, oAsyncState); }
        public OmniVestResult EndSaveClosedTrade(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }
        public IAsyncResult BeginTrackExecutedOrder(string orderXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("TradeHistory", orderXml, true), oCallback, oAsyncState); }
        public OmniVestResult EndTrackExecutedOrder(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }
        public IAsyncResult BeginTrackClosedTrade(string orderXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Keep("ClosedTrades", orderXml, true), oCallback, oAsyncState); }
        public OmniVestResult EndTrackClosedTrade(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }
        public IAsyncResult BeginDeleteTradeHistory(string historyXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Drop("TradeHistory", historyXml), oCallback, oAsyncState); }
        public OmniVestResult EndDeleteTradeHistory(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }
        public IAsyncResult BeginDeleteClosedTrade(string historyXml, AsyncCallback oCallback, object oAsyncState) { return new Done(Drop("ClosedTrades", historyXml), oCallback, oAsyncState); }
        public OmniVestResult EndDeleteClosedTrade(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        public IAsyncResult BeginUpdateBrokerInfo(string brokerInfoXml, AsyncCallback oCallback, object oAsyncState)
        {
            Keep("BrokerInfo", brokerInfoXml, false);
            return new Done(new UpdateBrokerInfoResult(), oCallback, oAsyncState);
        }
        public UpdateBrokerInfoResult EndUpdateBrokerInfo(IAsyncResult oResult) { return Done.End<UpdateBrokerInfoResult>(oResult); }

        public IAsyncResult BeginLoadConnectionSettings(string sUserID, AsyncCallback oCallback, object oAsyncState) { return new Done(Load("ConnectionSettings"), oCallback, oAsyncState); }
        public LoadAccountResult EndLoadConnectionSettings(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginLoadTradeSettings(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return new Done(Load("TradeSettings"), oCallback, oAsyncState); }
        public LoadAccountResult EndLoadTradeSettings(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginLoadPreferences(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return new Done(Load("Preferences"), oCallback, oAsyncState); }
        public LoadAccountResult EndLoadPreferences(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginLoadBrokerLink(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return new Done(Load("BrokerLink"), oCallback, oAsyncState); }
        public LoadAccountResult EndLoadBrokerLink(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginLoadTradeStatus(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return new Done(Load("TradeStatus"), oCallback, oAsyncState); }
        public LoadAccountResult EndLoadTradeStatus(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginLoadTradeHistory(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return new Done(Load("TradeHistory"), oCallback, oAsyncState); }
        public LoadAccountResult EndLoadTradeHistory(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }
        public IAsyncResult BeginLoadClosedTrades(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return new Done(Load("ClosedTrades"), oCallback, oAsyncState); }
        public LoadAccountResult EndLoadClosedTrades(IAsyncResult oResult) { return Done.End<LoadAccountResult>(oResult); }

        // Publisher

        public IAsyncResult BeginPublishStrategyStarted(string strategy, AsyncCallback oCallback, object oAsyncState)
        {
            Strategy(strategy);
            return new Done(new OmniVestResult(), oCallback, oAsyncState);
        }
        public OmniVestResult EndPublishStrategyStarted(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        public IAsyncResult BeginPublishStrategyFinished(string strategy, DateTime startDate, DateTime endDate, List<OrderInfo> clientOrders, List<PublisherPosition> clientPositions, string errors, AsyncCallback oCallback, object oAsyncState)
        {
            var s = Strategy(strategy);
            int n = 0, m = 0;
            foreach (var o in clientOrders ?? new List<OrderInfo>()) { o.StrategyId = s.Id; Store(o, false); n++; }
            foreach (var p in clientPositions ?? new List<PublisherPosition>()) { p.StrategyId = s.Id; Store(p, false); m++; }
            var r = new PublishStrategyFinishedResult
            {
                ErrorSeverity = string.IsNullOrEmpty(errors) ? PublishStrategyFinishedResult.enuErrorSeverity.enuNoErrors : PublishStrategyFinishedResult.enuErrorSeverity.enuHigh,
                Report = string.Format("{0} {1:d}-{2:d}: {3} orders, {4} positions. {5}", s.Name, startDate, endDate, n, m, errors)
            };
            return new Done(r, oCallback, oAsyncState);
        }
        public PublishStrategyFinishedResult EndPublishStrategyFinished(IAsyncResult oResult) { return Done.End<PublishStrategyFinishedResult>(oResult); }

        public IAsyncResult BeginPublishOrder(OrderInfo order, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            OrderPlaced(order, notifyClients);
            return new Done(new OmniVestResult(), oCallback, oAsyncState);
        }
        public OmniVestResult EndPublishOrder(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        public IAsyncResult BeginPublishPosition(PublisherPosition position, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            PositionUpdated(position, notifyClients);
            return new Done(new OmniVestResult(), oCallback, oAsyncState);
        }
        public OmniVestResult EndPublishPosition(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }

        public IAsyncResult BeginPublishOrderAndPosition(OrderInfo order, PublisherPosition position, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            OrderPlaced(order, notifyClients); PositionUpdated(position, notifyClients);
            return new Done(new OmniVestResult(), oCallback, oAsyncState);
        }
        public OmniVestResult EndPublishOrderAndPosition(IAsyncResult oResult) { return Done.End<OmniVestResult>(oResult); }
    }
}
