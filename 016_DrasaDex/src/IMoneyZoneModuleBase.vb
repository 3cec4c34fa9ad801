' Declares a module that is initialised with a parent handle and a flag for loading its settings.
' It then shows its UI for an instrument or analyses an instrument, where bReloadData asks for the
' data to be reloaded, until Dispose is called.
Option Explicit On
<System.Runtime.InteropServices.Guid("2148485F-F7D2-4F74-8687-B0CD0079C67A")>
Public Interface IMoneyZoneModuleBase

    'UICOMPLETED
    Sub Initialize(ByVal nParentHandle As Integer, ByVal bLoadSettings As Boolean)

    'UICOMPLETED
    Sub ShowUI(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    'UICOMPLETED
    Sub Dispose()

    'UICOMPLETED
    Sub Analyze(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bReloadData As Boolean)

End Interface
