Public Class CDrawSettingsLineBase
    Inherits CDrawSettingsTimeframeBase
End Class
