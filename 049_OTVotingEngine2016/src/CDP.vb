Option Explicit On

Imports DrasaDex

' The program's bar series (data provider) of a symbol in one period.
<System.Runtime.InteropServices.Guid(CDPClassId)>
Public Class CDP
    Inherits COTDPBase

    ' The spread of two series on the dates both have: each price is oDP1's (times fWeight1)
    ' combined with oDP2's (times fWeight2) by nOperation; the high and low are taken from the
    ' combined highs and lows, whichever is larger.
    Public Shared Function CreateSpreadDP(ByVal oDP1 As CNSDPBase, ByVal oDP2 As CNSDPBase, ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity,
                                          ByVal nOperation As enuSpreadOperation, ByVal fWeight1 As Single, ByVal fWeight2 As Single, ByVal oDPMgr As IOTDPMgr) As CDP
        Dim oDP As New CDP
        Dim lstDate As New List(Of Date), lstO As New List(Of Single), lstH As New List(Of Single), lstL As New List(Of Single), lstC As New List(Of Single), lstV As New List(Of Single)
        oDP.Initialize(sSymbol, "", "", nSymbolType, 0, Nothing, Nothing, oDPMgr, Nothing, Nothing)
        ' The spread takes the caller's periodicity but oDP1's compression, so both legs are
        ' expected to share oDP1's bar size.
        oDP.SetPeriod(nPeriodicity, oDP1.Compression)
        For i As Integer = 0 To oDP1.NumRec - 1
            ' oDP1 drives the walk. A bar of oDP1 is kept only when oDP2 has a record with exactly
            ' the same date, so a date missing from either series drops out of the spread.
            Dim j As Integer = oDP2.FindRecordByDate(oDP1.ArrDate(i))
            If j < 0 OrElse oDP2.ArrDate(j) <> oDP1.ArrDate(i) Then Continue For
            Dim fH As Single = Combine(nOperation, oDP1.ArrHigh(i) * fWeight1, oDP2.ArrHigh(j) * fWeight2)
            Dim fL As Single = Combine(nOperation, oDP1.ArrLow(i) * fWeight1, oDP2.ArrLow(j) * fWeight2)
            lstDate.Add(oDP1.ArrDate(i))
            lstO.Add(Combine(nOperation, oDP1.ArrOpen(i) * fWeight1, oDP2.ArrOpen(j) * fWeight2))
            lstC.Add(Combine(nOperation, oDP1.ArrClose(i) * fWeight1, oDP2.ArrClose(j) * fWeight2))
            ' The combined high can fall below the combined low under subtraction or division. For
            ' example, with SubtractionAB, highs 10 and 8 give fH = 2, while lows 9 and 5 give fL
            ' = 4. So the bar's high is the largest of fH, fL and the open and close just added,
            ' and the low on the next line is the smallest.
            lstH.Add(Math.Max(Math.Max(fH, fL), Math.Max(lstO(lstO.Count - 1), lstC(lstC.Count - 1))))
            lstL.Add(Math.Min(Math.Min(fH, fL), Math.Min(lstO(lstO.Count - 1), lstC(lstC.Count - 1))))
            ' Volume is not weighted: it is the smaller of the two legs' volumes on that date.
            lstV.Add(Math.Min(oDP1.ArrVolume(i), oDP2.ArrVolume(j)))
        Next
        ' The six lists grow together, one entry per matched date, so index k of each describes
        ' the same bar.
        oDP.SetPriceArr(lstDate.Count, lstO.ToArray(), lstH.ToArray(), lstL.ToArray(), lstC.ToArray(), lstV.ToArray(), lstDate.ToArray(), Nothing)
        oDP.PairDP1 = oDP1 : oDP.PairDP2 = oDP2
        oDP.SpreadOperation = nOperation : oDP.RightEdgePairWeight1 = fWeight1 : oDP.RightEdgePairWeight2 = fWeight2
        Return oDP
    End Function

    ''' <summary>
    ''' A zero divisor gives 0 rather than an infinity. For example, DivisionAB of 6 and 3 is 2, and
    ''' of 6 and 0 is 0. Any operation not listed returns the first leg's weighted value alone.
    ''' </summary>
    Private Shared Function Combine(ByVal nOperation As enuSpreadOperation, ByVal fA As Single, ByVal fB As Single) As Single
        Select Case nOperation
            Case enuSpreadOperation.Addition : Return fA + fB
            Case enuSpreadOperation.SubtractionAB : Return fA - fB
            Case enuSpreadOperation.SubtractionBA : Return fB - fA
            Case enuSpreadOperation.Multiplication : Return fA * fB
            Case enuSpreadOperation.DivisionAB : Return If(fB = 0, 0, fA / fB)
            Case enuSpreadOperation.DivisionBA : Return If(fA = 0, 0, fB / fA)
            Case Else : Return fA
        End Select
    End Function

End Class
