' An indicator: its subclass computes values over a bar series through the indicator library.
Public MustInherit Class CIndicatorBase
    Inherits CPlottableBase

    Public Overridable Property HeatMap As Boolean
    Public Overridable Property SupportsHeatmap As Boolean
    Public Overridable Property Cloud As Boolean
    Public Overridable Property HeatmapParameterIndex As Integer = -1
    Public Overridable Property HeatmapParameterMinimum As Single
    Public Overridable Property HeatmapParameterMaximum As Single
    Public Overridable Property HeatmapParameterIncrement As Single
    Public Overridable Property HeatmapHighColor As System.Drawing.Color = System.Drawing.Color.Green
    Public Overridable Property HeatmapMiddleColor As System.Drawing.Color = System.Drawing.Color.Yellow
    Public Overridable Property HeatmapLowColor As System.Drawing.Color = System.Drawing.Color.Red

    Public MustOverride Sub Plot(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotExBase, oSignals As CVoteLineBase)

    Public MustOverride Function GetEntryFilterData(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean

    Public Overridable Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        Return True
    End Function

    ' Runs the indicator over oDP: checks the parameters, lets it adjust the series and returns its values
    ' (long side; afShort gets the short side). False with no values when any step fails.
    Public Function Calculate(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, ByRef afLong() As Single, ByRef afShort() As Single, ByRef sError As String) As Boolean
        Dim bSeparate As Boolean
        afLong = Nothing : afShort = Nothing
        If Not ValidParameters(sError) Then Return False
        If Not AdjustDP(oDP) Then Return False
        If Not GetEntryFilterData(oDP, oIndicators, afLong, afShort, bSeparate) Then afLong = Nothing : afShort = Nothing : Return False
        If Not bSeparate OrElse afShort Is Nothing Then afShort = afLong
        Return True
    End Function

End Class
