Option Explicit On
Option Strict On

Imports DrasaDex

' The language's futures indicators (026 SeasonalityFutures, COTIndex, COTNetLongs).
' Seasonality: for each bar, the average percentage move of the close over the next Periods bars
' that the series made from the same calendar date in each of the prior Years years.
Public Class CSeasonalityIndicator
    Inherits CLibIndicator
    Public Sub New()
        Define("Seasonality", "SEAFUT", False, New String() {"Years", "Periods"}, New Single() {5, 20}, New String() {"Seasonality"}, New Single() {0})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim afOut(o.NumRec - 1) As Single, bAny As Boolean
        For i = 0 To o.NumRec - 1
            Dim fSum As Single = 0, nCount As Integer = 0
            For y = 1 To P(0)
                Dim j As Integer = o.FindRecordByDate(o.Date(i).AddYears(-y))
                If j >= 0 AndAlso j + P(1) < i AndAlso o.Close(j) <> 0 Then
                    fSum += 100.0F * (o.Close(j + P(1)) - o.Close(j)) / o.Close(j) : nCount += 1
                End If
            Next
            If nCount > 0 Then afOut(i) = fSum / nCount : bAny = True
        Next
        aLines = {afOut}
        Return bAny
    End Function
End Class

' Commitments of Traders indicators: the net long position of the commercials per bar, as the series
' keeps it in its COT net-long calculation (filled from the commodity's COT reports), and the COT
' index, where that position stands between its lowest (0) and highest (100) of the last Periods bars.
Public Class CCOTNetLongs
    Inherits CLibIndicator
    Public Sub New()
        Define("COT Net Longs", "COT_NET", False, New String() {}, New Single() {}, New String() {"Net Longs"}, New Single() {0})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim af() As Single = NetLongs(o)
        aLines = {af}
        Return af IsNot Nothing
    End Function
    Friend Shared Function NetLongs(o As CNSDPBase) As Single()
        Dim oDP As COTDPBase = TryCast(o, COTDPBase)
        If oDP Is Nothing Then Return Nothing
        Dim af() As Single = oDP.GetDPCalculation(enuDPCalculationType.enuDPCalculationTypeCOTNetLongData, enuTerm.enuTermNone, Nothing).ArraySingleData(0)
        If af Is Nothing OrElse af.Length < o.NumRec Then Return Nothing
        Return af
    End Function
End Class

Public Class CCOTIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("COT Index", "COT_INDEX", False, New String() {"Periods"}, New Single() {26}, New String() {"COT Index"}, New Single() {20, 80})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim afNet() As Single = CCOTNetLongs.NetLongs(o)
        If afNet Is Nothing OrElse P(0) < 1 Then Return False
        Dim afOut(o.NumRec - 1) As Single
        For i = P(0) - 1 To o.NumRec - 1
            Dim fMin As Single = Single.MaxValue, fMax As Single = Single.MinValue
            For j = i - P(0) + 1 To i
                fMin = Math.Min(fMin, afNet(j)) : fMax = Math.Max(fMax, afNet(j))
            Next
            afOut(i) = If(fMax > fMin, 100.0F * (afNet(i) - fMin) / (fMax - fMin), 50.0F)
        Next
        aLines = {afOut}
        Return True
    End Function
End Class
