// Stand-in for OTVendorUtils2016's Symbol and its subscriber interfaces: a feed symbol opened under a
// client handle (ClientId); the history server hands the bars of a request back through
// IHistorySubscriber, and the symbol keeps them on the request. Own code, written from 043's callers.
using System.Collections.Generic;
using DrasaDex;

namespace OTVendorUtils2016
{
	public interface ILastSaleSubscriber
	{
	}

	public interface IHistorySubscriber
	{
		void OnHistory(DataRequest oRequest, string sVendorSymbolId, List<Bar> oBars);
		void OnHistoryError(DataRequest oRequest, string sVendorSymbolId, enuErrorCode nErrCode);
	}

	public class Symbol : ILastSaleSubscriber, IHistorySubscriber
	{
		/// <param name="sVendorRootId">the root the vendor's contract symbols start with (the vendor symbol itself for a plain symbol)</param>
		public Symbol(int nClientId, string sKey, string sSymbolId, string sVendorSymbolId, string sVendorRootId, string sCountry, string sExchange, enuSymbolType nSymbolType)
		{
			ClientId = nClientId;
			Key = sKey;
			SymbolId = sSymbolId;
			VendorSymbolId = sVendorSymbolId;
			VendorRootId = sVendorRootId;
			Country = sCountry;
			Exchange = sExchange;
			SymbolType = nSymbolType;
		}

		public int ClientId { get; }
		public string Key { get; }
		public string SymbolId { get; }
		public string VendorSymbolId { get; }
		public string VendorRootId { get; }
		public string Country { get; }
		public string Exchange { get; }
		public enuSymbolType SymbolType { get; }

		public void OnHistory(DataRequest oRequest, string sVendorSymbolId, List<Bar> oBars)
		{
			oRequest.SetHistory(sVendorSymbolId, oBars);
		}

		public void OnHistoryError(DataRequest oRequest, string sVendorSymbolId, enuErrorCode nErrCode)
		{
			oRequest.SetError(sVendorSymbolId, nErrCode);
		}
	}
}
