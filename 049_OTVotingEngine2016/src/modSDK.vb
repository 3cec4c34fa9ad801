Option Explicit On

Imports DrasaDex

' The registries of the plug-in libraries' plottables, filled by CVotingEngineLib.LoadPlugins:
' display name -> ProgId (RootNamespace.Class) and display name -> one instance for menus and settings.
Public Module modSDK

    Public gcolAllIndicators As New SortedList(StringComparer.OrdinalIgnoreCase)
    Public gcolAllSystems As New SortedList(StringComparer.OrdinalIgnoreCase)
    Public gcolAllMethods As New SortedList(StringComparer.OrdinalIgnoreCase)
    Public gcolAllIndicatorObjects As New SortedList(Of String, CIndicatorBase)(StringComparer.OrdinalIgnoreCase)
    Public gcolAllSystemObjects As New SortedList(Of String, CSystemBase)(StringComparer.OrdinalIgnoreCase)

End Module
