// Stand-in for OTVendorUtils2016's DataRequest: one history request (periodicity, compression, dates,
// number of prices) with the bars or error each vendor symbol answered, and the OnDataChange callback
// that hands them to the client. Own code, written from 043's callers.
using System;
using System.Collections.Generic;
using System.Linq;
using DrasaDex;

namespace OTVendorUtils2016
{
	public struct Bar
	{
		public DateTime Date;
		public float Open, High, Low, Close, Volume, OpenInt;
	}

	public class DataRequest
	{
		private readonly Dictionary<string, List<Bar>> mHistory = new Dictionary<string, List<Bar>>(StringComparer.OrdinalIgnoreCase);

		/// <param name="nNumPrices">the most recent bars wanted; -1 for all</param>
		public DataRequest(enuPeriodicity nPeriodicity, int nCompression, DateTime dStartDate, DateTime dEndDate, int nNumPrices)
		{
			Periodicity = nPeriodicity;
			Compression = nCompression;
			StartDate = dStartDate;
			EndDate = dEndDate;
			NumPrices = nNumPrices;
		}

		public enuPeriodicity Periodicity { get; }
		public int Compression { get; }
		public DateTime StartDate { get; }
		public DateTime EndDate { get; }
		public int NumPrices { get; }
		public enuErrorCode ErrorCode { get; private set; } = enuErrorCode.enuSuccess;

		public void SetHistory(string sVendorSymbolId, List<Bar> oBars)
		{
			mHistory[sVendorSymbolId] = oBars;
		}

		public void SetError(string sVendorSymbolId, enuErrorCode nErrCode)
		{
			mHistory.Remove(sVendorSymbolId);
			ErrorCode = nErrCode;
		}

		public bool HasHistory(string sVendorSymbolId)
		{
			return mHistory.ContainsKey(sVendorSymbolId);
		}

		public List<Bar> History(string sVendorSymbolId)
		{
			List<Bar> oBars;
			return mHistory.TryGetValue(sVendorSymbolId, out oBars) ? oBars : new List<Bar>();
		}

		/// <summary>
		/// Sends the bars (the last NumPrices of them) to the client as one batch, times as OLE
		/// Automation dates.
		/// </summary>
		public void NotifyHistory(IOTRealTimeClient oClient, int nClientId, IList<Bar> oBars)
		{
			IEnumerable<Bar> oSent = oBars;
			if (NumPrices > 0 && oBars.Count > NumPrices)
				oSent = oBars.Skip(oBars.Count - NumPrices);
			Bar[] aBars = oSent.ToArray();
			oClient.OnDataChange(nClientId, Periodicity, (short)Compression, aBars.Length,
				aBars.Select(b => b.Date.ToOADate()).ToArray(), aBars.Select(b => b.Open).ToArray(), aBars.Select(b => b.High).ToArray(),
				aBars.Select(b => b.Low).ToArray(), aBars.Select(b => b.Close).ToArray(), aBars.Select(b => b.Volume).ToArray(),
				aBars.Select(b => b.OpenInt).ToArray(), true, false);
		}
	}
}
