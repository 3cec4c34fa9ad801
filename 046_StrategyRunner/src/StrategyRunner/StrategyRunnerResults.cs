using System.Runtime.Serialization;
using OmniVest;
using TELDAREL;

namespace StrategyRunner
{
    /// <summary>
    /// Result of a strategy-runner operation; the same result family as the portfolio server's
    /// (LoginResult, which this contract also returns).
    /// </summary>
    [DataContract]
    public class StrategyRunnerResult : OmniVestResult
    {
        /// <summary>The strategy the operation was about; UploadStrategy gives here the id that FinalizeStrategyUpload takes.</summary>
        [DataMember]
        public int StrategyId;
    }

    [DataContract]
    public class StrategyDataResult : StrategyRunnerResult
    {
        /// <summary>The strategy with its opening and closing orders and open positions.</summary>
        [DataMember]
        public StrategyInfo Strategy;
    }

    [DataContract]
    public class SymbolListsResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class VoteLineResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class PublishSystemFinishedResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class CheckOpenPositionsResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class TradeViewSessionResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class TradeViewCommunityDataResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class TradeViewSymbolDataResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class TradeViewTraderDataResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class TradeViewActivityResult : StrategyRunnerResult
    {
    }

    [DataContract]
    public class TradeViewTradersResult : StrategyRunnerResult
    {
    }

    /// <summary>
    /// Fault detail of the trader-community operations.
    /// </summary>
    [DataContract]
    public class TradeViewException
    {
    }

    [DataContract]
    public class TradeViewTraderAlertSettings
    {
    }

    /// <summary>
    /// Order for the publishing algorithm, as PublisherPosition is the position for it.
    /// </summary>
    [DataContract]
    public class PublisherOrder : Order
    {
        public PublisherOrder(int strategyId, string strategyName, SymbolInfo symbol)
            : base(strategyId, strategyName, symbol)
        {
        }
    }
}
