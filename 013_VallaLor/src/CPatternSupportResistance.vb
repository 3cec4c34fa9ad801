Option Strict Off
Option Explicit On

Imports DrasaDex

' A break of support or resistance: the term's highest high was met again (within 1%) by another bar
' of the term, and the bar closes over it for the first time (long); the mirror under a lowest low met
' twice (short).
Public Class CPatternSupportResistance
    Inherits CPatternTermBase

    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {30}
        End Get
    End Property

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        Dim fHigh As Single = Highest(oDP, i - n, i - 1)
        Dim fLow As Single = Lowest(oDP, i - n, i - 1)
        Dim nHighTouches, nLowTouches As Integer
        For j As Integer = i - n To i - 1
            If oDP.High(j) >= fHigh * 0.99F AndAlso (j = i - n OrElse oDP.High(j - 1) < fHigh * 0.99F) Then nHighTouches += 1
            If oDP.Low(j) <= fLow * 1.01F AndAlso (j = i - n OrElse oDP.Low(j - 1) > fLow * 1.01F) Then nLowTouches += 1
        Next
        nStrength = 3
        If nHighTouches >= 2 AndAlso oDP.Close(i) > fHigh AndAlso oDP.Close(i - 1) <= fHigh Then
            nDirection = enuPatternDirection.enuLongCurrent
        ElseIf nLowTouches >= 2 AndAlso oDP.Close(i) < fLow AndAlso oDP.Close(i - 1) >= fLow Then
            nDirection = enuPatternDirection.enuShortCurrent
        Else
            Return ""
        End If
        Return Name
    End Function

End Class
