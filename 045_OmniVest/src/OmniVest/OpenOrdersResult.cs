/*
 * Carries a list of open orders back to WCF clients. The capacity only presizes the list, and
 * AddOrder appends without checking for duplicates.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace OmniVest
{
    [DataContract]
    public class OpenOrdersResult : OmniVestResult
    {
        [DataMember]
        public List<OrderInfo> Orders{get;set;}

        public OpenOrdersResult(int capacity)
        {
            Orders = new List<OrderInfo>(capacity);
        }
        public void AddOrder(OrderInfo order)
        {
            Orders.Add(order);
        }
    }
}
