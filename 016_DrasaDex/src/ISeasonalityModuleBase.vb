' Declares the lifecycle of a seasonality module: it is initialized with a parent handle, loads
' settings, shows a UI for an instrument, analyzes it and is disposed, with options for a
' market-relative view and a reference symbol.
Imports System.Runtime.InteropServices

<Guid("7765F73B-9CA5-45CF-B120-15750F1799A3")> _
Public Interface ISeasonalityModuleBase

    Sub Initialize(nParentHandle As Integer)
    Sub LoadSettings()
    Sub ShowUI(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType)
    Sub Dispose()
    Sub Analyze(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, bReloadData As Boolean)
    Property MarketRelative As Boolean
    Property ReferenceSymbol As String

End Interface
