Option Explicit On

Imports DrasaDex

' One plot of a chart (an indicator, a system, stops, patterns ...): the plottable it shows, the chart zone it
' is drawn in, and what the plottable drew into it (the items of CSystemPlotBase), which the chart renders.
' The chart hands back the device points it drew so a click can be matched to the plot.
<ComClass(CSystemPlotClassId, CSystemPlotInterfaceId)>
Public Class CSystemPlot
  Inherits CSystemPlotExBase
  Implements IOTSystemPlotEx, IOTSystemPlot

  Private msName As String = ""
  Private msProgID As String = ""
  Private mnPlotType As enuPlotType
  Private mbSelected As Boolean
  Private moChild As Object
  Private moSignals As IOTSignals
  Private ReadOnly mcolGraphs As New List(Of IOTGraph)
  Private ReadOnly mcolPaths As New List(Of Drawing.PointF())

  Public Sub Initialize(ByVal sName As String, ByVal sProgID As String, ByVal nPlotType As enuPlotType, ByVal nPlotArea As enuPCDChartZone, ByVal oChild As Object)
    msName = If(sName, "") : msProgID = If(sProgID, "") : mnPlotType = nPlotType : MyBase.PlotArea = nPlotArea : moChild = oChild
  End Sub

  Public ReadOnly Property Name() As String Implements IOTSystemPlotEx.Name
    Get
      Return msName
    End Get
  End Property

  Public ReadOnly Property ProgID() As String Implements IOTSystemPlotEx.ProgID
    Get
      Return msProgID
    End Get
  End Property

  Public Shadows Property PlotArea() As enuPCDChartZone Implements IOTSystemPlotEx.PlotArea
    Get
      Return CType(MyBase.PlotArea, enuPCDChartZone)
    End Get
    Set(ByVal value As enuPCDChartZone)
      MyBase.PlotArea = value
    End Set
  End Property

  Public ReadOnly Property PlotType() As enuPlotType Implements IOTSystemPlotEx.PlotType
    Get
      Return mnPlotType
    End Get
  End Property

  Public Property Selected() As Boolean Implements IOTSystemPlotEx.Selected
    Get
      Return mbSelected
    End Get
    Set(ByVal value As Boolean)
      mbSelected = value
    End Set
  End Property

  Public Function GetChild() As Object Implements IOTSystemPlotEx.GetChild
    Return moChild
  End Function

  Public ReadOnly Property Graphs() As List(Of IOTGraph)
    Get
      Return mcolGraphs
    End Get
  End Property

  Public Overrides Sub AddGraph(ByVal oGraph As IOTGraph, ByVal nPlotArea As Integer)
    mcolGraphs.Add(oGraph)
  End Sub

  Public Function ContainsGraph(ByVal oGraph As IOTGraph) As Boolean Implements IOTSystemPlotEx.ContainsGraph
    Return mcolGraphs.Contains(oGraph)
  End Function

  ' The signals a system plots on the price bars.
  Public ReadOnly Property PriceSignals() As IOTSignals
    Get
      Return moSignals
    End Get
  End Property

  Public Sub PlotPriceSignals(ByVal oSignals As IOTSignals) Implements IOTSystemPlotEx.PlotPriceSignals
    moSignals = oSignals
  End Sub

  Public Overrides Sub PlotFullIndicator(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal afValues() As Single, ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Short, ByVal afMin() As Single, ByVal afMax() As Single) Implements IOTSystemPlotEx.PlotFullIndicator
    MyBase.PlotFullIndicator(nStartRec, nEndRec, afValues, nColor, nStyle, nWidth, afMin, afMax)
  End Sub

  Public Overrides Sub PlotFullScaleAuto(ByVal afMin() As Single, ByVal afMax() As Single) Implements IOTSystemPlotEx.PlotFullScaleAuto
    MyBase.PlotFullScaleAuto(afMin, afMax)
  End Sub

  ' The device points of a line the chart drew for this plot (cleared with ClearPaths before each drawing).
  Public Sub AddPath(ByVal ap() As Drawing.PointF)
    mcolPaths.Add(ap)
  End Sub

  Public Sub ClearPaths()
    mcolPaths.Clear()
  End Sub

  ' A click within 3 pixels of a line drawn for this plot (fX, fY in device pixels).
  Public Function MouseHandled(ByVal fX As Single, ByVal fY As Single, ByVal fOriginX As Single, ByVal fOriginY As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTSystemPlotEx.MouseHandled
    For Each ap As Drawing.PointF() In mcolPaths
      For i As Integer = 1 To ap.Length - 1
        If SegmentDistance(fX, fY, ap(i - 1), ap(i)) <= 3 Then Return True
      Next
    Next
    Return False
  End Function

  Private Shared Function SegmentDistance(ByVal fX As Single, ByVal fY As Single, ByVal p1 As Drawing.PointF, ByVal p2 As Drawing.PointF) As Double
    Dim dx As Double = p2.X - p1.X, dy As Double = p2.Y - p1.Y, f As Double = 0
    If dx <> 0 OrElse dy <> 0 Then f = Math.Max(0, Math.Min(1, ((fX - p1.X) * dx + (fY - p1.Y) * dy) / (dx * dx + dy * dy)))
    Return Math.Sqrt((p1.X + f * dx - fX) ^ 2 + (p1.Y + f * dy - fY) ^ 2)
  End Function

  ' Drops what was plotted, before the plot is plotted again (the plottable stays: a moved plot is re-plotted from it).
  Public Sub Terminate(ByVal bFinal As Boolean) Implements IOTSystemPlotEx.Terminate
    mcolItems.Clear()
    mcolPaths.Clear()
    moSignals = Nothing
  End Sub

End Class
