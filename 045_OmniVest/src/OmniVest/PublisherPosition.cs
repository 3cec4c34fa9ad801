using System;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.Serialization;
using System.ServiceModel;


namespace OmniVest
{
	/// <summary>
	/// position for publishing algorithm
	/// add trade plan name to position, 
	/// </summary>
	[DataContract]
	public class PublisherPosition : Position, IComparable
	{
		#region Constructors

		/// <summary>
		/// constructor with data row returned from ws sps
		/// </summary>
		/// <param name="positionRow"></param>
		public PublisherPosition(DataRow positionRow )
			: base("", positionRow)
		{
			// The column must exist in the row; Field<string> returns null when the column holds
			// DBNull.
			TradePlanName =  positionRow.Field<string>("TradePlanName");
		}
        /// <summary>
        /// constructor with basics
        /// </summary>
        /// <param name="strategyId"></param>
        /// <param name="strategyName"></param>
        /// <param name="tradePlanName"></param>
        /// <param name="symbol"></param>
		public PublisherPosition(int strategyId, string strategyName, string tradePlanName, TELDAREL.SymbolInfo symbol)
			: base(strategyId, strategyName, symbol)
		{
			TradePlanName = tradePlanName;
		}

		/// <summary>
		/// constructor with strategy name, trade plan name, and row
		/// </summary>
		/// <param name="strategyName"></param>
		/// <param name="tradePlanName"></param>
		/// <param name="positionRow"></param>
		public PublisherPosition( string strategyName, string tradePlanName, DataRow positionRow )
			: base(strategyName, positionRow)
		{
			TradePlanName = tradePlanName;
		}

		#endregion Constructors
		#region Properties

		/// <summary>
		/// TradePlan Name
		/// </summary>
		[DataMember]
		public string TradePlanName;

		#endregion Properties

		#region Functions

		/// <summary>
		/// display very short description of position
		/// </summary>
		/// <returns></returns>
		public string VeryShortDescription()
		{
			// Semicolon-separated, in the order strategy id, trade plan, symbol, entry date,
			// quantity; a null Symbol throws here.
			return string.Format("{0};{1};{2};{3};{4}", StrategyId, TradePlanName, Symbol.Symbol.ToString(), EntryDate, Quantity);
		}

		/// <summary>
		/// display short description of position
		/// </summary>
		/// <returns></returns>
		public string ShortDescription()
		{
			// The StrategyName label carries TradePlanName, not the strategy name.
			return string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},ExitDate{4},Quantity={5}", StrategyId, TradePlanName, Symbol.Symbol.ToString(), EntryDate, ExitDate, Quantity);
		}

		/// <summary>
		/// compare two PublisherPositions, to see if they're the same
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public int CompareTo(object obj )
		{
			int nResult = 0;

			// Base fields decide the order first; the trade plan name only breaks ties between
			// otherwise equal positions.
			if( (nResult = base.CompareTo(obj)) != 0 )
				return nResult;

			// A direct cast, so a non-PublisherPosition argument throws InvalidCastException once
			// the base comparison returns zero.
			PublisherPosition other = (PublisherPosition)obj;

			// Case-insensitive, so plan names differing only in letter case compare equal; null
			// sorts before any non-null name.
			if( (nResult = string.Compare(TradePlanName, other.TradePlanName, true)) != 0 )
				return nResult;
			return 0;
		}
		/// <summary>
		/// compare two PublisherPositions, to see if same ids etc. compares only basic info, not outputs
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public int CompareTo_BasicInfo(object obj )
		{
			int nResult = 0;

			// Same ordering rule as CompareTo, but built on the base basic-info comparison instead
			// of the full one.
			if( (nResult = base.CompareTo_BasicInfo(obj)) != 0 )
				return nResult;

			PublisherPosition other = (PublisherPosition)obj;

			if( (nResult = string.Compare(TradePlanName, other.TradePlanName, true)) != 0 )
				return nResult;
			return 0;
		}
		#endregion Functions
	}
}
