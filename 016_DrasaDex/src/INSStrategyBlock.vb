Option Explicit On

' A strategy block as the chart and the debug menu see it: when its settings changed, and its plot
' (stops, signals) over a series.
<System.Runtime.InteropServices.Guid(INSStrategyBlockGUID)>
Public Interface INSStrategyBlock
    ReadOnly Property SettingsDate() As Date
    Sub Plot(ByVal sStrategy As String, ByVal sPlot As String, ByVal oDP As CNSDPBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nStartRec As Integer, ByVal nNumRec As Integer,
             ByVal oSymbol As INSSymbol, ByVal oSignals As INSVotingSignals, ByVal oSystemPlot As IOTSystemPlot, ByVal oDisplaySettings As Object, ByRef tSettings As TypeAnalyzeSettings)
End Interface
