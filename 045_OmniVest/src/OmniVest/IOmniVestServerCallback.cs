/*
 * Callbacks the server pushes to a connected client, named as the CallbackContract of
 * IOmniVestServer; beyond the publisher callbacks, it adds order, position and account notices.
 */
using System.Collections.Generic;
using System.ServiceModel;

using TELDAREL;

namespace OmniVest
{
	/// <summary>
	/// service callback contract for OmniVestServer
	/// </summary>
	public interface IOmniVestServerCallback
	{
		/// <summary>
		/// Like every operation here, this is one-way: the server sends it and returns without
		/// waiting for the client to handle it.
		/// </summary>
		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void OrderPlaced(OrderInfo order);
		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void PositionUpdated(PositionInfo position);
		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void Disconnected(string sReason, bool bManualReconnect);
		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void HeartBeat();
		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void DataFieldsChanged(List<SymbolDataFieldUpdates> updates);
		[OperationContract(IsOneWay = true)]
		[DataContractFormat]
		void AccountUpdated(AccountInfo account);
	}

}
