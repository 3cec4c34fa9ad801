' Trading session kinds where enuInvalid takes 0, so a fresh variable holds it.
Imports System.Runtime.InteropServices

<Guid("E4D32A6D-33E0-4F69-BE62-BB6B4CBEF472")>
Public Enum enuTradingSession
    enuInvalid
    enuRTH 'regular trading hours
    enuPreMarket
    enuPostMarket
End Enum
