Option Strict Off
Option Explicit On

Imports DrasaDex

' A trend line break: the line through the term's last two falling pivot highs, which the bar closes
' over after the bar before closed under it (long); the mirror through two rising pivot lows (short).
Public Class CPatternTrendlines
    Inherits CPatternTermBase

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        Dim nH1, nH2, nL1, nL2 As Integer
        nH1 = -1 : nH2 = -1 : nL1 = -1 : nL2 = -1
        For j As Integer = i - n + 1 To i - 2
            If oDP.High(j) > oDP.High(j - 1) AndAlso oDP.High(j) >= oDP.High(j + 1) Then nH1 = nH2 : nH2 = j
            If oDP.Low(j) < oDP.Low(j - 1) AndAlso oDP.Low(j) <= oDP.Low(j + 1) Then nL1 = nL2 : nL2 = j
        Next
        nStrength = 2
        If nH1 >= 0 AndAlso oDP.High(nH2) < oDP.High(nH1) AndAlso CrossesLine(oDP, i, nH1, oDP.High(nH1), nH2, oDP.High(nH2)) > 0 Then
            nDirection = enuPatternDirection.enuLongCurrent
        ElseIf nL1 >= 0 AndAlso oDP.Low(nL2) > oDP.Low(nL1) AndAlso CrossesLine(oDP, i, nL1, oDP.Low(nL1), nL2, oDP.Low(nL2)) < 0 Then
            nDirection = enuPatternDirection.enuShortCurrent
        Else
            Return ""
        End If
        Return Name
    End Function

    ' 1 where bar i closes over the line through (n1, f1) and (n2, f2) after bar i - 1 closed on or under
    ' it, -1 for the mirror, else 0.
    Private Shared Function CrossesLine(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n1 As Integer, ByVal f1 As Single, ByVal n2 As Integer, ByVal f2 As Single) As Integer
        Dim fSlope As Single = (f2 - f1) / (n2 - n1)
        Dim fNow As Single = f2 + (i - n2) * fSlope
        Dim fBefore As Single = fNow - fSlope
        If oDP.Close(i) > fNow AndAlso oDP.Close(i - 1) <= fBefore Then Return 1
        If oDP.Close(i) < fNow AndAlso oDP.Close(i - 1) >= fBefore Then Return -1
        Return 0
    End Function

End Class
