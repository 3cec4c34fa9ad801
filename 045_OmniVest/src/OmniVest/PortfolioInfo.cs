/*
 * Holds a portfolio's id, name and allocation, together with its strategies, as a WCF data
 * contract. The constructor starts the strategy list empty.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace OmniVest
{
    [DataContract]
    public class PortfolioInfo
    {
        [DataMember]
        public string Name;
        [DataMember]
        public int Id;
        [DataMember]
        public double Allocation;
        [DataMember]
        public List<StrategyInfo> Strategies;
        
        // USED TO CREATE PORTFOLIO MODEL:
        public PortfolioInfo(int id, string name, double allocation)
        {
            Id = id;
            Name = name;
            Allocation = allocation;
            Strategies = new List<StrategyInfo>();
        }
    }
}
