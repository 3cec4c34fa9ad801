/*
 * Extends OmniVestResult with a serialized flag that reports whether the user must act after a
 * broker-info update. The flag starts as false.
 */
using System;
using System.CodeDom;
using System.Runtime.Serialization;
using TELDAREL;

namespace OmniVest
{
    [DataContract]
    public class UpdateBrokerInfoResult : OmniVestResult
    {
        [DataMember]
        public Boolean RequireUserAction
        {
            get;
            set;
        }

        public UpdateBrokerInfoResult()
            : base()
        {
            RequireUserAction = false;
        }
    }
}
