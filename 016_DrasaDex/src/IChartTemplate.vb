' Fills anColor with colour values for a record range of one chart zone and area.
Option Explicit On

Public Interface IChartTemplate
    Function GetColorArray(oDP As COTDPBase, nChartZone As enuPCDChartZone, sArea As String, nStartRec As Integer, nEndRec As Integer, ByRef anColor() As Integer) As Boolean
End Interface
