/*
 * Holds the rules of one continuous futures contract (trading months and the expiration, rollover
 * and first-notice rules) and keeps one ContinuousContractData per periodicity and compression
 * pair. Each request, history notification and error notification is passed to the entry that
 * matches its periodicity and compression. An entry is created under the data lock the first time
 * its pair is seen, so every request for the same pair reaches the same shared entry.
 */
using System;
using System.Collections.Generic;
using DrasaDex;
using OTUtility2016;
using OTVendorUtils2016;
using OTNaneXX2016;

namespace OTNaneXX2016
{
	internal class ContinuousContract : Symbol, ILastSaleSubscriber, IHistorySubscriber
	{
		private string msTradingMonths;
		private string msContractExpirationRule;
		private string msContractRolloverRule;
		/// <summary>
		/// Maps the key built in Data() to its entry; entries are only added, never removed.
		/// </summary>
		private Dictionary<string, ContinuousContractData> mData;
		private CNSLock mLockData;
		private string msContractFirstNoticeRule;				

		public ContinuousContract (int nClientId, string sKey, string sSymbolId, string sVendorSymbolId, string sCountry, string sExchange,enuSymbolType nSymbolType,
			string sTradingMonths, string sContractExpirationRule, string sContractRolloverRule, string sContractFirstNoticeRule)
			: base (nClientId, sKey, sSymbolId, sVendorSymbolId, sVendorSymbolId, sCountry, sExchange, nSymbolType)
		{
			msTradingMonths = sTradingMonths;
			msContractExpirationRule = sContractExpirationRule;
			msContractRolloverRule = sContractRolloverRule;
			msContractFirstNoticeRule = sContractFirstNoticeRule;
			mData = new Dictionary<string, ContinuousContractData>();
			mLockData = new CNSLock("", "DataLock_" + sKey, 10000);
		}				

		public string TradingMonths
		{
			get { return msTradingMonths; }
		}

		public string ContractExpirationRule
		{
			get { return msContractExpirationRule; }
		}

		public string ContractFirstNoticeRule
		{
			get { return msContractFirstNoticeRule; }
		}

		public string ContractRolloverRule
		{
			get { return msContractRolloverRule; }
		}

		/// <summary>
		/// Replaces the contract list and the date range on the entry for this pair; every request
		/// already added to that entry shares the new values.
		/// </summary>
		public void SetRequestInfo(enuPeriodicity nPeriodicity, int nCompression, List<FutureContractInfo> contracts, DateTime dStartDate, DateTime dEndDate)
		{
			ContinuousContractData oData = Data(nPeriodicity, nCompression);
			oData.Contracts = contracts;
			oData.StartDate = dStartDate;
			oData.EndDate = dEndDate;
		}

		public void AddDataRequest(DataRequest request)
		{
			Data(request.Periodicity, request.Compression).AddDataRequest(request);
		}

		public void NotifyHistory(IOTRealTimeClient client, DataRequest request)
		{
			Data(request.Periodicity, request.Compression).NotifyHistory(client, this.ClientId, request);
		}

		public void NotifyHistoryError(IOTRealTimeClient client, DataRequest request)
		{
			Data(request.Periodicity, request.Compression).NotifyHistoryError(client, this.ClientId, request);
		}

		/// <summary>
		/// Sends the field values to the client tagged with this symbol's ClientId, so the client
		/// sees them under this contract's own id.
		/// </summary>
		public void NotifyFields(DrasaDex.IOTRealTimeClient oClient, short nNumFields, DrasaDex.enuField[] anTradeFieldIds, object[] aoTradeFieldValues, bool bCorrection)
		{
			oClient.OnFieldChange(ClientId, nNumFields, anTradeFieldIds, aoTradeFieldValues, bCorrection);
		}

		private ContinuousContractData Data (enuPeriodicity nPeriodicity, int nCompression)
		{
			mLockData.AcquireWriterLock();
			try
			{
				ContinuousContractData data;
				// The key joins the periodicity's integer value and the compression with a
				// semicolon, so an integer value of 3 with compression 5 gives "3;5".
				string sKey = ((int)nPeriodicity).ToString() + ";" + nCompression.ToString();
				if (!mData.TryGetValue(sKey, out data))
				{
					data = new ContinuousContractData(nPeriodicity, nCompression);
					mData.Add(sKey, data);
				}
				return data;
			}
			finally
			{
				mLockData.ReleaseWriterLock();
			}
		}
	}
}
