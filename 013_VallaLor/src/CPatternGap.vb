Option Strict Off
Option Explicit On

Imports DrasaDex

' A gap: the bar's low clears the highs of the bars of the term before it (long), or its high stays
' under their lows (short); a gap of 1% and of 3% of the price is stronger.
Public Class CPatternGap
    Inherits CPatternTermBase

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {1}
        End Get
    End Property

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        Dim fHigh As Single = Highest(oDP, i - n, i - 1)
        Dim fLow As Single = Lowest(oDP, i - n, i - 1)
        Dim fGap As Single
        If oDP.Low(i) > fHigh Then
            nDirection = enuPatternDirection.enuLongCurrent : fGap = (oDP.Low(i) - fHigh) / fHigh
        ElseIf oDP.High(i) < fLow Then
            nDirection = enuPatternDirection.enuShortCurrent : fGap = (fLow - oDP.High(i)) / fLow
        Else
            Return ""
        End If
        nStrength = 1 - CInt(fGap >= 0.01F) - CInt(fGap >= 0.03F)
        Return Name
    End Function

End Class
