Option Strict Off
Option Explicit On

Imports DrasaDex

' A volume spike: the bar trades twice the average volume of the term before it (three and four
' times are stronger), in the direction of the bar.
Public Class CPatternVolume
    Inherits CPatternTermBase

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        Dim fAverage As Single = 0
        For j As Integer = i - n To i - 1
            fAverage += oDP.Volume(j) / n
        Next
        If fAverage <= 0 OrElse oDP.Volume(i) < 2 * fAverage Then Return ""
        nDirection = If(oDP.Close(i) >= oDP.Open(i), enuPatternDirection.enuLongCurrent, enuPatternDirection.enuShortCurrent)
        nStrength = 1 - CInt(oDP.Volume(i) >= 3 * fAverage) - CInt(oDP.Volume(i) >= 4 * fAverage)
        Return Name
    End Function

End Class
