/*
 * Identifies an instrument by its Symbol, Country and Type, carries Exchange as extra data, and
 * formats it for WCF, text and CSV output.
 */
using System;
using System.Runtime.Serialization;
using System.ServiceModel;
using DrasaDex;
using System.Windows.Forms;

namespace TELDAREL
{
    [DataContract]
    public class SymbolInfo : IComparable
    {
        [DataMember]
        public string Symbol;
        [DataMember]
        public string Country;
        [DataMember]
        public enuSymbolType Type;
        [DataMember]
        public string Exchange;
        /// <summary>
        /// Key leaves out Exchange and keeps letter case, so "abc" and "ABC" give different keys
        /// even though CompareTo treats them as equal. For example, ABC in US with type value 1
        /// gives "ABC;US;1".
        /// </summary>
        public string Key { get { return Symbol + ";" + Country + ";" + (int)Type; } }

        public SymbolInfo(string symbol, string country, string exchange, enuSymbolType type)
        {
            this.Symbol = symbol; this.Country = country; this.Exchange = exchange; this.Type = type;
        }

        public override string ToString()
        {
            return string.Format("Symbol={0},Country={1},Exchange={2},Type={3}", Symbol, Country, Exchange, Type);
        }
        public string ToCSV(Char separator)
        {
            string apostrophe = separator == '\t' ? string.Empty : "\"";

            return string.Format("{1}{2}{1}{0}{1}{3}{1}{0}{1}{4}{1}{0}{5}",
                separator, apostrophe, Symbol, Country, Exchange, (int)Type);
        }
        public string ToCSV() { return ToCSV(','); }

        /// <summary>
        /// Compares Symbol and then Country without regard to case, then Type, and ignores
        /// Exchange. A null argument throws NullReferenceException, and a non-SymbolInfo argument
        /// throws InvalidCastException.
        /// </summary>
        public int CompareTo(object obj)
        {
            SymbolInfo dest = (SymbolInfo)obj;
            int ret;

            ret = string.Compare(Symbol, dest.Symbol, true);
            if (ret != 0) return ret;

            ret = string.Compare(Country, dest.Country, true);
            if (ret != 0) return ret;

            ret = Type.CompareTo(dest.Type);
            if (ret != 0) return ret;

            return 0;
        }
    }
}
