' What a plottable draws: each call is kept, in order, as an item the chart's renderer draws.
Public Class CSystemPlotBase

    ''' <summary>
    ''' Each Plot method records one item of its own kind; the kind tells the renderer which fields
    ''' of CPlotItem hold data.
    ''' </summary>
    Public Enum enuPlotItemKind
        FullIndicator
        PriceIndicator
        PriceLine
        FullScaleAuto
        FullSignals
        FullScaleCustom
        FullHeatmap
        FullText
    End Enum

    ''' <summary>
    ''' One record serves every kind, and only the fields its kind uses are filled: a PriceLine uses
    ''' fY1 and fY2, a FullScaleAuto only afMin and afMax.
    ''' </summary>
    Public Class CPlotItem
        Public nKind As enuPlotItemKind
        Public nStartRec As Integer
        Public nEndRec As Integer
        Public afValues() As Single
        Public afMin() As Single
        Public afMax() As Single
        Public fY1 As Single
        Public fY2 As Single
        Public nColor As Integer
        Public anColors() As Integer
        Public nStyle As enuLineStyle
        Public nWidth As Short
        Public asNames() As String
        Public oSignals As CSignalsBase
        Public sText As String
        Public nFormat As enuTextFormat
    End Class

    ''' <summary>
    ''' Items in call order, so something added later is drawn after what came before.
    ''' </summary>
    Protected mcolItems As New List(Of CPlotItem)

    ''' <summary>
    ''' The live list itself, so changes made through it change what gets drawn.
    ''' </summary>
    Public ReadOnly Property Items As List(Of CPlotItem)
        Get
            Return mcolItems
        End Get
    End Property

    ''' <summary>
    ''' Appends the new item first and returns it, so the caller fills in the rest of its fields.
    ''' </summary>
    Protected Function AddItem(nKind As enuPlotItemKind, nStartRec As Integer, nEndRec As Integer) As CPlotItem
        Dim o As New CPlotItem With {.nKind = nKind, .nStartRec = nStartRec, .nEndRec = nEndRec}
        mcolItems.Add(o)
        Return o
    End Function

    ' Indicator in its own pane; afMin/afMax give the pane's scale per bar.
    Public Overridable Sub PlotFullIndicator(nStartRec As Integer, nEndRec As Integer, afValues() As Single, nColor As Integer, nStyle As enuLineStyle, nWidth As Short, afMin() As Single, afMax() As Single)
        With AddItem(enuPlotItemKind.FullIndicator, nStartRec, nEndRec)
            ' The arrays are stored by reference, not copied, so changing afValues after this call
            ' changes what is drawn.
            .afValues = afValues : .nColor = nColor : .nStyle = nStyle : .nWidth = nWidth : .afMin = afMin : .afMax = afMax
        End With
    End Sub

    ' Indicator drawn over the price bars.
    Public Overridable Sub PlotPriceIndicator(nStartRec As Integer, nEndRec As Integer, afValues() As Single, nColor As Integer, nStyle As enuLineStyle, nWidth As Short)
        With AddItem(enuPlotItemKind.PriceIndicator, nStartRec, nEndRec)
            .afValues = afValues : .nColor = nColor : .nStyle = nStyle : .nWidth = nWidth
        End With
    End Sub

    Public Overridable Sub PlotPriceLine(nRec1 As Integer, fY1 As Single, nRec2 As Integer, fY2 As Single, nColor As Integer, nStyle As enuLineStyle, nWidth As Short)
        ' The two bars are the ends of the segment, kept in nStartRec and nEndRec.
        With AddItem(enuPlotItemKind.PriceLine, nRec1, nRec2)
            .fY1 = fY1 : .fY2 = fY2 : .nColor = nColor : .nStyle = nStyle : .nWidth = nWidth
        End With
    End Sub

    Public Overridable Sub PlotFullScaleAuto(afMin() As Single, afMax() As Single)
        ' The range covers every bar of afMin; with afMin Nothing it is 0..-1, an empty range.
        With AddItem(enuPlotItemKind.FullScaleAuto, 0, If(afMin Is Nothing, -1, afMin.Length - 1))
            .afMin = afMin : .afMax = afMax
        End With
    End Sub

    Public Overridable Sub PlotFullSignals(oSignals As CSignalsBase, afMin() As Single, afMax() As Single)
        ' Keeps a reference to the signals object, so signals added to it later are the ones
        ' drawn.
        With AddItem(enuPlotItemKind.FullSignals, 0, If(afMin Is Nothing, -1, afMin.Length - 1))
            .oSignals = oSignals : .afMin = afMin : .afMax = afMax
        End With
    End Sub

End Class
