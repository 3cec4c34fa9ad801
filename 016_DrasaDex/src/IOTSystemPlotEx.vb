Option Explicit On

''' <summary>
''' Any IOTSystemPlotEx also passes where an IOTSystemPlot is asked for, since the base interface
''' has no members of its own.
''' </summary>
<System.Runtime.InteropServices.Guid(IOTSystemPlotExGUID)>
Public Interface IOTSystemPlotEx
    Inherits IOTSystemPlot
    ReadOnly Property Name() As String
    ReadOnly Property ProgID() As String
    Property PlotArea() As enuPCDChartZone
    ReadOnly Property PlotType() As enuPlotType
    Property Selected() As Boolean
    Function GetChild() As Object
    Function ContainsGraph(ByVal oGraph As IOTGraph) As Boolean
    ''' <summary>
    ''' MouseHandled gets the point, the origin and the size of the area, and answers with a
    ''' Boolean.
    ''' </summary>
    Function MouseHandled(ByVal fX As Single, ByVal fY As Single, ByVal fOriginX As Single, ByVal fOriginY As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    ''' <summary>
    ''' afMin and afMax travel with the values, the same pair of arrays PlotFullScaleAuto takes.
    ''' </summary>
    Sub PlotFullIndicator(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal afValues() As Single, ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Short, ByVal afMin() As Single, ByVal afMax() As Single)
    Sub PlotFullScaleAuto(ByVal afMin() As Single, ByVal afMax() As Single)
    Sub PlotPriceSignals(ByVal oSignals As IOTSignals)
    Sub Terminate(ByVal bFinal As Boolean)
End Interface
