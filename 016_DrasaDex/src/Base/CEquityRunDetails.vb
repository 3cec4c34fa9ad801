' State of a portfolio-simulation run as it steps through the orders.
Public Class CEquityRunDetails
    Public dCurrentEquity As Double
End Class
