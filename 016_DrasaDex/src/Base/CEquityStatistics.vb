Public Class CEquityStatistics
End Class
