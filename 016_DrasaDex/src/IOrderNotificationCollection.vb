' Declares a store of order notifications keyed by account, symbol, country, exchange, symbol type
' and date together. Removal, lookup, existence checks and the default indexer all take those same
' six values, so a caller must supply every one of them to address a single notification.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("8154DC42-77CE-4A4F-9C02-0908441431FC")> _
Public Interface IOrderNotificationCollection

    Sub ClearNotifications()
    Sub RemoveNotification(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date)
    Function ContainsNotification(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date) As Boolean
    Sub AddNotification(ByVal oNotification As IOrderNotification)
    ''' <summary>
    ''' Returns an array rather than a List, as does Notifications below.
    ''' </summary>
    Function NotificationsByAccount(ByVal sAccountName As String) As IOrderNotification()
    ''' <summary>
    ''' Default indexer keyed by all six fields, so oNotes(acct, sym, ctry, exch, typ, dt) reads one
    ''' entry.
    ''' </summary>
    Default Property Notification(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date) As IOrderNotification
    ReadOnly Property Notifications() As IOrderNotification()
    ReadOnly Property NumNotifications() As Integer

End Interface
