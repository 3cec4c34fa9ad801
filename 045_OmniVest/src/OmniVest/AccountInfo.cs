/*
 * Holds an account's id, name, MaxBPPercent value and the strategies assigned to it as a WCF data
 * contract. The constructor starts the strategy list empty.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace OmniVest
{
    [DataContract]
    public class AccountInfo
    {
        [DataMember]
        public int Id;
        [DataMember]
        public string Name;
        [DataMember]
        public double MaxBPPercent;
        [DataMember]
        public List<StrategyInfo> Strategies;

        public AccountInfo(int id, string name, double maxBPPercent)
        {
            Id = id;
            Name = name;
            MaxBPPercent = maxBPPercent;
            Strategies = new List<StrategyInfo>();
        }
        /// <summary>
        /// Scans the list linearly by strategy id and returns false when the list is empty.
        /// </summary>
        public bool ContainsStrategy(int id)
        {
            foreach (StrategyInfo strategy in Strategies)
                if (strategy.Id == id) return true;
            return false;
        }
    }
}
