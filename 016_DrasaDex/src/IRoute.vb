' Declares an order route as a name plus flags telling which order types, time-in-force choices
' and instrument kinds it accepts. The two IsAllowable functions answer, for one order type or
' time-in-force value, whether the route accepts it. DefaultRoute marks whether this route is the
' default.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("8FEA4F24-D7BE-4E38-87FA-6B460FEFEDD4")> _
Public Interface IRoute

    ''' <summary>
    ''' Answers for a single enum value, where the Allow flags below each cover a single kind.
    ''' </summary>
    Function IsAllowableOrderType(ByVal nOrderType As IOrder.enuOrderType) As Boolean
    Function IsAllowableTIF(ByVal nTimeInForce As IOrder.enuTimeInForce) As Boolean
    Property AllowDay() As Boolean
    Property AllowDayPlus() As Boolean 'added 5/17/2012
    Property AllowGTC() As Boolean
    Property AllowIOC() As Boolean
    Property AllowMarket() As Boolean
    Property AllowMOC() As Boolean
    Property AllowMOO() As Boolean
    Property AllowOptions() As Boolean
    Property AllowFutures() As Boolean
    Property AllowPref() As Boolean
    Property AllowReplace() As Boolean
    Property AllowStop() As Boolean
    Property AllowStopLimit() As Boolean
    Property AllowTimeTriggered() As Boolean
    Property AllowTrailingStop() As Boolean
    ''' <summary>
    ''' A Boolean flag here, whereas IRouteCollection.DefaultRoute returns the route object itself.
    ''' </summary>
    Property DefaultRoute() As Boolean
    Property Name() As String

End Interface
