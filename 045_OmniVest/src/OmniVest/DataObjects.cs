/*
 * Holds one trading position as a serializable record. It can be built empty, from a strategy and
 * symbol, or from a DataTable row, and can then be copied, keyed, described, written as CSV and
 * ordered. Position adds a strategy name and descriptions that include it. Key and ConstructId
 * build two different semicolon-delimited identifiers. CompareTo compares the symbol, strategy,
 * dates and most numeric fields in a fixed order, while CompareTo_BasicInfo compares a subset and
 * rounds prices and realized P/L to four decimals first.
 */
using System;
using System.CodeDom;
using System.Linq;
using System.Runtime.Serialization;
using SysNet = System.Collections.Generic;
using TELDAREL;
using System.Data;
using DrasaDex;

namespace OmniVest
{
    #region Position
    [DataContract]
    public class PositionInfo : IComparable
    {
        /// <summary>
        /// Symbol stays null here, so it must be set before calling Key, the description methods,
        /// ToString, ToCSV or either comparison, because each of them dereferences it.
        /// </summary>
        public PositionInfo()
        {
            Id = string.Empty;
        }

        /// <summary>
        /// AccountId, PortfolioId, dates, prices and quantities keep their default zero values
        /// until they are assigned.
        /// </summary>
        public PositionInfo(Int32 strategyId, SymbolInfo symbol)
        {
            Symbol = symbol;
            StrategyId = strategyId;
            Id = string.Empty;
        }
        /// <summary>
        /// Constructor from a row of a datatable
        /// </summary>
        /// <param name="position"></param>
        public PositionInfo(DataRow position)
        {
            // The row must contain every column used below with exactly these types, because
            // Field<T> throws on a type mismatch and on DBNull for a value type. The Type column
            // is read as a byte and cast to enuSymbolType, and the symbol's third argument is
            // always an empty string.
            Symbol = new SymbolInfo(position.Field<string>("Symbol"), position.Field<string>("Country"), "", (enuSymbolType)position.Field<byte>("Type"));

            StrategyId = position.Field<System.Int32>("StrategyId");
            EntryDate = position.Field<System.DateTime>("EntryDate");
            Id = position.Field<string>("Id");
            EntryPrice = position.Field<System.Decimal>("EntryPrice");
            Quantity = position.Field<Int32>("Quantity");
            QuantityPerc = position.Field<System.Double>("QuantityPerc");
            CloseableQuantity = position.Field<Int32>("CloseableQuantity");
            CloseableQuantityPerc = position.Field<System.Double>("CloseableQuantityPerc");
            // ExitDate is read as a non-nullable DateTime, so a row holding DBNull in that column
            // throws instead of yielding a default date.
            ExitDate = position.Field<System.DateTime>("ExitDate");
            ExitPrice = position.Field<System.Decimal>("ExitPrice");
            LastPrice = position.Field<System.Decimal>("LastPrice");
            CurrentPL = position.Field<System.Decimal>("CurrentPL");
            CurrentPLPerc = position.Field<double>("CurrentPLPerc");
            RealizedPL = position.Field<System.Decimal>("RealizedPL");
            RealizedPLPerc = position.Field<double>("RealizedPLPerc");
            Equity = position.Field<System.Decimal>("Equity");
            // AccountId, PortfolioId and LastExecutionPrice are not read from the row and stay
            // zero.
            FundingStyle = position.Field<System.Byte>("FundingStyle");
        }

        /// <summary>
        /// Copies every property declared on PositionInfo into an existing instance. A Position
        /// target keeps its own StrategyName, because that field is not copied.
        /// </summary>
        public void CopyTo(PositionInfo positionTo)
        {
            positionTo.Symbol = Symbol;
            positionTo.StrategyId = StrategyId;
            positionTo.AccountId = AccountId;
            positionTo.PortfolioId = PortfolioId;
            positionTo.EntryDate = EntryDate;
            positionTo.Id = Id;
            positionTo.EntryPrice = EntryPrice;
            positionTo.Quantity = Quantity;
            positionTo.QuantityPerc = QuantityPerc;
            positionTo.CloseableQuantity = CloseableQuantity;
            positionTo.CloseableQuantityPerc = CloseableQuantityPerc;
            positionTo.ExitDate = ExitDate;
            positionTo.ExitPrice = ExitPrice;
            positionTo.LastPrice = LastPrice;
            positionTo.CurrentPL = CurrentPL;
            positionTo.CurrentPLPerc = CurrentPLPerc;
            positionTo.RealizedPL = RealizedPL;
            positionTo.RealizedPLPerc = RealizedPLPerc;
            positionTo.Equity = Equity;
            positionTo.FundingStyle = FundingStyle;
            positionTo.LastExecutionPrice = LastExecutionPrice;
        }

        public String Key
        {
            get
            {
                // EntryDate is formatted only to whole seconds, so two positions with the same
                // symbol and strategy that opened within the same second share a key. The format
                // also differs from the Id that ConstructId builds.
                return Symbol.Key + ";" + EntryDate.ToString("yyyyMMddHHmmss") + ";" + StrategyId.ToString("0");
            }
        }

