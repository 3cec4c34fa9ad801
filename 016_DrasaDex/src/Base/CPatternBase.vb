Public Class CPatternBase
End Class
