using System;
using System.Collections.Generic;
using DrasaDex;
using OTUtility2016;
using OTVendorUtils2016;

namespace OTNaneXX2016
{
	/// <summary>
	/// The feed client: logs on to the vendor's history server, opens symbols and continuous
	/// contracts under handles, and answers history requests through the advised clients'
	/// IOTRealTimeClient callbacks (OnDataChange or OnSymbolError) before RequestData returns.
	/// A continuous contract's contracts are named root + month code + two-digit year (CLH24), one for
	/// each month of sTradingMonths (futures month codes FGHJKMNQUVXZ). Its rules are numbers:
	/// expiration: the day of the contract month it expires (0 or less counts back from the month's
	/// last day; empty: the last day); first notice (optional): a day of the month before the contract
	/// month, counted the same way; rollover: the calendar days before the earlier of the two on which
	/// the series moves on to the next contract.
	/// </summary>
	public class RTNanexx
	{
		private const string MONTH_CODES = "FGHJKMNQUVXZ";

		private readonly ITradePeriodMgr moTradePeriodMgr;
		private readonly Dictionary<int, IOTRealTimeClient> mClients = new Dictionary<int, IOTRealTimeClient>();
		private readonly Dictionary<int, Symbol> mSymbols = new Dictionary<int, Symbol>();
		private int mnLastCookie;
		private int mnLastHandle;
		private HistoryServer moServer;

		public RTNanexx() : this(null)
		{
		}

		public RTNanexx(ITradePeriodMgr oTradePeriodMgr)
		{
			moTradePeriodMgr = oTradePeriodMgr;
		}

		public bool HistoryOnlyMode { get; set; }

		/// <param name="nEvents">the callbacks wanted; -1 for all (the only form used)</param>
		public int Advise(ref IOTRealTimeClient oClient, int nEvents)
		{
			mClients.Add(++mnLastCookie, oClient);
			return mnLastCookie;
		}

		public void Unadvise(int nCookie)
		{
			mClients.Remove(nCookie);
		}

		public void Initialize(string sServer, string sUser, string sPassword, short nTimeout)
		{
			var oServer = new HistoryServer();
			enuErrorCode nErrCode = oServer.Logon(sUser, sPassword);
			foreach (IOTRealTimeClient oClient in Clients())
				oClient.OnLogon(nErrCode);
			if (nErrCode != enuErrorCode.enuSuccess)
				return;
			moServer = oServer;
			foreach (IOTRealTimeClient oClient in Clients())
				oClient.OnConnect();
		}

		public void Terminate()
		{
			if (moServer == null)
				return;
			moServer = null;
			mSymbols.Clear();
			foreach (IOTRealTimeClient oClient in Clients())
				oClient.OnDisconnect(enuErrorCode.enuSuccess);
		}

		/// <returns>the symbol's handle; 0 when not connected</returns>
		public int OpenSymbol(string sSymbol, string sCountry, string sExchange, enuSymbolType nSymbolType, bool bRealTime)
		{
			if (moServer == null)
				return 0;
			mSymbols.Add(++mnLastHandle, new Symbol(mnLastHandle, Key(sCountry, sExchange, sSymbol), sSymbol, sSymbol, sSymbol, sCountry, sExchange, nSymbolType));
			return mnLastHandle;
		}

		public int OpenContinuousContractSymbol(string sSymbol, string sCountry, string sExchange, string sTradingMonths, string sContractExpirationRule,
		                                        string sRolloverRule, string sFirstNoticeRule)
		{
			if (moServer == null)
				return 0;
			mSymbols.Add(++mnLastHandle, new ContinuousContract(mnLastHandle, Key(sCountry, sExchange, sSymbol), sSymbol, sSymbol, sCountry, sExchange,
				enuSymbolType.enuSymbolTypeFuture, sTradingMonths, sContractExpirationRule, sRolloverRule, sFirstNoticeRule));
			return mnLastHandle;
		}

		public void CloseSymbol(int nHandle)
		{
			mSymbols.Remove(nHandle);
		}

