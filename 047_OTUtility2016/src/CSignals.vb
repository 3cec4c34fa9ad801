Option Explicit On

' A system's signals as it plots them on a chart (the signal list of CSignalsBase).
Public Class CSignals
    Inherits DrasaDex.CSignalsBase
End Class
