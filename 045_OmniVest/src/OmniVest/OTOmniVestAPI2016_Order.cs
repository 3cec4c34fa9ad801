/*
 * Defines the order record that strategies and result lists carry over WCF, plus a subclass that
 * adds the strategy name. An order is built empty, from a strategy and symbol, or from a database
 * row, and CopyTo copies its fields onto another instance. Three comparisons of decreasing
 * strictness are offered: CompareTo over every field, CompareTo_BasicInfo with minute and
 * four-decimal tolerance, and CompareTo_Key over the identity fields that also make up the Key
 * string. Text forms serve logging and CSV export.
 */
using System;
using System.Linq;
using System.Data;

namespace OmniVest
{
    using System.Runtime.Serialization;
    using System.ServiceModel;
    using TELDAREL;
    using DrasaDex;

    [DataContract]
    public class OrderInfo : IComparable
    {
        public OrderInfo()
        {
        }
        /// <summary>
        /// Sets only the strategy id and symbol. Everything else keeps its default, such as zero
        /// prices and quantity.
        /// </summary>
        public OrderInfo(int strategyId, SymbolInfo symbol)
        {
            this.Symbol = symbol; this.StrategyId = strategyId;
        }

        /// <summary>
        /// Maps one order row onto the object. Field&lt;T&gt; throws on DBNull for the value-type
        /// columns, so every numeric, date and bool column must hold a value, while PositionId may
        /// be null. The byte columns are cast to enums without a range check.
        /// </summary>
        public OrderInfo(DataRow order)
        {
            // The exchange is not read from the row, so the symbol is built with an empty
            // Exchange.
            this.Symbol = new SymbolInfo(order.Field<string>("Symbol"), order.Field<string>("Country"), "", (enuSymbolType)order.Field<Byte>("Type"));
            this.StrategyId = order.Field<int>("StrategyId");
            this.PositionId = order.Field<string>("PositionId");
            this.Index = order.Field<int>("OrderIndex");
            this.Date = order.Field<DateTime>("OrderDate");
            this.ExecutionDate = order.Field<DateTime>("ExecutionDate");
            this.ExecutionPrice = order.Field<decimal>("ExecutionPrice");
            this.StopPrice = order.Field<decimal>("StopPrice");
            this.LimitPrice = order.Field<decimal>("LimitPrice");
            this.Action = (IOrder.enuOrderAction)order.Field<Byte>("OrderAction");
            this.Type = (IOrder.enuOrderType)order.Field<Byte>("OrderType");
            this.Event = (IOrder.enuOrderEvent)order.Field<Byte>("OrderEvent");
            this.TIF = (IOrder.enuTimeInForce)order.Field<Byte>("TIF");
            this.FundingStyle = order.Field<Byte>("FundingStyle");
            this.Action = (IOrder.enuOrderAction)order.Field<Byte>("OrderAction");
            this.Quantity = order.Field<int>("Quantity");
            this.QuantityPerc = order.Field<Double>("QuantityPerc");
            this.Equity = order.Field<decimal>("Equity");
            this.OpeningOrder = order.Field<bool>("OpeningOrder");
            // ClosingOrder is stored on its own but is always set here as the inverse of
            // OpeningOrder. The other constructors leave both flags false.
            ClosingOrder = !OpeningOrder;
            this.LastPrice = this.LastPrice = order.Field<decimal>("LastPrice");
        }

        /// <summary>
        /// Copies every property except AccountId and PortfolioId onto orderTo. Symbol is a
        /// reference type, so afterwards both orders share one SymbolInfo, and changing its fields
        /// affects both.
        /// </summary>
        public void CopyTo(OrderInfo orderTo)
        {
            orderTo.StrategyId = StrategyId;
            orderTo.PositionId = PositionId;
            orderTo.Symbol = Symbol;
            orderTo.Index = Index;
            orderTo.Date = Date;
            orderTo.ExecutionDate = ExecutionDate;
            orderTo.ExecutionPrice = ExecutionPrice;
            orderTo.StopPrice = StopPrice;
            orderTo.LimitPrice = LimitPrice;
            orderTo.Action = Action;
            orderTo.Type = Type;
            orderTo.Event = Event;
            orderTo.TIF = TIF;
            orderTo.FundingStyle = FundingStyle;
            orderTo.Action = Action;
            orderTo.Quantity = Quantity;
            orderTo.QuantityPerc = QuantityPerc;
            orderTo.Equity = Equity;
            orderTo.OpeningOrder = OpeningOrder;
            orderTo.ClosingOrder = ClosingOrder;
            orderTo.LastPrice = LastPrice;
        }

