// Stand-in for the data vendor's history server (an outside service): end-of-day bars read from the
// vendor data files <folder>\<vendor symbol>.csv, one bar a line "date,open,high,low,close,volume[,open
// interest]" (ISO date; a first line that is not a bar is skipped). The folder is the app setting
// NanexxDataFolder (relative to the program's folder; default VendorData). Own code.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using DrasaDex;

namespace OTVendorUtils2016
{
	public class HistoryServer
	{
		public HistoryServer()
		{
			string sFolder = ConfigurationManager.AppSettings["NanexxDataFolder"];
			if (string.IsNullOrEmpty(sFolder))
				sFolder = "VendorData";
			DataFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sFolder.Replace('\\', Path.DirectorySeparatorChar));
		}

		public string DataFolder { get; }

		/// <summary>The server is there when its data folder is; any account may log on.</summary>
		public enuErrorCode Logon(string sUser, string sPassword)
		{
			return Directory.Exists(DataFolder) ? enuErrorCode.enuSuccess : enuErrorCode.enuErrorServerNotAvailable;
		}

		/// <summary>Answers the daily bars of the request's date range through the subscriber.</summary>
		public void RequestHistory(string sVendorSymbolId, DataRequest oRequest, IHistorySubscriber oSubscriber)
		{
			string sFile = Path.Combine(DataFolder, sVendorSymbolId + ".csv");
			if (oRequest.Periodicity != enuPeriodicity.enuPeriodDaily)
			{
				oSubscriber.OnHistoryError(oRequest, sVendorSymbolId, enuErrorCode.enuErrorNotSupported);
				return;
			}
			if (!File.Exists(sFile))
			{
				oSubscriber.OnHistoryError(oRequest, sVendorSymbolId, enuErrorCode.enuErrorInvalidSymbol);
				return;
			}
			var oBars = new List<Bar>();
			foreach (string sLine in File.ReadAllLines(sFile))
			{
				string[] asField = sLine.Split(',');
				DateTime dDate;
				if (asField.Length < 6 || !DateTime.TryParse(asField[0], CultureInfo.InvariantCulture, DateTimeStyles.None, out dDate))
					continue;
				if (dDate.Date < oRequest.StartDate.Date || dDate.Date > oRequest.EndDate.Date)
					continue;
				oBars.Add(new Bar
				{
					Date = dDate, Open = Value(asField[1]), High = Value(asField[2]), Low = Value(asField[3]), Close = Value(asField[4]),
					Volume = Value(asField[5]), OpenInt = asField.Length > 6 ? Value(asField[6]) : 0
				});
			}
			oBars.Sort((a, b) => a.Date.CompareTo(b.Date));
			oSubscriber.OnHistory(oRequest, sVendorSymbolId, oBars);
		}

		private static float Value(string s)
		{
			return float.Parse(s, CultureInfo.InvariantCulture);
		}
	}
}
