Option Explicit On
Option Strict On

Imports DrasaDex

' What the library's indicators share: each computes its lines through the indicator library, plots
' them over the prices or in a pane of their own, and hands the first line (long) and the second
' (short, where there is one) to the entry filters.
Public MustInherit Class CLibIndicator
    Inherits CIndicatorBase

    ''' <summary>
    ''' When True, Plot draws every line over the price bars; when False, the lines go into a pane
    ''' of their own, scaled bar by bar between the lowest and highest value of all computed lines.
    ''' </summary>
    Protected mbPricePane As Boolean
    ''' <summary>
    ''' Reference levels for the indicator's own pane. It starts as an empty array rather than
    ''' Nothing, so Plot can test Length and skip the level scale when Define gets no levels.
    ''' </summary>
    Protected mafLevels() As Single = New Single() {}

    ' The indicator's lines, one array per line, one value per bar; False when they cannot be computed.
    Protected MustOverride Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean

    ''' <summary>
    ''' Each subclass constructor calls this once. Parameter i takes asParams(i) as its name and
    ''' afDefaults(i) as its default, so afDefaults needs at least as many entries as asParams. A
    ''' name beginning with "Periods" makes an integer parameter; any other name makes a float. Line
    ''' colours repeat every seven lines, so an eighth line would take the first colour again.
    ''' </summary>
    Protected Sub Define(sName As String, sShortName As String, bPricePane As Boolean, asParams() As String, afDefaults() As Single, asLines() As String, Optional afLevels() As Single = Nothing)
        Name = sName : ShortName = sShortName : MenuCategory = "Indicator" : mbPricePane = bPricePane
        For i = 0 To asParams.Length - 1
            AddParameter(asParams(i), If(asParams(i).StartsWith("Periods"), enuParamType.enuParamTypeInteger, enuParamType.enuParamTypeFloat), afDefaults(i))
        Next
        Dim anColors() As Integer = {&HFF0000, &HFF, &H8000, &HFF00FF, &H808000, &H8080, &H800080}
        For i = 0 To asLines.Length - 1
            AddLine(asLines(i), anColors(i Mod anColors.Length), enuLineStyle.enuLineStyleSolid, 1)
        Next
        If afLevels IsNot Nothing Then mafLevels = afLevels
    End Sub

    ''' <summary>
    ''' CInt rounds half to even, so a stored 14.5 gives 14 and 15.5 gives 16. Use F for parameters
    ''' that must keep their fraction.
    ''' </summary>
    Protected Function P(nParam As Integer) As Integer
        Return CInt(mafParamValue(nParam))
    End Function

    Protected Function F(nParam As Integer) As Single
        Return mafParamValue(nParam)
    End Function

    ''' <summary>
    ''' Only parameters whose names begin with "Periods" are checked, and only against 1. A Periods
    ''' value of 0.5 fails here; floats such as a step or percent pass unchecked.
    ''' </summary>
    Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        For i = 0 To NumParameters - 1
            If ParameterName(i).StartsWith("Periods") AndAlso mafParamValue(i) < 1 Then
                sErrorDescription = ParameterName(i) & " cannot be less than one (1)."
                Return False
            End If
        Next
        Return True
    End Function

    Public Overrides Sub Plot(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotExBase, oSignals As CVoteLineBase)
        Dim aLines()() As Single = Nothing
        ' With no bars, or when Compute reports failure, nothing at all is drawn.
        If oDP Is Nothing OrElse oDP.NumRec = 0 OrElse Not Compute(oDP, oIndicators, aLines) Then Exit Sub
        ' The per-bar range covers every computed line, including any beyond NumLines. For
        ' example, %K at 70 and %D at 30 on one bar give a range of 30 to 70, shared by both lines
        ' and by the level scale.
        Dim afMin(oDP.NumRec - 1) As Single, afMax(oDP.NumRec - 1) As Single
        For i = 0 To oDP.NumRec - 1
            afMin(i) = Single.MaxValue : afMax(i) = Single.MinValue
            For Each af In aLines
                afMin(i) = Math.Min(afMin(i), af(i)) : afMax(i) = Math.Max(afMax(i), af(i))
            Next
        Next
        ' Only lines that have both a computed array and a registered style are drawn.
        For k = 0 To Math.Min(aLines.Length, NumLines) - 1
            If mbPricePane Then
                oPlot.PlotPriceIndicator(0, oDP.NumRec - 1, aLines(k), manLineColor(k), manLineStyle(k), manLineWidth(k))
            Else
                oPlot.PlotFullIndicator(0, oDP.NumRec - 1, aLines(k), manLineColor(k), manLineStyle(k), manLineWidth(k), afMin, afMax)
            End If
        Next
        If mafLevels.Length > 0 Then
            ' Each level's label is its ToString, such as "30" and "70" for RSI. The labels are
            ' drawn in the gridline colour against the same per-bar range as the lines.
            oPlot.PlotFullScaleCustom(mafLevels.Length, mafLevels, Array.ConvertAll(mafLevels, Function(fLevel) fLevel.ToString()), afMin, afMax, False, oPlot.Palette(enuPCDPalette.enuPalGridlines))
        End If
    End Sub

    Public Overrides Function GetEntryFilterData(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim aLines()() As Single = Nothing
        ' Returns False without touching the output arguments when there is no data or Compute
        ' fails.
        If oDP Is Nothing OrElse oDP.NumRec = 0 OrElse Not Compute(oDP, oIndicators, aLines) Then Return False
        afLongIndicator = aLines(0)
        bSeperateArrays = aLines.Length > 1
        ' With a single line, the long and short outputs are the same array and bSeperateArrays is
        ' False. Otherwise the first line is long, the second is short, and any third line is
        ' ignored.
        afShortIndicator = aLines(If(bSeperateArrays, 1, 0))
        Return True
    End Function

End Class