        /// <summary>
        /// Joins StrategyId, the symbol's Key, Date to the second and Index. For example, strategy
        /// 12, symbol ABC in US with type value 1 and index 2 give
        /// "12;ABC;US;1;&lt;yyyyMMddHHmmss&gt;;2". Milliseconds are dropped, so two orders in the
        /// same second with the same index share a key. A null Symbol throws.
        /// </summary>
        public string Key
        {
            get
            {
                return StrategyId.ToString("0") + ";" + Symbol.Key + ";" + Date.ToString("yyyyMMddHHmmss") + ";" + Index.ToString("0");
            }
        }

        #region Properties
        [DataMember]
        public SymbolInfo Symbol { get; set; }
        [DataMember]
        public string PositionId { get; set; }
        [DataMember]
        public int StrategyId { get; set; }
        /// <summary>
        /// AccountId and PortfolioId are not set by any constructor or by CopyTo, so they stay zero
        /// unless a caller assigns them.
        /// </summary>
        [DataMember]
        public int AccountId { get; set; }
        [DataMember]
        public int PortfolioId { get; set; }
        [DataMember]
        public int Index { get; set; }
        [DataMember]
        public bool OpeningOrder
        {
            get;
            set;
        }
        [DataMember]
        public bool ClosingOrder
        {
            get;
            set;
        }
        [DataMember]
        public DateTime Date
        {
            get;
            set;
        }
        [DataMember]
        public DateTime ExecutionDate
        {
            get;
            set;
        }
        // EXECUTION PRICE
        [DataMember]
        public decimal ExecutionPrice  // EXECUTION PRICE (set by application that has final price for order)
        {
            get;
            set;
        }
        // LAST (from database)
        [DataMember]
        public decimal LastPrice // LAST (set by application that has most current ticks from market data stream)
        {
            get;
            set;
        }
        // STOP
        [DataMember]
        public decimal StopPrice
        {
            get;
            set;
        }
        // LIMIT
        [DataMember]
        public decimal LimitPrice
        {
            get;
            set;
        }
        // ORDER ACTION
        [DataMember]
        public IOrder.enuOrderAction Action
        {
            get;
            set;
        }
        // ORDER TYPE
        [DataMember]
        public IOrder.enuOrderType Type
        {
            get;
            set;
        }
        // ORDER EVENT
        [DataMember]
        public IOrder.enuOrderEvent Event
        {
            get;
            set;
        }
        // TIF
        [DataMember]
        public IOrder.enuTimeInForce TIF
        {
            get;
            set;
        }
        // NUMBER OF SHARES OR CONTRACTS OR UNITS
        [DataMember]
        public int Quantity  // NUMBER OF CONTRACTS (set by application that calculates # of contracts based on equity & order % allocation)
        {
            get;
            set;
        }
        // ALLOCATION
        [DataMember]
        public double QuantityPerc
        {
            get;
            set;
        }
        [DataMember]
        public byte FundingStyle
        {
            get;
            set;
        }
        [DataMember]
        public decimal Equity
        {
            get;
            set;
        }

        /// <summary>
        /// True only for enuBuy and enuSellShort. The value is computed from Action and is
        /// independent of the stored OpeningOrder flag.
        /// </summary>
        public bool EntryOrder
        {
            get { return Action == IOrder.enuOrderAction.enuBuy || Action == IOrder.enuOrderAction.enuSellShort; }
        }

        #endregion

        /// <summary>
        /// Joins the strategy id, the Symbol.Symbol text, the action and the date with semicolons.
        /// Date uses the current culture's default format.
        /// </summary>
        public string VeryShortDescription()
        {
            return String.Format("{0};{1};{2};{3}",
                StrategyId,
                Symbol.Symbol.ToString(),
                Action,
                Date);
        }
        public string ShortDescription()
        {
            return String.Format("StrategyId={0},Symbol={1},OrderDate={2},Action={3},ExecutionDate={4}",
                StrategyId,
                Symbol.Symbol.ToString(),
                Date,
                Action,
                ExecutionDate);
        }
        /// <summary>
        /// Unlike the overload above, this prints the full symbol ToString, including country,
        /// exchange and type, and takes the strategy name from the caller.
        /// </summary>
        public string ShortDescription(string strategyName)
        {
            return String.Format("StrategyId={0},StrategyName={1},Symbol={2},OrderDate={3},Action={4},ExecutionDate={5}",
                StrategyId,
                strategyName,
                Symbol.ToString(),
                Date,
                Action,
                ExecutionDate);
        }
        /// <summary>
        /// Lists every property except AccountId, PortfolioId and ClosingOrder, formatting dates
        /// and numbers with the current culture.
        /// </summary>
        public override string ToString()
        {
            return String.Format("StrategyId={0},{1},Date={2},Index={3},PositionId={4},OpeningOrder={5},ExecutionDate={6},ExecutionPrice={7},LastPrice={8},StopPrice={9},LimitPrice={10},Action={11},Type={12},Event={13},TIF={14},Quantity={15},QuantityPerc={16},FundingStyle={17},Equity={18}",
                StrategyId,
                Symbol.ToString(),
                Date,
                Index,
                PositionId,
                OpeningOrder,
                ExecutionDate,
                ExecutionPrice,
                LastPrice,
                StopPrice,
                LimitPrice,
                Action,
                Type,
                Event,
                TIF,
                Quantity,
                QuantityPerc,
                FundingStyle,
                Equity);
        }

