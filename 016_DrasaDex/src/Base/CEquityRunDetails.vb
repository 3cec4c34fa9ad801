Public Class CEquityRunDetails
End Class
