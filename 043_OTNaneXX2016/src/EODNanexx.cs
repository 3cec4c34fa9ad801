/*
 * Wraps an RTNanexx object behind the download and process interfaces, registering itself as the
 * callback client so RTNanexx events land in its own methods. Calls are blocking and take one
 * request at a time. GetHistory or GetContinouscontractHistory opens a symbol, and
 * GetHistoryInternal asks for daily bars, then pumps Windows messages until a callback clears
 * mbProcessIsPending, Cancel is called or the timeout passes. The callbacks share the process
 * flags, status text, result and history arrays with the waiting call. Initialize must set the
 * credentials and timeout before Connect. Connect only starts the connection, and OnConnect,
 * OnLogon or OnError later report how it went.
 */
using System;
using OTUtility2016;
using System.Runtime.InteropServices;
using DrasaDex;
namespace OTNaneXX2016
{
	[ProgId("OTNaneXX2016.EODNanexx"), Guid("99E8FB39-325D-4455-B6F9-167107204E11")]
	public class EODNanexx : DrasaDex.IOTDownload , DrasaDex.IOTProcessV2, DrasaDex.IOTRealTimeClient
	{
		/// <summary>
		/// Wait limit in seconds for GetHistoryInternal. Until Initialize runs it stays 0, and the
		/// wait loop then times out as soon as any time has passed.
		/// </summary>
		private short mnTimeout = 0;
		private int mnRetries = 0;
		private int mnLoginRetries = 0;
	
		private DrasaDex.IOTRealTimeClient moRTClient = null;
		private bool mbConnected = false;

		private string msUser = "";
		private string msPassword = "";

		/// <summary>
		/// Process state shared between the blocking calls and the callbacks. A callback sets the
		/// result and status, then clears mbProcessIsPending to end the wait.
		/// </summary>
		private object moProcessResult;
		private bool mbProcessIsPending = false;
		private string msProcessStatus = "";
		private bool mbProcessCanceled = false;

		private string msSymbol;

		private RTNanexx moRTObject;

		// Advise cookie returned by RTNanexx.Advise() method.
		private int mnAdviseCookie;

		// History OnDataChange.
		private short mnNumRecs = 0;
		/// <summary>
		/// Filled by OnDataChange and handed back by GetHistoryInternal. These keep the last
		/// history received until the next OnDataChange replaces them.
		/// </summary>
		private DateTime[] madArrDate = null;
		private float[] mafArrOpen = null;
		private float[] mafArrHigh = null;
		private float[] mafArrLow = null;
		private float[] mafArrClose = null;
		private float[] mafArrVolume = null;
		private float[] mafArrOpenInt = null;

