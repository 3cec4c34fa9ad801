/*
 * Describes a trading strategy for WCF clients: its id, name and allocation, and the opening
 * orders, closing orders and open positions grouped under it. It also holds run details read from
 * a database row that are not serialized. The three constructors fill different subsets of this
 * state.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace OmniVest
{
    using System.Runtime.Serialization;
    using System.ServiceModel;

    [DataContract]
    public class StrategyInfo
    {
        [DataMember]
        public string Name;
        [DataMember]
        public int Id;
        [DataMember]
        public double Allocation;
        [DataMember]
        public List<OrderInfo> OpeningOrders;
        [DataMember]
        public List<OrderInfo> ClosingOrders;
        [DataMember]
        public List<PositionInfo> OpenPositions;

        /// <summary>
        /// FileName is the part of the name before the first hyphen, or the whole name if there is
        /// none, so "Trend-Long-2" gives "Trend". A null name throws here.
        /// </summary>
        public StrategyInfo(int id, string name, double allocation)
        {
            Name = name;
            int n = name.IndexOf('-');
            if (n >= 0) FileName = name.Substring(0, n);
            else FileName = name;
            Id = id;
            Allocation = allocation;
            OpeningOrders = new List<OrderInfo>();
            ClosingOrders = new List<OrderInfo>();
            OpenPositions = new List<PositionInfo>();
        }

        /// <summary>
        /// Sets the allocation to 1.0 and creates empty lists, but leaves FileName null.
        /// </summary>
        public StrategyInfo(int id, string name)
        {
            Name = name;
            Id = id;
            Allocation = 1.0;
            OpeningOrders = new List<OrderInfo>();
            ClosingOrders = new List<OrderInfo>();
            OpenPositions = new List<PositionInfo>();
        }

        /// <summary>
        /// Reads the id, name, list ids, last order date and profile from the row, and
        /// Field&lt;T&gt; throws on DBNull in the int and DateTime columns. This constructor leaves
        /// the three order and position lists null.
        /// </summary>
        public StrategyInfo(DataRow strategyRow)
        {
            Id = strategyRow.Field<int>("StrategyId");
            Name = strategyRow.Field<string>("StrategyName");
            RunListId = strategyRow.Field<int>("RunListId");
            BaseListId = strategyRow.Field<int>("BaseListId");
            LastOrderDate = strategyRow.Field<DateTime>("LastOrderDate");
            Profile = strategyRow.Field<string>("Profile");
            
            int n = Name.IndexOf('-');
            if (n >= 0) FileName = Name.Substring(0, n);
            else FileName = Name;

            Allocation = 1.0;
        }

        public DateTime MarketDate { get; set; }
        public DateTime LastOrderDate { get; set; }
        public int BaseListId { get; set; }
        public int RunListId { get; set; }
        public bool RealTime { get; set; }
        
        public string FileName { get;  set; }
        public string Profile { get; set; }

        public override string ToString()
        {
            return string.Format("Id={0},Name={1},Allocation={2}", Id, Name, Allocation);
        }
        /// <summary>
        /// Fields are separated by pipes with no quoting, so a pipe inside Name would shift the
        /// fields.
        /// </summary>
        public string ToCSV()
        {
            return string.Format("{0}|{1}|{2}", Id, Name, Allocation);
        }
    }
}
