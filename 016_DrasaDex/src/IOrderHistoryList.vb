' Declares a list of past orders addressed by position, with lookups by order object, by order
' number and by account. Unlike the live order collection, its default property takes an integer
' index.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("970980DB-1549-4AA9-B54A-B4EAC380DE83")> _
Public Interface IOrderHistoryList

    Sub ClearOrders()
    ''' <summary>
    ''' Returns an Integer, unlike the keyed AddOrder, which returns nothing.
    ''' </summary>
    Function AddOrder(ByVal oOrderHist As IOrder) As Integer
    Sub RemoveOrder(ByVal oOrderHist As IOrder)
    Sub RemoveOrderAt(ByVal nIndex As Integer)
    Function IndexOfOrder(ByVal oOrderHist As IOrder) As Integer
    Function GetOrderByNumber(ByVal sOrderNumber As String) As IOrder
    Function OrdersByAccount(ByVal sAccountNumber As String) As List(Of IOrder)
    ''' <summary>
    ''' Indexed by position, so an index from IndexOfOrder can be passed straight back in.
    ''' </summary>
    Default Property Order(ByVal nIndex As Integer) As IOrder
    ReadOnly Property Orders() As List(Of IOrder)
    ReadOnly Property NumOrders() As Integer

End Interface
