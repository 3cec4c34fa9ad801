/*
 * Defines WCF result contracts derived from OmniVestResult. One reports how a strategy publish
 * ended, with a severity and a text report, one carries open positions, and one carries account
 * data as an XML string.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Xml;

namespace OmniVest
{
    [DataContract]
    public class PublishStrategyFinishedResult : OmniVestResult
    {
        [DataMember]
        public enuErrorSeverity ErrorSeverity { get; set; }
        [DataMember]
        public string Report { get; set; }

        /// <summary>
        /// Values rise with severity, so they can be compared numerically. enuNoErrors is 0, which
        /// is also the value of an unset member.
        /// </summary>
        public enum enuErrorSeverity
        {
            enuNoErrors = 0,
            enuLow = 1,
            enuMedium = 2,
            enuHigh = 3,
            enuCritical = 4
        }
    }

    [DataContract]
    public class OpenPositionsResult : OmniVestResult
    {
        [DataMember]
        public List<PositionInfo> Positions { get; set; }

        /// <summary>
        /// The capacity only presizes the list, and AddPosition can still grow it past that size.
        /// </summary>
        public OpenPositionsResult(int capacity)
        {
            Positions = new List<PositionInfo>(capacity);
        }
        public void AddPosition(PositionInfo Position)
        {
            Positions.Add(Position);
        }
    }

    [DataContract]
    public class LoadAccountResult : OmniVestResult
    {
        [DataMember]
        public string Xml;

        public LoadAccountResult()
        {
            Xml = string.Empty;
        }
        public LoadAccountResult(string sXml)
        {
            Xml = sXml;
        }
    }
    
}
