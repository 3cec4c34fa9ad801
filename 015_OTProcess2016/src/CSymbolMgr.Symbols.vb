Option Strict Off
Option Explicit On

' The rest of CSymbolMgr: the open CSymbol objects.
Partial Public Class CSymbolMgr

    Private mcolSymbols As List(Of CSymbol)

End Class
