/*
 * Numeric codes for market data fields and for the value types of scan data; enuFieldId is stored
 * as a short.
 */
using System;

namespace TELDAREL
{
	/// <summary>
	/// TELDAREL FieldId Enum
	/// </summary>
	public enum enuFieldId : short
	{
		enuAsk = 1,
		enuBid = 4,
		enuChange = 15,
		enuChangePct = 16,
		enuClose = 17,
		enuHigh = 34,
		enuLast = 35,
		enuLow = 36,
		enuName = 42,
		enuOpen = 46,
		enuPrevClose = 75,
		enuSymbol = 97,
		enuTradeTime = 98,
		enuVolume = 99,
		/// <summary>
		/// Pattern fields come in blocks of four (name, direction, strength, date) per timeframe,
		/// numbered in a row: 1M uses 100 to 103, 5M 104 to 107, and so on up to Daily at 120 to
		/// 123.
		/// </summary>
		enuPatName1M = 100,
		enuPatDir1M = 101,
		enuPatStr1M = 102,
		enuPatDate1M = 103,

		enuPatName5M = 104,
		enuPatDir5M = 105,
		enuPatStr5M = 106,
		enuPatDate5M = 107,

		enuPatName15M = 108,
		enuPatDir15M = 109,
		enuPatStr15M = 110,
		enuPatDate15M = 111,

		enuPatName30M = 112,
		enuPatDir30M = 113,
		enuPatStr30M = 114,
		enuPatDate30M = 115,

		enuPatName60M = 116,
		enuPatDir60M = 117,
		enuPatStr60M = 118,
		enuPatDate60M = 119,

		enuPatNameDaily = 120,
		enuPatDirDaily = 121,
		enuPatStrDaily = 122,
		enuPatDateDaily = 123,
		enuTodayChangePct = 124

	}
	/// <summary>
	/// TELDAREL ScanDataType
	/// </summary>
	public enum enuScanDataType
	{
		/// <summary>
		/// Unknown is -1, so it never collides with the real types, which run from 1 to 11.
		/// </summary>
		Unknown = -1,
		Bit = 1,
		Byte = 2,
		Boolean = 3,
		Int16 = 4,
		Int32 = 5,
		Int64 = 6,
		Float = 7,
		Double = 8,
		Decimal = 9,
		String = 10,
		DateTime = 11,
	}
}
