Option Strict Off
Option Explicit On

Imports DrasaDex

' A saucer (rounding bottom or top): over the term, the closes of the middle third sag under (or bulge
' over) those of the first and last thirds, and the bar's close regains the rim (the first third's
' average) it had not reached the bar before.
Public Class CPatternSaucer
    Inherits CPatternTermBase

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {30}
        End Get
    End Property

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        Dim k As Integer = n \ 3
        Dim fFirst As Single = AverageClose(oDP, i - n, i - n + k - 1)
        Dim fMiddle As Single = AverageClose(oDP, i - n + k, i - n + 2 * k - 1)
        Dim fLast As Single = AverageClose(oDP, i - n + 2 * k, i - 1)
        nStrength = 2
        If fMiddle < fFirst AndAlso fMiddle < fLast AndAlso oDP.Close(i) >= fFirst AndAlso oDP.Close(i - 1) < fFirst Then
            nDirection = enuPatternDirection.enuLongCurrent
        ElseIf fMiddle > fFirst AndAlso fMiddle > fLast AndAlso oDP.Close(i) <= fFirst AndAlso oDP.Close(i - 1) > fFirst Then
            nDirection = enuPatternDirection.enuShortCurrent
        Else
            Return ""
        End If
        Return Name
    End Function

End Class
