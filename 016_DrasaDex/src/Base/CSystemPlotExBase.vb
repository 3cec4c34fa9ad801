Public Class CSystemPlotExBase
    Inherits CSystemPlotBase
End Class
