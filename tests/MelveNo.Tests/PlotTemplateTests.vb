Imports DrasaDex
Imports MelveNo
Imports Xunit

Public Class PlotTemplateTests

    ''' <summary>
    ''' Minimal INSPlottable that always names itself RSI and reads every parameter as 0; setting a
    ''' parameter has no effect.
    ''' </summary>
    Private Class CPlot
        Implements INSPlottable
        ''' <summary>
        ''' Set only by Dispose, so the test can see that Clear disposed each plottable.
        ''' </summary>
        Public Disposed As Boolean
        Public ReadOnly Property Name As String Implements INSPlottable.Name
            Get
                ' This name ends the plot list's key, as in the 0000002_RSI that the test expects
                ' for the third entry.
                Return "RSI"
            End Get
        End Property
        Public Property ParameterValue(nIndex As Integer) As Single Implements INSPlottable.ParameterValue
            Get
                Return 0
            End Get
            Set(value As Single)
            End Set
        End Property
        Public Sub Dispose() Implements INSPlottable.Dispose
            Disposed = True
        End Sub
    End Class

    ' A template's plot list: indicators get numbered keys in the order added, the stops overlay its fixed key
    ' (found again by its type); clearing the list disposes the plottables.
    <Fact>
    Public Sub PlotListKeysAndClear()
        Dim colPlots As New CPlotTemplateCollectionCore, oA As New CPlot, oB As New CPlot
        colPlots.Add(enuPCDChartZone.enuChartZonePlot1, enuPlotType.enuPlotTypeIndicator, oA, "OTIndi2016.CRSI", 0)
        colPlots.Add(enuPlotType.enuPlotTypeStops)
        colPlots.Add(enuPCDChartZone.enuChartZonePlot2, enuPlotType.enuPlotTypeIndicator, oB, "OTIndi2016.CRSI", 1)
        Assert.Equal(3, colPlots.Count)
        ' The stops entry was added second, so it sits at index 1, between the two indicators.
        Assert.Equal(1, colPlots.IndexOfKey(colPlots.GetKey(enuPlotType.enuPlotTypeStops)))
        ' oB was the third entry added, after oA and the stops.
        Assert.Same(oB, colPlots.Item("0000002_RSI").Plottable)
        colPlots.Clear()
        Assert.Equal(0, colPlots.Count)
        Assert.True(oA.Disposed AndAlso oB.Disposed)
    End Sub

End Class
