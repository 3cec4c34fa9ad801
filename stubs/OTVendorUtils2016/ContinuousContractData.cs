// Stand-in for OTVendorUtils2016's ContinuousContractData and FutureContractInfo: the contracts of a
// continuous futures series for one periodicity and compression, and the splice of their bars: each
// contract gives the bars after the previous contract's roll date up to and including its own.
// Own code, written from 043's callers.
using System;
using System.Collections.Generic;
using System.Linq;
using DrasaDex;

namespace OTVendorUtils2016
{
	public class FutureContractInfo
	{
		public FutureContractInfo(string sVendorSymbolId, DateTime dExpiration, DateTime dRollDate)
		{
			VendorSymbolId = sVendorSymbolId;
			Expiration = dExpiration;
			RollDate = dRollDate;
		}

		public string VendorSymbolId { get; }
		public DateTime Expiration { get; }
		/// <summary>The last day this contract stands in the continuous series.</summary>
		public DateTime RollDate { get; }
	}

	public class ContinuousContractData
	{
		private readonly List<DataRequest> mRequests = new List<DataRequest>();

		public ContinuousContractData(enuPeriodicity nPeriodicity, int nCompression)
		{
			Periodicity = nPeriodicity;
			Compression = nCompression;
			Contracts = new List<FutureContractInfo>();
		}

		public enuPeriodicity Periodicity { get; }
		public int Compression { get; }
		public List<FutureContractInfo> Contracts { get; set; }
		public DateTime StartDate { get; set; }
		public DateTime EndDate { get; set; }

		public void AddDataRequest(DataRequest oRequest)
		{
			lock (mRequests)
				mRequests.Add(oRequest);
		}

		public void NotifyHistory(IOTRealTimeClient oClient, int nClientId, DataRequest oRequest)
		{
			lock (mRequests)
				mRequests.Remove(oRequest);
			var oBars = new List<Bar>();
			DateTime dPrevRoll = DateTime.MinValue;
			foreach (FutureContractInfo oContract in Contracts.OrderBy(c => c.RollDate))
			{
				oBars.AddRange(oRequest.History(oContract.VendorSymbolId)
					.Where(b => b.Date.Date > dPrevRoll && b.Date.Date <= oContract.RollDate && b.Date.Date >= StartDate.Date && b.Date.Date <= EndDate.Date)
					.OrderBy(b => b.Date));
				dPrevRoll = oContract.RollDate;
			}
			oRequest.NotifyHistory(oClient, nClientId, oBars);
		}

		public void NotifyHistoryError(IOTRealTimeClient oClient, int nClientId, DataRequest oRequest)
		{
			lock (mRequests)
				mRequests.Remove(oRequest);
			oClient.OnSymbolError(nClientId, oRequest.ErrorCode);
		}
	}
}
