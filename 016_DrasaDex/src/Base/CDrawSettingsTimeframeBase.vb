Public Class CDrawSettingsTimeframeBase
    Inherits CDrawSettingsBase
End Class
