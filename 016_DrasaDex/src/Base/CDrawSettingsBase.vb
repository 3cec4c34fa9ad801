Public Class CDrawSettingsBase
End Class
