Option Strict Off
Option Explicit On

' The saucer over a short, medium and long term.
Public Class CPatternSaucer3
    Inherits VallaLor.CPatternSaucer

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {15, 30, 60}
        End Get
    End Property

End Class
