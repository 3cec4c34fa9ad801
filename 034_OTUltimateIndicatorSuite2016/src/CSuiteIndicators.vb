Option Explicit On
Option Strict On

Imports DrasaDex
Imports OTIndi2016

' The suite's indicators (library 202): each computes through the indicator library it is handed.
Public MustInherit Class CSuiteIndicator
    Inherits CLibIndicator
    Public Overrides Property LibraryID As Integer = CSystemsLib.gnLibraryID
End Class

' Double smoothed stochastic: the stochastic of the closes over Range Periods, smoothed by an EMA,
' then the stochastic of that over Range Periods, smoothed again. The trigger (short side) is the
' line one bar earlier.
Public Class CIndicatorDoubleStochastic
    Inherits CSuiteIndicator
    Public Sub New()
        Define("Double Stochastic", "DStoch", False, New String() {"Periods Range", "Periods EMA"}, New Single() {10, 3}, New String() {"DStoch", "Trigger"}, New Single() {20, 80})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim afK(), afD(), afFirst(), afDS() As Single
        If Not x.indStochastic(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), 1, 1, afK, afD) OrElse Not x.indExpMovAvg(0, o.NumRec, afK, P(1), afFirst) Then Return False
        If Not x.indStochastic(0, o.NumRec, afFirst, afFirst, afFirst, P(0), 1, 1, afK, afD) OrElse Not x.indExpMovAvg(0, o.NumRec, afK, P(1), afDS) Then Return False
        Dim afTrigger(afDS.Length - 1) As Single
        For i = 1 To afDS.Length - 1 : afTrigger(i) = afDS(i - 1) : Next
        aLines = {afDS, afTrigger}
        Return True
    End Function
End Class

' Hull moving average: the weighted average over the square root of Periods of
' 2 * WMA(Periods / 2) - WMA(Periods).
Public Class CIndicatorHullMA
    Inherits CSuiteIndicator
    Public Sub New()
        Define("Hull Moving Average", "HullMA", True, New String() {"Periods"}, New Single() {20}, New String() {"Hull MA"})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim afHalf(), afFull(), afHull() As Single
        If Not x.indWeightedMovAvg(0, o.NumRec, o.ArrClose, Math.Max(1, P(0) \ 2), afHalf) OrElse Not x.indWeightedMovAvg(0, o.NumRec, o.ArrClose, P(0), afFull) Then Return False
        Dim afRaw(afFull.Length - 1) As Single
        For i = 0 To afRaw.Length - 1 : afRaw(i) = 2 * afHalf(i) - afFull(i) : Next
        If Not x.indWeightedMovAvg(0, o.NumRec, afRaw, Math.Max(1, CInt(Math.Sqrt(P(0)))), afHull) Then Return False
        aLines = {afHull}
        Return True
    End Function
End Class

' Mansfield relative strength: the close relative to the reference symbol's, in percent above or
' below its own average over Periods.
Public Class CIndicatorMansfieldRelPerf
    Inherits CSuiteIndicator
    Private Shared ReadOnly moCache As New CCustomDataCache
    Public Sub New()
        Define("Mansfield Relative Strength", "MRPS", False, New String() {"Periods"}, New Single() {52}, New String() {"Mansfield RS"}, New Single() {0})
        AddParameter("Symbol", enuParamType.enuParamTypeString, 0, "$SPX")
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim afRef = moCache.GetData(o, masParamValueString(1), "", "", enuSymbolType.enuSymbolTypeIndex, CCustomDataCache.enuField.fldClose)
        If afRef Is Nothing Then Return False
        Dim afRP(o.NumRec - 1) As Single, afAvg() As Single
        For i = 0 To o.NumRec - 1
            If afRef(i) <> 0 Then afRP(i) = o.Close(i) / afRef(i)
        Next
        If Not x.indSimpleMovAvg(0, o.NumRec, afRP, P(0), afAvg) Then Return False
        Dim afMRS(o.NumRec - 1) As Single
        For i = 0 To o.NumRec - 1
            If afAvg(i) <> 0 Then afMRS(i) = (afRP(i) / afAvg(i) - 1) * 100
        Next
        aLines = {afMRS}
        Return True
    End Function
End Class
