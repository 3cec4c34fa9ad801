' The plot of an indicator: adds a pane scale with named levels, heat-map rows, colours and the canvas.
Public Class CSystemPlotExBase
    Inherits CSystemPlotBase

    Protected manPalette() As Integer = New Integer(30) {}

    ' The chart the plot is drawn on, as its graph manager (and picture).
    Public Property GraphManager As IOTGraphManager
    ' The chart zone (enuPCDChartZone) the plot draws in; -1 until it has one.
    Public Property PlotArea As Integer = -1

    ' A graph a plottable adds to its plot in zone nPlotArea (004's no-data note); the chart draws it with the plot.
    Public Overridable Sub AddGraph(oGraph As IOTGraph, nPlotArea As Integer)
    End Sub

    Public Overridable Property Palette(nIndex As enuPCDPalette) As Integer
        Get
            Return manPalette(nIndex)
        End Get
        Set(value As Integer)
            manPalette(nIndex) = value
        End Set
    End Property

    ' nLines fixed levels (afLines, named asNames) across the pane scaled by afMin/afMax.
    Public Overridable Sub PlotFullScaleCustom(nLines As Integer, afLines() As Single, asNames() As String, afMin() As Single, afMax() As Single, bLabels As Boolean, nColor As Integer)
        With AddItem(enuPlotItemKind.FullScaleCustom, 0, nLines - 1)
            .afValues = afLines : .asNames = asNames : .afMin = afMin : .afMax = afMax : .nColor = nColor
        End With
    End Sub

    ' One heat-map row for parameter value fParam (of fMin..fMax, nCount rows), one colour per bar.
    Public Overridable Sub PlotFullHeatmap(fParam As Single, fMin As Single, fMax As Single, nCount As Integer, nStartRec As Integer, nEndRec As Integer, anColors() As Integer)
        With AddItem(enuPlotItemKind.FullHeatmap, nStartRec, nEndRec)
            .fY1 = fParam : .afMin = New Single() {fMin} : .afMax = New Single() {fMax} : .nWidth = CShort(nCount) : .anColors = anColors
        End With
    End Sub

    ' sText in the pane scaled by afMin/afMax at bar nRec and value fY; fWidth/fHeight give its size, nFormat its anchor.
    Public Overridable Sub PlotFullText(nRec As Integer, fY As Single, sText As String, afMin() As Single, afMax() As Single, fWidth As Single, fHeight As Single, nColor As Integer, Optional oFont As System.Drawing.Font = Nothing, Optional nFormat As enuTextFormat = enuTextFormat.enuTextFormatLeftBottom)
        With AddItem(enuPlotItemKind.FullText, nRec, nRec)
            .fY1 = fY : .sText = sText : .afMin = afMin : .afMax = afMax : .afValues = New Single() {fWidth, fHeight} : .nColor = nColor : .nFormat = nFormat
        End With
    End Sub

End Class
