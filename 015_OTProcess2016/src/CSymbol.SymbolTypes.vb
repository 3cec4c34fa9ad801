Option Strict Off
Option Explicit On

Imports DrasaDex

' The rest of CSymbol: the order the symbol types are tried in when a symbol's type is not known,
' and where the object was made (CSymbolMgr.SymbolStackTrace, kept while gbTraceData is set).
Partial Public Class CSymbol

    Private Shared ReadOnly manSymbolTypes() As enuSymbolType = {enuSymbolType.enuSymbolTypeStock, enuSymbolType.enuSymbolTypeIndex,
        enuSymbolType.enuSymbolTypeGroup, enuSymbolType.enuSymbolTypeFund, enuSymbolType.enuSymbolTypeFuture, enuSymbolType.enuSymbolTypeForex,
        enuSymbolType.enuSymbolTypeCommodity, enuSymbolType.enuSymbolTypeStockSpread, enuSymbolType.enuSymbolTypeFutureSpread}
    Private Shared ReadOnly mnNumSymbolTypes As Integer = manSymbolTypes.Length
    Friend moStackTrace As StackTrace

    Public Sub New()
        If gbTraceData Then moStackTrace = New StackTrace(True)
    End Sub

End Class
