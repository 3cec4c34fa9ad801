Option Strict Off
Option Explicit On

' The support or resistance break over a short, medium and long term.
Public Class CPatternSupportResistance3
    Inherits VallaLor.CPatternSupportResistance

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {15, 30, 60}
        End Get
    End Property

End Class
