/*
 * One-way callbacks the server invokes on a publisher client; IOmniVestPublisherServer names this
 * interface as its CallbackContract, and IsOneWay means the server waits for no reply.
 */
using System.Collections.Generic;
using System.ServiceModel;

using TELDAREL;

namespace OmniVest
{
	/// <summary>
	/// omnivestpublisher callback contract
	/// </summary>
	public interface IOmniVestPublisherServerCallback
	{
		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void Disconnected(string sReason, bool bManualReconnect);

		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void HeartBeat();

		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void DataFieldsChanged(List<SymbolDataFieldUpdates> updates);
	}

}
