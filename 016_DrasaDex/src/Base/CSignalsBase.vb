Public Class CSignalsBase
End Class
