' A trading system: its subclass places entry signals on a bar series.
Public MustInherit Class CSystemBase
    Inherits CPlottableBase

    Public MustOverride Sub CreatePlot(oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotBase)
    Public MustOverride Sub CreateSignals(nStartRec As Integer, nEndRec As Integer, oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase)
    Public MustOverride Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer

    ' Runs the system over all bars of oDP into oSignals, which then yields the trades (GetNextTrade).
    Public Function RunSignals(oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase) As Boolean
        If Not AdjustDP(oDP) Then Return False
        oSignals.Clear()
        oSignals.DP = oDP
        CreateSignals(0, oDP.NumRec - 1, oDP, oSignals, oIndicators)
        Return oSignals.NumSignals > 0
    End Function

End Class
