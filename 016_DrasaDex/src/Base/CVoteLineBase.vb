Public Class CVoteLineBase
End Class
