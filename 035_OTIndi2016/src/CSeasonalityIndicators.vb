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

' Commitments of Traders indicators: the series hold no COT report data and no part of the program
' supplies it, so these find nothing to compute and say so (False), which the language reports as a
' failed function.
Public Class CCOTNetLongs
    Inherits CLibIndicator
    Public Sub New()
        Define("COT Net Longs", "COT_NET", False, New String() {}, New Single() {}, New String() {"Net Longs"}, New Single() {0})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Return False
    End Function
End Class

Public Class CCOTIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("COT Index", "COT_INDEX", False, New String() {"Periods"}, New Single() {26}, New String() {"COT Index"}, New Single() {20, 80})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Return False
    End Function
End Class
