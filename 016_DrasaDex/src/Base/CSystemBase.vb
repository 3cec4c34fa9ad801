Public MustInherit Class CSystemBase
    Inherits CPlottableBase
End Class
