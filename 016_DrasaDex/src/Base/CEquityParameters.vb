Public Class CEquityParameters
End Class