        [DataMember]
        public SymbolInfo Symbol { get; set; }

        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public int StrategyId { get; set; }

        [DataMember]
        public int AccountId { get; set; }

        [DataMember]
        public int PortfolioId { get; set; }

        [DataMember]
        public DateTime EntryDate { get; set; }
        [DataMember]
        public decimal EntryPrice { get; set; }

        [DataMember]
        public DateTime ExitDate { get; set; }
        [DataMember]
        public decimal ExitPrice { get; set; }

        [DataMember]
        public Int32 Quantity { get; set; }

        [DataMember]
        public double QuantityPerc { get; set; }

        [DataMember]
        public Int32 CloseableQuantity { get; set; }

        [DataMember]
        public double CloseableQuantityPerc { get; set; }

        [DataMember]
        public decimal LastExecutionPrice { get; set; }

        [DataMember]
        public decimal LastPrice { get; set; }

        /// <summary>
        /// CurrentPL is the open P/L if no units are closed and gross P/L for any closed units
        /// </summary>
        [DataMember]
        public decimal CurrentPL { get; set; }

        [DataMember]
        public double CurrentPLPerc { get; set; }

        [DataMember]
        public decimal RealizedPL { get; set; }

        [DataMember]
        public double RealizedPLPerc { get; set; }

        [DataMember]
        public decimal Equity { get; set; }

        [DataMember]
        public byte FundingStyle { get; set; }

        public string VeryShortDescription()
        {
            return string.Format("{0};{1};{2};{3}", StrategyId, Symbol.Symbol.ToString(), EntryDate, Quantity);
        }

        public string ShortDescription()
        {
            return string.Format("StrategyId={0},Symbol={1},EntryDate={2},ExitDate{3},Quantity={4}", StrategyId, Symbol.Symbol, EntryDate, ExitDate, Quantity);
        }

        public string ShortDescription(string strategyName)
        {
            return string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},ExitDate{4},Quantity={5}", StrategyId, strategyName, Symbol.Symbol, EntryDate, ExitDate, Quantity);
        }

        /// <summary>
        /// Id, CurrentPLPerc, RealizedPLPerc, AccountId and PortfolioId are left out of this text.
        /// </summary>
        public override string ToString()
        {
            return string.Format("StrategyId={0},{1},EntryDate={2},EntryPrice={3},ExitDate={4},ExitPrice={5},Quantity={6},QuantityPerc={7},CloseableQuantity={8},CloseableQuantityPerc={9},LastExecutionPrice={10},LastPrice={11},CurrentPL={12},RealizedPL={13},FundingStyle={14},Equity={15}", StrategyId, Symbol.ToString(),EntryDate, EntryPrice, ExitDate, ExitPrice, Quantity, QuantityPerc, CloseableQuantity, CloseableQuantityPerc, LastExecutionPrice, LastPrice, CurrentPL, RealizedPL, FundingStyle, Equity);
        }

        public string ToCSV(char separator)
        {
            // Only the Id column is quoted, and only when the separator is not a tab. For ';' the
            // line reads StrategyId;symbol CSV;EntryDate;"Id";Quantity and so on, ending with
            // FundingStyle and a constant 0.
            string quoteChar = separator == '\t' ? string.Empty : "\"";

            // Fields are placed by argument index after the separator and the quote. The order is
            // StrategyId, symbol, EntryDate, Id, the four quantity fields, Equity, EntryPrice,
            // ExitDate, ExitPrice, LastPrice, realized then current P/L with their percentages,
            // FundingStyle and finally 0.
            return string.Format("{2}{0}{3}{0}{4}{0}{1}{5}{1}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}{0}{12}{0}{13}{0}{14}{0}{15}{0}{16}{0}{17}{0}{18}{0}{19}{0}{20}",
                    separator, quoteChar, StrategyId, Symbol.ToCSV(), EntryDate, Id,
                    Quantity, QuantityPerc, CloseableQuantity, CloseableQuantityPerc,
                    Equity, EntryPrice, ExitDate, ExitPrice, LastPrice,
                    RealizedPL, RealizedPLPerc, CurrentPL, CurrentPLPerc,
                    FundingStyle, 0);
        }

        public string ToCSV()
        {
            return ToCSV(',');
        }

        public String ConstructId(System.DateTime openingOrderDate, int direction)
        {
            return ConstructId(StrategyId, Symbol, openingOrderDate, direction);
        }

        /// <summary>
        /// Direction maps any positive value to L, any negative value to S and zero to U. For
        /// direction -1 and strategy 12 the result is the opening time as yyyyMMddHHmmss, then ;S;,
        /// the country, the numeric symbol type, the symbol and ;12.
        /// </summary>
        public static String ConstructId(Int32 strategyId, SymbolInfo symbol, DateTime openingOrderDate, Int32 direction)
        {
            return openingOrderDate.ToString("yyyyMMddHHmmss") + ";" + (direction > 0 ? "L" : (direction < 0 ? "S" : "U")) + ";" + symbol.Country + ";" + (Byte)symbol.Type + ";" + symbol.Symbol + ";" + strategyId.ToString("0");
        }

