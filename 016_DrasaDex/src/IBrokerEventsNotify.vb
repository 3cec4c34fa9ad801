Option Explicit On

''' <summary>
''' The trading and quote connections report separately. Only the trading disconnect carries an
''' auto-reconnect flag.
''' </summary>
<System.Runtime.InteropServices.Guid("A8323A88-1555-4639-ADBE-5F1CF0539651")> _
Public Interface IBrokerEventsNotify

    Sub OnLogon(sBroker As String, bSucceeded As Boolean)
    Sub OnConnect(sBroker As String)
    Sub OnDisconnect(sBroker As String, bAutoReconnect As Boolean)
    Sub QuotesOnLogon(sBroker As String, bSucceeded As Boolean)
    Sub QuotesOnConnect(sBroker As String)
    Sub QuotesOnDisconnect(sBroker As String)

    ''' <summary>
    ''' This is the unique name (and hence header) for the component
    ''' </summary>
    ReadOnly Property Name() As String

End Interface
