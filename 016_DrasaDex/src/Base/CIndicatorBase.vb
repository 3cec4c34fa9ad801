Public MustInherit Class CIndicatorBase
    Inherits CPlottableBase
End Class
