' Declares the lifecycle of a pair-trading module: it is initialized with a parent window handle
' and an option to load settings, then shown, asked to analyze an instrument and given a bar count
' to display, and finally disposed.
Imports System.Runtime.InteropServices

<Guid("DA9EAB99-7054-4F5D-92B3-79F252203B55")> _
Public Interface IPairTraderModuleBase

    Sub Initialize(ByVal nParentHandle As Integer, ByVal bLoadSettings As Boolean)
    Sub ShowUI()
    Sub Dispose()
    Sub Analyze(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, bReloadData As Boolean)
    Sub SetNumBarsDisplayed(nNumBars As Integer)

End Interface