        /// <summary>
        /// The argument is cast directly, so an object of another type throws InvalidCastException
        /// and null fails when rhs.Symbol is read. Fields are compared in a fixed priority, and the
        /// first difference decides. Id, AccountId, PortfolioId, LastExecutionPrice and
        /// FundingStyle are never compared, so positions that differ only in those fields compare
        /// as equal.
        /// </summary>
        public int CompareTo(object obj)
        {
            PositionInfo rhs = (PositionInfo)obj;
            int result = Symbol.CompareTo(rhs.Symbol);
            if (result != 0)
                return result;
            result = StrategyId.CompareTo(rhs.StrategyId);
            if (result != 0)
                return result;
            result = EntryDate.CompareTo(rhs.EntryDate);
            if (result != 0)
                return result;
            result = EntryPrice.CompareTo(rhs.EntryPrice);
            if (result != 0)
                return result;
            result = CloseableQuantity.CompareTo(rhs.CloseableQuantity);
            if (result != 0)
                return result;
            result = CloseableQuantityPerc.CompareTo(rhs.CloseableQuantityPerc);
            if (result != 0)
                return result;
            result = ExitDate.CompareTo(rhs.ExitDate);
            if (result != 0)
                return result;
            result = ExitPrice.CompareTo(rhs.ExitPrice);
            if (result != 0)
                return result;
            result = CurrentPL.CompareTo(rhs.CurrentPL);
            if (result != 0)
                return result;
            result = CurrentPLPerc.CompareTo(rhs.CurrentPLPerc);
            if (result != 0)
                return result;
            result = RealizedPL.CompareTo(rhs.RealizedPL);
            if (result != 0)
                return result;
            result = RealizedPLPerc.CompareTo(rhs.RealizedPLPerc);
            if (result != 0)
                return result;
            result = Quantity.CompareTo(rhs.Quantity);
            if (result != 0)
                return result;
            result = QuantityPerc.CompareTo(rhs.QuantityPerc);
            if (result != 0)
                return result;
            result = Equity.CompareTo(rhs.Equity);
            if (result != 0)
                return result;
            result = LastPrice.CompareTo(rhs.LastPrice);
            if (result != 0)
                return result;

            return 0;
        }

        /// <summary>
        /// This is a looser equality check than CompareTo. It skips the percentage, P/L-current,
        /// equity and last-price fields and compares Quantity last.
        /// </summary>
        public int CompareTo_BasicInfo(object obj)
        {
            PositionInfo rhs = (PositionInfo)obj;
            int result = Symbol.CompareTo(rhs.Symbol);
            if (result != 0)
                return result;
            result = StrategyId.CompareTo(rhs.StrategyId);
            if (result != 0)
                return result;
            result = EntryDate.CompareTo(rhs.EntryDate);
            if (result != 0)
                return result;
            // Math.Round on a decimal rounds half to even. For example, 1.00005 becomes 1.0000 and
            // 1.00015 becomes 1.0002, so prices of 1.00004 and 1.00005 compare as equal here.
            result = Math.Round(EntryPrice,4).CompareTo(Math.Round( rhs.EntryPrice,4));
            if (result != 0)
                return result;
            result = CloseableQuantity.CompareTo(rhs.CloseableQuantity);
            if (result != 0)
                return result;
            result = ExitDate.CompareTo(rhs.ExitDate);
            if (result != 0)
                return result;
            result = Math.Round(ExitPrice,4).CompareTo(Math.Round(rhs.ExitPrice,4));
            if (result != 0)
                return result;

            result = Math.Round(RealizedPL,4).CompareTo(Math.Round(rhs.RealizedPL,4));
            if (result != 0)
                return result;

            result = Quantity.CompareTo(rhs.Quantity);
            if (result != 0)
                return result;

            return 0;
        }
    }

    /// <summary>
    /// Adds the strategy name as a public field. The field is marked DataMember so that the data
    /// contract serializes it together with the inherited members.
    /// </summary>
    [DataContract]
    public class Position : PositionInfo
    {
        [DataMember]
        public string StrategyName;
        
        public Position(Int32 strategyId, string strategyName, SymbolInfo symbol)
            : base(strategyId, symbol)
        {
            StrategyName = strategyName;
        }

        public Position(string strategyName, System.Data.DataRow positionRow) :
            base(positionRow)
        {
            StrategyName = strategyName;
        }

        /// <summary>
        /// These methods hide the base versions rather than override them, so a Position used
        /// through a PositionInfo reference still produces the format without the strategy name.
        /// </summary>
        public string VeryShortDescription()
        {
            return string.Format("{0};{1};{2};{3};{4}", StrategyId, StrategyName ,Symbol.Symbol.ToString(), EntryDate, Quantity);
        }

        public string ShortDescription()
        {
            return string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},ExitDate{4},Quantity={5}", StrategyId, StrategyName ,Symbol.Symbol.ToString(), EntryDate, ExitDate, Quantity);
        }
    }
    #endregion
}
