' Symbol sources numbered implicitly, from 0 for portfolio through 2 for a symbol.
Imports System.Runtime.InteropServices

<Guid("A8D85016-E949-4D55-9463-469C50E2C7F6")>
Public Enum enuSymbolSource
    enuPortfolio
    enuSymbolList
    enuSymbol
End Enum