        /// <summary>
        /// Writes one delimited row in this order: StrategyId, the four symbol fields, Date, Index,
        /// PositionId, OpeningOrder, ExecutionDate, the execution, last, stop and limit prices,
        /// Action, Type, Event, TIF, Quantity, QuantityPerc, FundingStyle and Equity. Only
        /// PositionId and the symbol's text fields are quoted.
        /// </summary>
        public string ToCSV(char separator)
        {
            // A tab separator turns quoting off, and any other separator wraps the quoted fields
            // in double quotes.
            string apostrophe = separator == '\t' ? string.Empty : "\"";

            // Placeholders 0 and 1 are the separator and the quote character, so the fields start
            // at index 2. Adding a column means shifting every later index.
            return string.Format("{2}{0}{3}{0}{4}{0}{5}{0}{1}{6}{1}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}{0}{12}{0}{13}{0}{14}{0}{15}{0}{16}{0}{17}{0}{18}{0}{19}{0}{20}",
                separator,
                apostrophe,
                StrategyId,
                Symbol.ToCSV(separator),
                Date,
                Index,
                PositionId,
                OpeningOrder,
                ExecutionDate,
                ExecutionPrice,
                LastPrice,
                StopPrice,
                LimitPrice,
                Action,
                Type,
                Event,
                TIF,
                Quantity,
                QuantityPerc,
                FundingStyle,
                Equity
                );
        }

        public string ToCSV()
        {
            return ToCSV(',');
        }

        /// <summary>
        /// Orders by symbol, strategy, Index, Date and then the remaining fields, returning the
        /// first non-zero result, so zero means every compared field matches. PositionId, AccountId
        /// and PortfolioId are not compared. List.Sort without a comparer uses this. A null
        /// argument throws NullReferenceException, and a non-OrderInfo argument throws
        /// InvalidCastException.
        /// </summary>
        public int CompareTo(object obj)
        {
            OrderInfo dest = (OrderInfo)obj;
            int ret;

            ret = Symbol.CompareTo(dest.Symbol);
            if (ret != 0) return ret;

            ret = StrategyId.CompareTo(dest.StrategyId);
            if (ret != 0) return ret;

            ret = Index.CompareTo(dest.Index);
            if (ret != 0) return ret;

            ret = Date.CompareTo(dest.Date);
            if (ret != 0) return ret;

            ret = ExecutionDate.CompareTo(dest.ExecutionDate);
            if (ret != 0) return ret;

            ret = ExecutionPrice.CompareTo(dest.ExecutionPrice);
            if (ret != 0) return ret;

            ret = StopPrice.CompareTo(dest.StopPrice);
            if (ret != 0) return ret;

            ret = LimitPrice.CompareTo(dest.LimitPrice);
            if (ret != 0) return ret;

            ret = Action.CompareTo(dest.Action);
            if (ret != 0) return ret;

            ret = Type.CompareTo(dest.Type);
            if (ret != 0) return ret;

            ret = Event.CompareTo(dest.Event);
            if (ret != 0) return ret;

            ret = TIF.CompareTo(dest.TIF);
            if (ret != 0) return ret;

            ret = FundingStyle.CompareTo(dest.FundingStyle);
            if (ret != 0) return ret;

            ret = Action.CompareTo(dest.Action);
            if (ret != 0) return ret;

            ret = Quantity.CompareTo(dest.Quantity);
            if (ret != 0) return ret;

            ret = QuantityPerc.CompareTo(dest.QuantityPerc);
            if (ret != 0) return ret;

            ret = Equity.CompareTo(dest.Equity);
            if (ret != 0) return ret;

            ret = OpeningOrder.CompareTo(dest.OpeningOrder);
            if (ret != 0) return ret;

            ret = ClosingOrder.CompareTo(dest.ClosingOrder);
            if (ret != 0) return ret;

            ret = LastPrice.CompareTo(dest.LastPrice);
            if (ret != 0) return ret;

            return 0;
        }
        /// <summary>
        /// A tolerant ordering that compares ExecutionDate to the minute and prices to four
        /// decimals, and ignores QuantityPerc, Equity, LastPrice, the opening and closing flags and
        /// PositionId. For example, execution prices 12.34561 and 12.34564 both round to 12.3456
        /// and compare equal.
        /// </summary>
        public int CompareTo_BasicInfo(object obj)
        {
            OrderInfo dest = (OrderInfo)obj;
            int ret;

            ret = Symbol.CompareTo(dest.Symbol);
            if (ret != 0) return ret;

            ret = StrategyId.CompareTo(dest.StrategyId);
            if (ret != 0) return ret;

            ret = Index.CompareTo(dest.Index);
            if (ret != 0) return ret;

            ret = Date.CompareTo(dest.Date);
            if (ret != 0) return ret;

            // Seconds are truncated, not rounded: 09:15:59 and 09:15:00 compare equal, but
            // 09:15:59 and 09:16:00 do not.
            ret = RoundDateToMinute(ExecutionDate).CompareTo(RoundDateToMinute(dest.ExecutionDate));
            if (ret != 0) return ret;

            // Math.Round on decimal uses banker's rounding, which sends a midpoint to the even
            // digit, so 1.00005 becomes 1.0000 while 1.00015 becomes 1.0002.
            ret =  Math.Round(ExecutionPrice, 4).CompareTo(Math.Round(dest.ExecutionPrice, 4));
            if (ret != 0) return ret;

            ret = Math.Round(StopPrice, 4).CompareTo(Math.Round(dest.StopPrice, 4));
            if (ret != 0) return ret;

            ret = Math.Round(LimitPrice, 4).CompareTo(Math.Round(dest.LimitPrice, 4));
            if (ret != 0) return ret;

            ret = Action.CompareTo(dest.Action);
            if (ret != 0) return ret;

            ret = Type.CompareTo(dest.Type);
            if (ret != 0) return ret;

            ret = Event.CompareTo(dest.Event);
            if (ret != 0) return ret;

            ret = TIF.CompareTo(dest.TIF);
            if (ret != 0) return ret;

            ret = FundingStyle.CompareTo(dest.FundingStyle);
            if (ret != 0) return ret;

            ret = Action.CompareTo(dest.Action);
            if (ret != 0) return ret;

            ret = Quantity.CompareTo(dest.Quantity);
            if (ret != 0) return ret;

            return 0;
        }

