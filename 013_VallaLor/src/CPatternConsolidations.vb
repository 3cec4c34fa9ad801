Option Strict Off
Option Explicit On

Imports DrasaDex

' A breakout of a consolidation: the bars of the term trade in a range of 5% of the price or less, and
' the bar closes over its top (long) or under its bottom (short); a range of 2% or less is stronger.
Public Class CPatternConsolidations
    Inherits CPatternTermBase

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {10}
        End Get
    End Property

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        Dim fHigh As Single = Highest(oDP, i - n, i - 1)
        Dim fLow As Single = Lowest(oDP, i - n, i - 1)
        If fLow <= 0 OrElse (fHigh - fLow) / fLow > 0.05F Then Return ""
        If oDP.Close(i) > fHigh Then
            nDirection = enuPatternDirection.enuLongCurrent
        ElseIf oDP.Close(i) < fLow Then
            nDirection = enuPatternDirection.enuShortCurrent
        Else
            Return ""
        End If
        nStrength = 2 - CInt((fHigh - fLow) / fLow <= 0.02F)
        Return Name
    End Function

End Class
