Imports DrasaDex

' Hit tests and clipping of the chart drawing tools (014), in device or user units as the caller passes them.
Public Module modGraphUtils

    ' The colour that stands out on nBackColor (OLE BGR): its RGB inverted.
    Public Function HighLightColor(ByVal nBackColor As Integer) As Integer
        Return (Not nBackColor) And &HFFFFFF
    End Function

    Public Function PointInRect(ByVal oPoint As TypePoint, ByVal oCorner1 As TypePoint, ByVal oCorner2 As TypePoint, ByVal bInclusive As Boolean) As Boolean
        Dim dMinX As Double = Math.Min(oCorner1.dX, oCorner2.dX), dMaxX As Double = Math.Max(oCorner1.dX, oCorner2.dX)
        Dim dMinY As Double = Math.Min(oCorner1.dY, oCorner2.dY), dMaxY As Double = Math.Max(oCorner1.dY, oCorner2.dY)
        If bInclusive Then Return oPoint.dX >= dMinX AndAlso oPoint.dX <= dMaxX AndAlso oPoint.dY >= dMinY AndAlso oPoint.dY <= dMaxY
        Return oPoint.dX > dMinX AndAlso oPoint.dX < dMaxX AndAlso oPoint.dY > dMinY AndAlso oPoint.dY < dMaxY
    End Function

    ' Where the line through oP1 and oP2 (unbounded) enters and leaves the rectangle; False when it misses it.
    Public Function IntersectLineRect(ByVal oP1 As TypePoint, ByVal oP2 As TypePoint, ByVal oCorner1 As TypePoint, ByVal oCorner2 As TypePoint, ByRef oIntersect1 As TypePoint, ByRef oIntersect2 As TypePoint) As Boolean
        Dim dDX As Double = oP2.dX - oP1.dX, dDY As Double = oP2.dY - oP1.dY
        If dDX = 0 AndAlso dDY = 0 Then Return False
        Dim dT0 As Double = Double.NegativeInfinity, dT1 As Double = Double.PositiveInfinity
        If Not Clip(dDX, oP1.dX, Math.Min(oCorner1.dX, oCorner2.dX), Math.Max(oCorner1.dX, oCorner2.dX), dT0, dT1) Then Return False
        If Not Clip(dDY, oP1.dY, Math.Min(oCorner1.dY, oCorner2.dY), Math.Max(oCorner1.dY, oCorner2.dY), dT0, dT1) Then Return False
        oIntersect1 = New TypePoint With {.dX = oP1.dX + dT0 * dDX, .dY = oP1.dY + dT0 * dDY}
        oIntersect2 = New TypePoint With {.dX = oP1.dX + dT1 * dDX, .dY = oP1.dY + dT1 * dDY}
        Return True
    End Function

    ' Narrows [dT0, dT1] of p = dStart + t * dD to dMin <= p <= dMax.
    Private Function Clip(ByVal dD As Double, ByVal dStart As Double, ByVal dMin As Double, ByVal dMax As Double, ByRef dT0 As Double, ByRef dT1 As Double) As Boolean
        If dD = 0 Then Return dStart >= dMin AndAlso dStart <= dMax
        Dim dA As Double = (dMin - dStart) / dD, dB As Double = (dMax - dStart) / dD
        dT0 = Math.Max(dT0, Math.Min(dA, dB)) : dT1 = Math.Min(dT1, Math.Max(dA, dB))
        Return dT0 <= dT1
    End Function

    ' True when (fX, fY) is within fTolerance of the unbounded line through the two points.
    Public Function PointOnLine(ByVal fX As Single, ByVal fY As Single, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fTolerance As Single) As Boolean
        Dim dLen As Double = Math.Sqrt((fX2 - fX1) ^ 2 + (fY2 - fY1) ^ 2)
        If dLen = 0 Then Return Math.Abs(fX - fX1) <= fTolerance AndAlso Math.Abs(fY - fY1) <= fTolerance
        Return Math.Abs((fX2 - fX1) * (fY1 - fY) - (fX1 - fX) * (fY2 - fY1)) / dLen <= fTolerance
    End Function

    ' True when (fX, fY) is within fTolerance of the segment between the two points.
    Public Function PointOnSegment(ByVal fX As Single, ByVal fY As Single, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fTolerance As Single) As Boolean
        Dim dDX As Double = fX2 - fX1, dDY As Double = fY2 - fY1, dLen2 As Double = dDX * dDX + dDY * dDY
        Dim dT As Double = If(dLen2 = 0, 0, Math.Max(0, Math.Min(1, ((fX - fX1) * dDX + (fY - fY1) * dDY) / dLen2)))
        Return Math.Sqrt((fX - (fX1 + dT * dDX)) ^ 2 + (fY - (fY1 + dT * dDY)) ^ 2) <= fTolerance
    End Function

    ' True when (fX, fY) is within fTolerance of the ellipse inscribed in the box (fX1, fY1)-(fX2, fY2).
    Public Function PointOnArc(ByVal fX As Single, ByVal fY As Single, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fTolerance As Single) As Boolean
        Dim dA As Double = Math.Abs(fX2 - fX1) / 2, dB As Double = Math.Abs(fY2 - fY1) / 2
        If dA = 0 OrElse dB = 0 Then Return PointOnSegment(fX, fY, fX1, fY1, fX2, fY2, fTolerance)
        Dim dR As Double = Math.Sqrt(((fX - (fX1 + fX2) / 2) / dA) ^ 2 + ((fY - (fY1 + fY2) / 2) / dB) ^ 2)
        Return Math.Abs(dR - 1) * Math.Min(dA, dB) <= fTolerance
    End Function

End Module
