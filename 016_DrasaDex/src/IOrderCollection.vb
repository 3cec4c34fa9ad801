' Declares a keyed store of orders that is looked up by order number, by token, by account, by
' symbol or by underlyer. Callers add orders under an order number and read them back through the
' default indexer, the filter functions or the whole list. Some queries return lists, and others
' fill ByRef arrays for older callers that need plain arrays. Option Strict Off permits late
' binding and implicit narrowing conversions in this file.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The Guid fixes the COM identity of this interface, so changing it breaks COM clients already
''' bound to it.
''' </summary>
<Guid("7F0A135A-EF16-44B5-9CFA-A8CE804E6ABE")> _
Public Interface IOrderCollection

    Sub ClearOrders()
    Sub RemoveOrder(ByVal sOrderNumber As String)
    Function ContainsOrder(ByVal sOrderNumber As String) As Boolean
    Function ContainsOrders(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As Boolean
    ''' <summary>
    ''' Differs from ContainsOrders only in the name, which ties the match to an underlying symbol
    ''' rather than the order's own symbol.
    ''' </summary>
    Function ContainsOrdersByUnderlyer(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As Boolean
    Sub AddOrder(ByVal sOrderNumber As String, ByVal oOrder As IOrder)
    Function OrdersByAccount(ByVal sAccountName As String) As List(Of IOrder)
    Function OrderByToken(ByVal sOrderToken As String) As IOrder
    Function OrdersBySymbol(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of IOrder)
    ''' <summary>
    ''' This overload takes only account, symbol and country, with no exchange or symbol type, so it
    ''' can match more orders than the five-argument form.
    ''' </summary>
    Function OrdersBySymbol(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String) As List(Of IOrder)
    Function OrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of IOrder)
    Function ExecutedOrdersByUnderlyer(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, dStartDate As Date) As List(Of IOrder)
    ''' <summary>
    ''' Fills the ByRef array instead of returning a List, so callers that cannot consume a generic
    ''' List can still get the orders.
    ''' </summary>
    Function OrdersVB6(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef aoOrders() As IOrder) As Integer
    ''' <summary>
    ''' The four ByRef arrays are parallel: the same index in each describes one symbol, its
    ''' country, its exchange and its symbol type.
    ''' </summary>
    Function GetSymbols(sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer 'added 4/27/18
    ''' <summary>
    ''' Because this is the default property, a call such as oOrders("A1") means the same as
    ''' oOrders.Order("A1").
    ''' </summary>
    Default Property Order(ByVal sOrderNumber As String) As IOrder
    ReadOnly Property Orders() As List(Of IOrder)
    ReadOnly Property NumOrders() As Integer

End Interface
