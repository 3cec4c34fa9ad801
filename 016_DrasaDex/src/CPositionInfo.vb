Option Explicit On

' Position of a trade plan as the trade-plan manager and trade conditions hand it on (no member is read yet).
Public Class CPositionInfo
End Class
