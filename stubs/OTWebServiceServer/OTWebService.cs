// Stand-in for the maker's customer and trading web service (a SOAP 1.1 document/literal service),
// which can't be had here. Serves the operations 033's client (OTWeb2016.OTWebService) calls over
// WCF BasicHttp with the XmlSerializer, the wire shape of the real service, on loopback. Keeps each
// user's strategies and uploaded orders in memory and counts their trades. The customer,
// registration and entitlement operations always answer "not entitled".
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.ServiceModel.Description;

namespace OTWebServiceServer
{
    // Arrays travel as the service's <int>/<string> items in its own namespace (Mono's host would use the
    // serializer's arrays namespace for plain arrays).
    [CollectionDataContract(Namespace = OTWebService.Ns, ItemName = "int")] public class ArrayOfInt : List<int> { }
    [CollectionDataContract(Namespace = OTWebService.Ns, ItemName = "string")] public class ArrayOfString : List<string> { }

    [ServiceContract(Namespace = OTWebService.Ns), XmlSerializerFormat]
    public interface IOTWebService
    {
        [OperationContract(Action = OTWebService.Ns + "GetCustInfo")] bool GetCustInfo(string sNirvanaID, string sNirvanaPW, ref int nCustNum, ref string sName, ref ArrayOfString asCDKeys);
        [OperationContract(Action = OTWebService.Ns + "GetRegList")] int GetRegList(string sNirvanaID, string sNirvanaPW, ref ArrayOfInt anItemCodes);
        [OperationContract(Action = OTWebService.Ns + "CurrentClubMember")] bool CurrentClubMember(string sNirvanaID, string sNirvanaPW);
        [OperationContract(Action = OTWebService.Ns + "EliteTraderNewStrategy")] bool EliteTraderNewStrategy(string sNirvanaID, string sNirvanaPW, string sStrategyName, ref string sError);
        [OperationContract(Action = OTWebService.Ns + "EliteTraderGetStrategyNames")] bool EliteTraderGetStrategyNames(string sNirvanaID, string sNirvanaPW, ref int nStrategyCount, ref ArrayOfInt lStrategyIDs, ref ArrayOfString lStrategyNames, ref string sError);
        [OperationContract(Action = OTWebService.Ns + "EliteTraderSaveOrder3")]
        bool EliteTraderSaveOrder3(string sNirvanaID, string sNirvanaPW, int nStrategyID, string sBroker, string sAccountName, string sOrderNumber, string sSymbol, short nSymbolType, string sCountry, string sExchange, bool bInPosition, double nEquity, DateTime dOrderDate, short nOrderType, short nOrderAction, short nTimeInForce, short nFundingStyle, short nOrderEvent, float nQuantity, double nLimitPrice, double nStopPrice, double nTrailOffset, double nCommission, DateTime dExecutionDate, double nExecutionPrice, string sMessage, ref string sError);
        [OperationContract(Action = OTWebService.Ns + "EliteTraderStrategyTradeCountOfFundingStyle")] bool EliteTraderStrategyTradeCountOfFundingStyle(string sNirvanaID, string sNirvanaPW, int nStrategyID, short nFundingStyle, ref int nTradeCount, ref string sError);
    }

    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple, Namespace = Ns)]
    public class OTWebService : IOTWebService
    {
        public const string Ns = "http://fenvelio.com/";

        class Strategy { public int ID; public string User, Name; public List<(string Number, short FundingStyle, double ExecutionPrice)> Orders = new List<(string, short, double)>(); }

        readonly object gate = new object();
        readonly List<Strategy> strategies = new List<Strategy>();

        public static ServiceHost Start(OTWebService service, Uri address)
        {
            var host = new ServiceHost(service, address);
            host.AddServiceEndpoint(typeof(IOTWebService), new BasicHttpBinding(), "");
            host.Description.Behaviors.Find<ServiceDebugBehavior>().IncludeExceptionDetailInFaults = true;
            host.Open();
            return host;
        }

        // Not entitled: no customer, registration or club membership is known here.
        public bool GetCustInfo(string sNirvanaID, string sNirvanaPW, ref int nCustNum, ref string sName, ref ArrayOfString asCDKeys)
        {
            nCustNum = 0; sName = ""; asCDKeys = new ArrayOfString();
            return false;
        }

        public int GetRegList(string sNirvanaID, string sNirvanaPW, ref ArrayOfInt anItemCodes)
        {
            anItemCodes = new ArrayOfInt();
            return 0;
        }

        public bool CurrentClubMember(string sNirvanaID, string sNirvanaPW) { return false; }

        public bool EliteTraderNewStrategy(string sNirvanaID, string sNirvanaPW, string sStrategyName, ref string sError)
        {
            lock (gate)
            {
                if (string.IsNullOrEmpty(sStrategyName) || strategies.Any(s => s.User == sNirvanaID && s.Name == sStrategyName)) { sError = "Invalid or existing strategy name."; return false; }
                strategies.Add(new Strategy { ID = strategies.Count + 1, User = sNirvanaID, Name = sStrategyName });
                sError = ""; return true;
            }
        }

        public bool EliteTraderGetStrategyNames(string sNirvanaID, string sNirvanaPW, ref int nStrategyCount, ref ArrayOfInt lStrategyIDs, ref ArrayOfString lStrategyNames, ref string sError)
        {
            lock (gate)
            {
                var mine = strategies.Where(s => s.User == sNirvanaID).ToList();
                nStrategyCount = mine.Count; lStrategyIDs = new ArrayOfInt(); lStrategyIDs.AddRange(mine.Select(s => s.ID)); lStrategyNames = new ArrayOfString(); lStrategyNames.AddRange(mine.Select(s => s.Name));
                sError = ""; return true;
            }
        }

        public bool EliteTraderSaveOrder3(string sNirvanaID, string sNirvanaPW, int nStrategyID, string sBroker, string sAccountName, string sOrderNumber, string sSymbol, short nSymbolType, string sCountry, string sExchange, bool bInPosition, double nEquity, DateTime dOrderDate, short nOrderType, short nOrderAction, short nTimeInForce, short nFundingStyle, short nOrderEvent, float nQuantity, double nLimitPrice, double nStopPrice, double nTrailOffset, double nCommission, DateTime dExecutionDate, double nExecutionPrice, string sMessage, ref string sError)
        {
            lock (gate)
            {
                var s = Find(sNirvanaID, nStrategyID, out sError);
                if (s == null) return false;
                s.Orders.RemoveAll(o => o.Number == sOrderNumber);
                s.Orders.Add((sOrderNumber, nFundingStyle, nExecutionPrice));
                return true;
            }
        }

        // A trade is an uploaded order that was executed (has an execution price).
        public bool EliteTraderStrategyTradeCountOfFundingStyle(string sNirvanaID, string sNirvanaPW, int nStrategyID, short nFundingStyle, ref int nTradeCount, ref string sError)
        {
            lock (gate)
            {
                var s = Find(sNirvanaID, nStrategyID, out sError);
                if (s == null) return false;
                nTradeCount = s.Orders.Count(o => o.FundingStyle == nFundingStyle && o.ExecutionPrice > 0);
                return true;
            }
        }

        Strategy Find(string user, int id, out string error)
        {
            var s = strategies.FirstOrDefault(x => x.ID == id && x.User == user);
            error = s == null ? "Unknown strategy." : "";
            return s;
        }
    }
}
