Option Strict Off
Option Explicit On

' The volume spike over a short, medium and long term average.
Public Class CPatternVolume3
    Inherits VallaLor.CPatternVolume

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {10, 20, 50}
        End Get
    End Property

End Class
