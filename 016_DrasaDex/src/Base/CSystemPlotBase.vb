Public Class CSystemPlotBase
End Class