		/// <summary>
		/// If creating RTNanexx throws, the error is only logged, and moRTObject stays null for
		/// every later call.
		/// </summary>
		public EODNanexx()
		{
			try
			{
				// Create the RT object.
				moRTObject = new RTNanexx();

				// Set Client pointer to point to itself, since this class implements IOTRealTimeClient.
				moRTClient = this;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public EODNanexx(ITradePeriodMgr oTradePeriodMgr)
		{
			try
			{
				// Create the RT object.
				moRTObject = new RTNanexx(oTradePeriodMgr);

				// Set Client pointer to point to itself, since this class implements IOTRealTimeClient.
				moRTClient = this;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		/// <summary>
		/// Runs on the finalizer thread. Any exception from Terminate or Unadvise is logged inside
		/// Disconnect.
		/// </summary>
		~EODNanexx()
		{
			Disconnect();
		}

		#region IOTDownload Members

		public bool Connected
		{
			get { return mbConnected; }
		}

		public bool QuotesSeperate
		{
			get { return false; }
		}

		public string VendorName
		{
			get { return "NirvanaRT"; }
		}

		/// <summary>
		/// Returns true once Advise and Initialize have been called without throwing. The
		/// connection itself is confirmed later by OnConnect setting mbConnected, so callers poll
		/// ProcessIsPending and then read ProcessResult.
		/// </summary>
		public bool Connect()
		{
			try
			{
				ResetProcessStatus();

				mbProcessIsPending = true;

				// Tell RTNanexx object to use RTClient as a callback.
				mnAdviseCookie = moRTObject.Advise(ref moRTClient, -1);

				// Connect.
				moRTObject.Initialize("", msUser, msPassword, mnTimeout);

				return true;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
				return false;
			}
		}

		public void Disconnect()
		{
			try
			{
				moRTObject.Terminate();

				moRTObject.Unadvise(mnAdviseCookie);
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public bool GetHistory(string sOTSymbol, string sOTExchange, enuSymbolType nSymbolType, DateTime dStartDate, DateTime dEndDate, ref short nNumRecs, ref DateTime[] adArrDate,
		                       ref float[] afArrOpen, ref float[] afArrHigh, ref float[] afArrLow, ref float[] afArrClose, ref float[] afArrVolume, ref float[] afArrOpenInt)
		{
			try
			{
				ResetProcessStatus();

				msSymbol = sOTSymbol;

				// Tell RTNanexx to open the symbol.
				int lSymbolHandle = moRTObject.OpenSymbol(sOTSymbol, "US", sOTExchange, nSymbolType, false);
				// A handle of 0 means the symbol could not be opened. No request is made and
				// nothing needs closing.
				if (lSymbolHandle == 0)
					return false;

				return GetHistoryInternal(lSymbolHandle, dStartDate, dEndDate, ref nNumRecs, ref adArrDate, ref afArrOpen,
				                          ref afArrHigh, ref afArrLow, ref afArrClose, ref afArrVolume, ref afArrOpenInt);
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
				return false;
			}
		}

		public bool GetContinouscontractHistory(string sSymbol, string sCountry, string sExchange, string sTradingMonths,
									  string sContractExpirationRule, string sRolloverRule, string sFirstNoticeRule, DateTime dStartDate, DateTime dEndDate, ref short nNumRecs, ref DateTime[] adArrDate,                       
									  ref float[] afArrOpen, ref float[] afArrHigh, ref float[] afArrLow, ref float[] afArrClose, ref float[] afArrVolume, ref float[] afArrOpenInt)
		{
			try
			{
				ResetProcessStatus();

				msSymbol = sSymbol;

				// Tell RTNanexx to open the symbol.
				int lSymbolHandle = moRTObject.OpenContinuousContractSymbol(sSymbol, sCountry, sExchange, sTradingMonths, sContractExpirationRule, sRolloverRule, sFirstNoticeRule);
				if (lSymbolHandle == 0)
					return false;

				return GetHistoryInternal(lSymbolHandle, dStartDate, dEndDate, ref nNumRecs, ref adArrDate, ref afArrOpen,
										  ref afArrHigh, ref afArrLow, ref afArrClose, ref afArrVolume, ref afArrOpenInt);
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
				return false;
			}
		}

		public bool GetQuote(short nNumSymbols, ref string[] asArrOTSymbol, ref string[] asArrOTExchange, ref enuSymbolType[] anArrOTSymbolType, DateTime dQuoteDate, ref bool[] abArrSuccess, ref float[] afArrOpen,
																  ref float[] afArrHigh, ref float[] afArrLow, ref float[] afArrClose, ref float[] afArrVolume, ref float[] afArrOpenInt)
		{
			try
			{				
					// Quotes are never fetched here, so every call reports failure and leaves the
					// output arrays untouched.
					return false;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
				return false;
			}
		}

		public void Initialize(string sUser, string sPassword, short nTimeOut, short nReTries, short nLoginRetries)
		{
			try
			{
				msUser = sUser;
				msPassword = sPassword;
				mnTimeout = nTimeOut;
				// A timeout of 0 becomes 15 seconds. Any other value, including a negative one, is
				// kept as given.
				if (mnTimeout == 0)
					mnTimeout = 15;
				mnRetries = nReTries;
				mnLoginRetries = nLoginRetries;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public string VendorSymbol(string sOTSymbol, string sOTExchange, enuSymbolType nSymbolType)
		{
			try
			{
				 // Vendor symbols are the same as the symbols passed in.
				 return sOTSymbol;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
				return "";
			}
		}

		public bool HistoryOnlyMode
		{
			get { return moRTObject.HistoryOnlyMode; }
			set { moRTObject.HistoryOnlyMode = value; }
		}

		#endregion

		#region IOTProcessV2 Members

		public short PercentDone
		{
			get { return 0; }
		}

		public object ProcessResult
		{
			get { return moProcessResult; }
		}

		public string StatusMessage
		{
			get { return msProcessStatus; }
		}

		/// <summary>
		/// Sets the flag that the wait loop in GetHistoryInternal checks. ResetProcessStatus clears
		/// it at the start of each history call, so a Cancel only affects a call already waiting.
		/// </summary>
		public void Cancel()
		{
			try
			{
				// Set request flag. The request should be terminated.
				mbProcessCanceled = true;

				msProcessStatus = "";
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public bool ProcessIsPending()
		{
			try
			{
				return mbProcessIsPending;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
				return false;
			}
		}

		#endregion

		#region IOTRealTimeClient Callbacks

		/// <summary>
		/// Ends a pending Connect with success and sets the Connected state.
		/// </summary>
		public void OnConnect()
		{
			try
			{
				mbProcessIsPending = false;
				mbConnected = true;
				msProcessStatus = "Connected";
				moProcessResult = true;

				RTUtils.Log("OnConnect");
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		/// <summary>
		/// Delivers history for the requested handle. The handle, periodicity, compression and
		/// end-of-data flag are not checked, so whatever this callback delivers last is what the
		/// waiting call returns.
		/// </summary>
		public void OnDataChange(int lSymbolHandle, enuPeriodicity nPeriodicity, short nCompression, int nNumRecs,
										  Double[] adArrDateTime, float[] afOpen, float[] afHigh, float[] afLow, float[] afClose, float[] afVolume, float[] afOpenInt,
										  bool bEndOfData, bool bCorrection)
		{
			try
			{
				RTUtils.Log("OnDataChange: Handle={0}, NumRecs={1}", lSymbolHandle, nNumRecs);

				// analyze input params - store results.
				mnNumRecs = (short)nNumRecs;

				// create the array of DateTime, and convert Double to DateTime.
				madArrDate = new DateTime[mnNumRecs];
				// mnNumRecs is nNumRecs cut to a short, so 40000 becomes -25536. The allocation
				// above then throws, the catch logs the error and mbProcessIsPending stays true,
				// and the wait ends on timeout.
				for (int i = 0; i < mnNumRecs; i++)
					madArrDate[i] = DateTime.FromOADate((adArrDateTime[i]));

				// Price arrays are kept as references to the arrays RTNanexx passed in, not
				// copies.
				mafArrOpen = afOpen;
				mafArrHigh = afHigh;
				mafArrLow = afLow;
				mafArrClose = afClose;
				mafArrVolume = afVolume;
				mafArrOpenInt = afOpenInt;

				// Clearing the flag releases the wait loop, and a true result lets
				// GetHistoryInternal hand back the arrays.
				mbProcessIsPending = false;
				moProcessResult = true;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		/// <summary>
		/// Ends any pending wait with a failed result and clears Connected.
		/// </summary>
		public void OnDisconnect(enuErrorCode nErrCode)
		{
			try
			{
				RTUtils.Log("OnDisconnect");

				mbProcessIsPending = false;
				mbConnected = false;
				msProcessStatus = "Disconnected";
				moProcessResult = false;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		/// <summary>
		/// Ends the wait with a failed result and puts the error description in the status text.
		/// </summary>
		public void OnError(enuErrorCode nErrCode, string sErrDesc, string sSource)
		{
			try
			{
				RTUtils.Log("OnError");

				mbProcessIsPending = false;
				msProcessStatus = sErrDesc;
				moProcessResult = false;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public void OnFieldChange(int lSymbolHandle, short nNumFields, enuField[] anArrFields,	object[] aoArrvalues, bool bCorrection)
		{
			try
			{
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public void OnLogon(enuErrorCode nErrCode)
		{
			try
			{
				RTUtils.Log("OnLogon");

				// On success the process stays pending, so a wait continues until a later callback
				// such as OnConnect clears it. On failure the pending state ends at once with a
				// false result.
				mbProcessIsPending = (nErrCode == enuErrorCode.enuSuccess);
				moProcessResult = (nErrCode == enuErrorCode.enuSuccess);
				if (nErrCode == enuErrorCode.enuSuccess)
				{
					msProcessStatus = "Logon succeded";
				}
				else
				{
					msProcessStatus = "Logon failed";
				}
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public void OnStatusMessage(string sMessage)
		{
			try
			{
			    RTUtils.Log("OnStatusMessage: {0}", sMessage);
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public void OnSymbolError(int lSymbolHandle, enuErrorCode nErrCode)
		{
			try
			{
				RTUtils.Log("OnSymbolError: Handle={0}", lSymbolHandle);

				mbProcessIsPending = false;
				// Substring(8) drops the first eight characters of the enum name, so
				// enuErrorInvalidSymbol gives "InvalidSymbol". Only the last branch's format
				// string uses that text. An enum name shorter than eight characters throws, and
				// the catch logs it.
				if (nErrCode == enuErrorCode.enuErrorInvalidSymbol)	// NANO_SYMBOL_NOT_FOUND
					msProcessStatus = string.Format("{0}: Invalid symbol.", msSymbol, nErrCode.ToString().Substring(8));
				else
					if (nErrCode == enuErrorCode.enuErrorNotEntitled)
						msProcessStatus = string.Format("{0}: Not entited.", msSymbol, nErrCode.ToString().Substring(8));
					else
						msProcessStatus = string.Format("{0}: Errors occured ({1}).", msSymbol, nErrCode.ToString().Substring(8));
				// Any symbol error other than enuSuccess makes the waiting history call return
				// false.
				moProcessResult = (nErrCode == enuErrorCode.enuSuccess);
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public void OnTimeSinceLastUpdate(int lNumSeconds)
		{
			try
			{
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public void OnUserMessage(string sMessage)
		{
			try
			{
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		public void OnServerCorrection(string sCountry, string sExchange, enuSymbolType nSymbolType, string sSymbol,
												  enuPeriodicity nPeriodicity, short nCompression)
		{
			try
			{
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
			}
		}

		#endregion

		#region Internal Operations

		/// <summary>
		/// Puts all process state back to idle with a false result before each new request, so
		/// leftover flags from an earlier request do not affect it.
		/// </summary>
		private void ResetProcessStatus()
		{
			mbProcessIsPending = false;
			mbProcessCanceled = false;
			msProcessStatus = "";
			moProcessResult = false;
		}

		/// <summary>
		/// Requests daily bars with compression 1 for an open handle and blocks until a callback
		/// answers. It always closes the handle, even on failure, timeout or cancel. On success the
		/// stored arrays are copied into the ref parameters; on any failure those parameters are
		/// left as they were.
		/// </summary>
		public bool GetHistoryInternal(int nHandle, DateTime dStartDate, DateTime dEndDate, ref short nNumRecs, ref DateTime[] adArrDate,
									   ref float[] afArrOpen, ref float[] afArrHigh, ref float[] afArrLow, ref float[] afArrClose, 
									   ref float[] afArrVolume, ref float[] afArrOpenInt)
		{
			try
			{
				// The timeout is measured from here, so it includes the time spent inside
				// RequestData.
				var dStart = DateTime.Now;

				// Wait for OnDataChange() to be called.
				try
				{
					mbProcessIsPending = true;

					// Ask RTNanexx to retrieve the history.
					// -1 NumberOfPrices
					// enuPeriodicity_DAILY	Periodicity
					// 1	Compression
					// 1	priceType
					// False	KeepCache
					if (!moRTObject.RequestData(nHandle, dStartDate, dEndDate, -1, enuPeriodicity.enuPeriodDaily, 1, 1, false))
					{
						return false;
					}
					// Waits until a callback clears mbProcessIsPending or Cancel sets
					// mbProcessCanceled. This relies on the callbacks arriving on this thread
					// while messages are pumped.
					while (mbProcessIsPending && !mbProcessCanceled)
					{
						// The limit in ticks is mnTimeout seconds times TicksPerSecond. For
						// example, 15 seconds gives 150,000,000 ticks, and the loop gives up once
						// more time than that has passed.
						if (DateTime.Now.Subtract(dStart).Ticks > mnTimeout * TimeSpan.TicksPerSecond)
						{
							mbProcessIsPending = false;
							msProcessStatus = "Timeout";
							return false;
						}
						// Pumps the message queue so the RTNanexx callbacks can run while this
						// thread waits.
						System.Windows.Forms.Application.DoEvents();
					}
				}
				finally
				{
					// Tell RTNanexx to close the symbol.
					moRTObject.CloseSymbol(nHandle);
				}

				// A cancel clears the status text and returns false without handing back any
				// stored arrays.
				if (mbProcessCanceled)
				{
					msProcessStatus = "";
					return false;
				}

				// A false result from OnError, OnSymbolError, OnDisconnect or a failed logon ends
				// the call here without returning any arrays.
				if (!mbProcessCanceled && !(bool)moProcessResult)
					return false;
				// The callers receive the very arrays that OnDataChange stored, not copies.
				nNumRecs = mnNumRecs;
				adArrDate = madArrDate;
				afArrOpen = mafArrOpen;
				afArrHigh = mafArrHigh;
				afArrLow = mafArrLow;
				afArrClose = mafArrClose;
				afArrVolume = mafArrVolume;
				afArrOpenInt = mafArrOpenInt;
				return true;
			}
			catch (System.Exception e)
			{
				DrasaDex.modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
				return false;
			}
		}
		#endregion
	}
	
}
