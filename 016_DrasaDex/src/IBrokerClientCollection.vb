' Holds broker clients keyed by broker name, with add, remove, lookup and clear operations, a
' default indexer by name, and an array of all clients.
Option Explicit On

<System.Runtime.InteropServices.Guid("2ACE88B9-30EE-44FC-8819-4EEAEF9DD5AA")> _
Public Interface IBrokerClientCollection

    Sub ClearClients()
    Sub RemoveClient(sBrokerName As String)
    Function ContainsClient(sBrokerName As String) As Boolean
    Sub AddClient(sBrokerName As String, oBrokerClient As IBrokerClient)

    Default Property Client(sBrokerName As String) As IBrokerClient
    ReadOnly Property Clients() As IBrokerClient()
    ReadOnly Property NumClients() As Integer

End Interface
