Option Strict Off
Option Explicit On

Imports DrasaDex

' A Fibonacci retracement: after the term's swing up (its low before its high) the bar pulls back to
' the 38.2%, 50% or 61.8% level of the swing and closes up off it (long); the mirror after a swing down
' (short). The deeper the level, the stronger.
Public Class CPatternFibonacci
    Inherits CPatternTermBase

    Private Shared ReadOnly mafLevels() As Single = {0.382F, 0.5F, 0.618F}

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        Dim nHigh As Integer = i - n
        Dim nLow As Integer = i - n
        For j As Integer = i - n To i - 1
            If oDP.High(j) > oDP.High(nHigh) Then nHigh = j
            If oDP.Low(j) < oDP.Low(nLow) Then nLow = j
        Next
        Dim fSwing As Single = oDP.High(nHigh) - oDP.Low(nLow)
        If fSwing <= 0 Then Return ""
        For l As Integer = mafLevels.Length - 1 To 0 Step -1
            Dim fLevel As Single = If(nLow < nHigh, oDP.High(nHigh) - mafLevels(l) * fSwing, oDP.Low(nLow) + mafLevels(l) * fSwing)
            If oDP.Low(i) <= fLevel AndAlso oDP.High(i) >= fLevel Then
                If nLow < nHigh AndAlso oDP.Close(i) > fLevel AndAlso oDP.Close(i) > oDP.Open(i) Then
                    nDirection = enuPatternDirection.enuLongCurrent
                ElseIf nHigh < nLow AndAlso oDP.Close(i) < fLevel AndAlso oDP.Close(i) < oDP.Open(i) Then
                    nDirection = enuPatternDirection.enuShortCurrent
                Else
                    Return ""
                End If
                nStrength = l + 1
                Return Name
            End If
        Next
        Return ""
    End Function

End Class
