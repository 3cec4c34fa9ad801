Public Class CPlottableBase
End Class
