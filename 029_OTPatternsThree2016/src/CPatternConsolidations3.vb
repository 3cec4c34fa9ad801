Option Strict Off
Option Explicit On

' The consolidation breakout over a short, medium and long term range.
Public Class CPatternConsolidations3
    Inherits VallaLor.CPatternConsolidations

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {5, 10, 20}
        End Get
    End Property

End Class
