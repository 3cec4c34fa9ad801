Option Explicit On

' Position of a trade plan as the trade-plan manager and trade conditions hand it on; the option P/L curves
' (035 CCalc_OptionPLCurves) value it: what it holds (stock, or an option's side, strike and expiration) and how many
' (negative when short).
Public Class CPositionInfo
    Public Property SymbolType As enuSymbolType = enuSymbolType.enuSymbolTypeStock
    Public Property Quantity As Integer
    Public Property [Call] As Boolean
    Public Property StrikePrice As Single
    Public Property ExpirationDate As Date
End Class