        /// <summary>
        /// Compares only the fields that make up Key, with StrategyId first as in the Key string.
        /// The result can differ from comparing Key strings, because symbol and country are
        /// compared here without regard to case, Date down to ticks, and numbers as numbers rather
        /// than as text.
        /// </summary>
        public int CompareTo_Key(object obj)
        {
            OrderInfo dest = (OrderInfo)obj;
            int ret;

            ret = StrategyId.CompareTo(dest.StrategyId);
            if (ret != 0) return ret;

            ret = Symbol.CompareTo(dest.Symbol);
            if (ret != 0) return ret;

            ret = Date.CompareTo(dest.Date);
            if (ret != 0) return ret;

            ret = Index.CompareTo(dest.Index);
            if (ret != 0) return ret;

            return 0;
        }

        /// <summary>
        /// Truncates to the whole minute. The result has DateTimeKind.Unspecified whatever the
        /// input kind, which DateTime comparison ignores.
        /// </summary>
        private DateTime RoundDateToMinute(DateTime date) { return new DateTime(date.Year, date.Month, date.Day, date.Hour, date.Minute, 0); }
    }

    /// <summary>
    /// Adds the strategy name, which is serialized with the order and printed by the description
    /// methods below.
    /// </summary>
    [DataContract]
    public class Order : OrderInfo
    {
        [DataMember]
        public string StrategyName;

        public Order(int strategyId, string strategyName, SymbolInfo symbol)
            : base(strategyId, symbol)
        {
            this.StrategyName = strategyName;
        }
        public Order(string strategyName, DataRow OrderRow)
            : base(OrderRow)
        {
            this.StrategyName = strategyName;
        }
        
        /// <summary>
        /// These description methods hide the base ones rather than override them, so a call
        /// through an OrderInfo reference prints the base text without StrategyName.
        /// </summary>
        public string VeryShortDescription()
        {
            return String.Format("{0};{1};{2};{3};{4}",
                StrategyId,
                StrategyName,
                Symbol.Symbol.ToString(),
                Action,
                Date);
        }

        public string ShortDescription()
        {
            return String.Format("StrategyId={0},StrategyName={1},Symbol={2},Action={3},OrderDate={4},ExecutionDate={5}",
                StrategyId,
                StrategyName,
                Symbol.Symbol.ToString(),
                Action,
                Date,
                ExecutionDate);
        }
    }
}
