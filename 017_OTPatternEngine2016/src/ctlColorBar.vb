' Holds an array of solid brushes and an integer level, with no behavior of its own.
Option Explicit On
Option Strict On

Friend Class ctlColorBar
    Private mobjBars() As System.Drawing.SolidBrush
    Private mintLevel As Integer
End Class
