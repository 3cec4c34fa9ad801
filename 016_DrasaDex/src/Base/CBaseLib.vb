Public Class CBaseLib
End Class
