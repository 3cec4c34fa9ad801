using System.Runtime.Serialization;

namespace OmniVest
{
    /// <summary>
    /// Base of every result the portfolio, publisher and strategy-runner servers return: whether the
    /// operation succeeded and, if not, why.
    /// </summary>
    [DataContract]
    public class OmniVestResult
    {
        [DataMember]
        public bool Success;
        [DataMember]
        public string ErrorMessage;

        public OmniVestResult()
        {
            Success = true;
            ErrorMessage = string.Empty;
        }
    }
}
