Option Explicit On

' What a caller fills in to place or replace an order through a broker client.
<System.Runtime.InteropServices.Guid(TypePlaceOrderDetails_GUID)>
Public Class CTypePlaceOrderDetails
    Public sAccountName As String
    Public sSymbol As String
    Public nPeriodicity As enuPeriodicity
    Public nCompression As Short
    Public nOrderAction As IOrder.enuOrderAction
    Public nOrderType As IOrder.enuOrderType
    Public nOrderTIF As IOrder.enuTimeInForce
    Public sOrderRoute As String
    Public fQuantity As Single
End Class
