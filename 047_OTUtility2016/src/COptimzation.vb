Option Explicit On

' Optimization ranges: rows with Min, Max and Increment columns, one a parameter.
Public Class COptimzation

    ' How many runs the ranges make (the product of each parameter's steps); Integer.MinValue when a range is
    ' wrong (an increment not above 0, or a maximum below its minimum).
    Public Shared Function NumIterations(ByVal dv As DataView) As Integer
        Dim dSteps As Double = 1
        For Each oRow As DataRowView In dv
            Dim fMin As Double = CDbl(oRow("Min")), fMax As Double = CDbl(oRow("Max")), fIncrement As Double = CDbl(oRow("Increment"))
            If fIncrement <= 0 OrElse fMax < fMin Then Return Integer.MinValue
            dSteps *= Math.Floor((fMax - fMin) / fIncrement + 0.000001) + 1
        Next
        Return CInt(Math.Min(dSteps, Integer.MaxValue))
    End Function

End Class
