Option Strict Off
Option Explicit On

' The trend line break over a short, medium and long term's pivots.
Public Class CPatternTrendlines3
    Inherits VallaLor.CPatternTrendlines

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {10, 20, 50}
        End Get
    End Property

End Class
