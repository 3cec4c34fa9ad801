Option Strict Off
Option Explicit On

' The Fibonacci retracement over a short, medium and long term swing.
Public Class CPatternFibonacci3
    Inherits VallaLor.CPatternFibonacci

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {10, 20, 50}
        End Get
    End Property

End Class
