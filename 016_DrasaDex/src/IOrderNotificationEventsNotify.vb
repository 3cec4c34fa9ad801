' Declares the callbacks a listener implements for order notifications being submitted,
' acknowledged, removed, or added to or deleted from history. Each callback is handed an IOrder.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("92F36918-49D5-4020-B539-9DFAA9E2736D")> _
Public Interface IOrderNotificationEventsNotify

    'On Order events
    Sub OrderNotificationSubmitted(ByVal oOrder As IOrder)
    Sub OrderNotificationAcknowledged(ByVal oOrder As IOrder)
    Sub OrderNotificationRemoved(ByVal oOrder As IOrder)
    Sub OrderNotificationHistoryAdded(ByVal oOrder As IOrder)
    ''' <summary>
    ''' With no ByVal keyword, the parameter is still passed by value, which is the Visual Basic
    ''' .NET default.
    ''' </summary>
    Sub OrderNotificationHistoryDeleted(oOrder As IOrder)
    ReadOnly Property Name() As String

End Interface
