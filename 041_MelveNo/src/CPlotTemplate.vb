Option Explicit On

Imports DrasaDex

' One plot of a chart template: what kind of plot it is, the chart zone it is drawn in, and for an indicator
' or system its plottable with the ProgID (and the number among plots of that ProgID) it was made from.
Public Class CPlotTemplate

	Public Property Type As enuPlotType
	Public Property PlotArea As enuPCDChartZone
	Public Property Plottable As INSPlottable
	Public Property ProgID As String = ""
	Public Property SubProgId As Integer

	' A plot with no plottable of its own (stops, patterns, trade plans) on the price zone.
	Public Sub New(ByVal nPlotType As enuPlotType)
		Reset(nPlotType)
	End Sub

	Public Sub New(ByVal nPlotArea As enuPCDChartZone, ByVal nType As enuPlotType, ByVal oPlottable As INSPlottable, ByVal sProgId As String, Optional ByVal nSubProgId As Integer = 0)
		PlotArea = nPlotArea : Type = nType : Plottable = oPlottable : ProgID = sProgId : SubProgId = nSubProgId
	End Sub

	' Makes this a fresh plot of the type on the price zone; the plottable it held is dropped.
	Public Sub Reset(ByVal nPlotType As enuPlotType)
		Type = nPlotType : PlotArea = enuPCDChartZone.enuChartZonePricePlot : Plottable = Nothing : ProgID = "" : SubProgId = 0
	End Sub

End Class
