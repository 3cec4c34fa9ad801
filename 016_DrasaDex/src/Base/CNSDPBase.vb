Public Class CNSDPBase
End Class