		/// <returns>false when the handle is not open or the server not connected</returns>
		public bool RequestData(int nHandle, DateTime dStartDate, DateTime dEndDate, int nNumPrices, enuPeriodicity nPeriodicity, short nCompression,
		                        int nPriceType, bool bKeepCache)
		{
			Symbol oSymbol;
			if (moServer == null || !mSymbols.TryGetValue(nHandle, out oSymbol))
				return false;
			var oRequest = new DataRequest(nPeriodicity, nCompression, dStartDate, dEndDate, nNumPrices);
			var oContinuous = oSymbol as ContinuousContract;
			if (oContinuous == null)
			{
				moServer.RequestHistory(oSymbol.VendorSymbolId, oRequest, oSymbol);
				foreach (IOTRealTimeClient oClient in Clients())
				{
					if (oRequest.HasHistory(oSymbol.VendorSymbolId))
						oRequest.NotifyHistory(oClient, nHandle, oRequest.History(oSymbol.VendorSymbolId));
					else
						oClient.OnSymbolError(nHandle, oRequest.ErrorCode);
				}
				return true;
			}

			List<FutureContractInfo> oContracts = Contracts(oContinuous, dStartDate, dEndDate);
			oContinuous.SetRequestInfo(nPeriodicity, nCompression, oContracts, dStartDate, dEndDate);
			oContinuous.AddDataRequest(oRequest);
			// A contract the vendor has no file for leaves its stretch empty; with none at all the
			// symbol fails.
			bool bAny = false;
			foreach (FutureContractInfo oContract in oContracts)
			{
				moServer.RequestHistory(oContract.VendorSymbolId, oRequest, oContinuous);
				bAny |= oRequest.HasHistory(oContract.VendorSymbolId);
			}
			foreach (IOTRealTimeClient oClient in Clients())
			{
				if (bAny)
					oContinuous.NotifyHistory(oClient, oRequest);
				else
					oContinuous.NotifyHistoryError(oClient, oRequest);
			}
			return true;
		}

		private List<IOTRealTimeClient> Clients()
		{
			return new List<IOTRealTimeClient>(mClients.Values);
		}

		private static string Key(string sCountry, string sExchange, string sSymbol)
		{
			return sCountry + ";" + sExchange + ";" + sSymbol;
		}

		/// <summary>
		/// The contracts in order of their roll dates, from the first one still standing on dStartDate
		/// to the first one standing on dEndDate.
		/// </summary>
		private static List<FutureContractInfo> Contracts(ContinuousContract oSymbol, DateTime dStartDate, DateTime dEndDate)
		{
			var oContracts = new List<FutureContractInfo>();
			string sMonths = (oSymbol.TradingMonths ?? "").ToUpperInvariant();
			for (var dMonth = new DateTime(dStartDate.Year, dStartDate.Month, 1); dMonth <= dEndDate.AddYears(2); dMonth = dMonth.AddMonths(1))
			{
				char cCode = MONTH_CODES[dMonth.Month - 1];
				if (sMonths.IndexOf(cCode) < 0)
					continue;
				DateTime dExpiration = RuleDay(oSymbol.ContractExpirationRule, dMonth);
				DateTime dLastDay = dExpiration;
				if (!string.IsNullOrEmpty(oSymbol.ContractFirstNoticeRule))
				{
					DateTime dFirstNotice = RuleDay(oSymbol.ContractFirstNoticeRule, dMonth.AddMonths(-1));
					if (dFirstNotice < dLastDay)
						dLastDay = dFirstNotice;
				}
				DateTime dRoll = dLastDay.AddDays(-RuleNumber(oSymbol.ContractRolloverRule));
				if (dRoll < dStartDate.Date)
					continue;
				oContracts.Add(new FutureContractInfo(oSymbol.VendorRootId + cCode + (dMonth.Year % 100).ToString("00"), dExpiration, dRoll));
				if (dRoll >= dEndDate.Date)
					break;
			}
			return oContracts;
		}

		private static DateTime RuleDay(string sRule, DateTime dMonth)
		{
			int nDay = RuleNumber(sRule);
			int nDays = DateTime.DaysInMonth(dMonth.Year, dMonth.Month);
			return nDay > 0 ? dMonth.AddDays(Math.Min(nDay, nDays) - 1) : dMonth.AddDays(nDays - 1 + nDay);
		}

		private static int RuleNumber(string sRule)
		{
			int n;
			return int.TryParse(sRule, out n) ? n : 0;
		}
	}

	/// <summary>The feed's log, in the program's error log.</summary>
	public static class RTUtils
	{
		public static void Log(string sFormat, params object[] aoArgs)
		{
			DrasaDex.modOTError.Log(sFormat, aoArgs);
		}
	}
}
