using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;


namespace OmniVest
{
	/// <summary>
	/// setclientopenpositions result class
	/// some additional members, as we need to pass back positions and opening/closing orders
	/// </summary>
	[DataContract]
	public class SetClientOpenPositionsResult : OmniVestResult
	{
		#region Constructors

		/// <summary>
		/// Lists start empty rather than null, so a result with no items still serializes as empty
		/// collections.
		/// </summary>
		public SetClientOpenPositionsResult()
			: base()
		{
			Positions = new List<Position>();
			OpeningOrders = new List<Order>();
			ClosingOrders = new List<Order>();
		}

		#endregion Constructors
		#region Properties

		/// <summary>
		/// Positions, OpeningOrders and ClosingOrders go back together in one reply to the
		/// set-open-positions call.
		/// </summary>
		[DataMember]
		public List<Position> Positions { get; set; }
		[DataMember]
		public List<Order> OpeningOrders { get; set; }
		[DataMember]
		public List<Order> ClosingOrders { get; set; }
		#endregion Properties
	}
}
