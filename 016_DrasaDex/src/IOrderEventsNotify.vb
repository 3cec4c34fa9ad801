' Declares the callbacks a listener implements to be told of each stage in an order's life, from
' submission through acknowledgement, execution, replacement, removal and errors, and of history
' changes. Each callback receives the affected order.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("0A7A58B1-DD62-4BE3-B582-1C64AD674811")> _
Public Interface IOrderEventsNotify

    'On Order events
    Sub OrderSubmitted(ByVal oOrder As IOrder)
    Sub OrderAcknowledged(ByVal oOrder As IOrder)
    Sub OrderExecuted(ByVal oOrder As IOrder)
    Sub OrderExecuting(ByVal oOrder As IOrder)
    Sub OrderReplacePlaced(ByVal oOrder As IOrder)
    Sub OrderReplaceRejected(ByVal oOrder As IOrder)
    Sub OrderRemoved(ByVal oOrder As IOrder)
    Sub OrderSubmissionError(ByVal oOrder As IOrder, ByVal sError As String)
    Sub OrderHistoryAdded(ByVal oOrder As IOrder)
    Sub OrderHistoryRemoved(ByVal oOrder As IOrder)
    ''' <summary>
    ''' Lets the notifier tell listeners apart by name.
    ''' </summary>
    ReadOnly Property Name() As String

End Interface
