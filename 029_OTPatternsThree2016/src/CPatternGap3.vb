Option Strict Off
Option Explicit On

' The gap over one bar, a week's and a month's range: a gap clearing the longer ranges (a breakaway gap) is stronger.
Public Class CPatternGap3
    Inherits VallaLor.CPatternGap

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {1, 5, 20}
        End Get
    End Property

End Class
