Imports DrasaDex

' The engine's broker clients by broker name (CTesting.mcolBrokers).
Public Class CBrokerClientCollection
	Implements IBrokerClientCollection

	''' <summary>
	''' Keys ignore case (ordinal), so "paper" and "Paper" name the same client, and a default
	''' broker name stored in another case still finds its client.
	''' </summary>
	Private ReadOnly moClients As New Dictionary(Of String, IBrokerClient)(StringComparer.OrdinalIgnoreCase)

	Public Sub ClearClients() Implements IBrokerClientCollection.ClearClients
		moClients.Clear()
	End Sub

	Public Sub RemoveClient(sBrokerName As String) Implements IBrokerClientCollection.RemoveClient
		moClients.Remove(sBrokerName)
	End Sub

	Public Function ContainsClient(sBrokerName As String) As Boolean Implements IBrokerClientCollection.ContainsClient
		Return moClients.ContainsKey(sBrokerName)
	End Function

	Public Sub AddClient(sBrokerName As String, oBrokerClient As IBrokerClient) Implements IBrokerClientCollection.AddClient
		' Dictionary.Add throws ArgumentException when the name is already present in any case;
		' use the Client setter to replace an entry.
		moClients.Add(sBrokerName, oBrokerClient)
	End Sub

	Public Default Property Client(sBrokerName As String) As IBrokerClient Implements IBrokerClientCollection.Client
		Get
			Dim o As IBrokerClient = Nothing
			' An unknown name gives Nothing rather than an exception; CBrokerManager.Initialize
			' relies on this to fall back to the paper client. A Nothing name still throws
			' ArgumentNullException.
			moClients.TryGetValue(sBrokerName, o)
			Return o
		End Get
		Set(value As IBrokerClient)
			' Adds the client when the name is new and overwrites it otherwise, so unlike
			' AddClient this never fails on a duplicate.
			moClients(sBrokerName) = value
		End Set
	End Property

	Public ReadOnly Property Clients As IBrokerClient() Implements IBrokerClientCollection.Clients
		Get
			' A snapshot array, so callers such as Shutdown can loop over it and then clear the
			' collection; its order follows the dictionary and is not guaranteed.
			Return moClients.Values.ToArray()
		End Get
	End Property

	Public ReadOnly Property NumClients As Integer Implements IBrokerClientCollection.NumClients
		Get
			Return moClients.Count
		End Get
	End Property
End Class
