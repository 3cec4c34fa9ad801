using System.Runtime.Serialization;
using System.ServiceModel;
using System.Collections.Generic;


namespace OmniVest
{
	/// <summary>
	/// Login result class - this is longer and more complex, so its in its own file
	/// </summary>
	[DataContract]
	public class LoginResult : OmniVestResult
	{
		/// <summary>
		/// Every field here is a DataMember, so renaming one changes the wire contract that clients
		/// read.
		/// </summary>
		[DataMember]
		public string ServerVersion;
		[DataMember]
		public int CustNum;
		[DataMember]
		public string Entitlements;
		[DataMember]
		public List<StrategyInfo> StrategiesSubscribed;
		[DataMember]
		public List<StrategyInfo> StrategiesOwned;
		[DataMember]
		public List<AccountInfo> Accounts;
		[DataMember]
		public string Reserved;
	}
}
