' Declares a store of routes keyed by route name, with add, remove, lookup through the default
' indexer, the default route, and all routes as an array.
Imports System.Runtime.InteropServices

<Guid("1669FACE-C0F3-430C-8D1A-FC3F9BD58E68")> _
Public Interface IRouteCollection

    Sub ClearRoutes()
    Sub RemoveRoute(ByVal sRouteName As String)
    Function ContainsRoute(ByVal sRouteName As String) As Boolean
    Sub AddRoute(ByVal sRouteName As String, ByVal oRoute As IRoute)
    ''' <summary>
    ''' Default property, so oRoutes("name") reads the route stored under that name.
    ''' </summary>
    Default Property Route(sRouteName As String) As IRoute
    ReadOnly Property DefaultRoute() As IRoute
    ReadOnly Property Routes() As IRoute()
    ReadOnly Property NumRoutes() As Integer

End Interface
