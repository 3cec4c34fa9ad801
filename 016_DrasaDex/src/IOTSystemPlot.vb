Option Explicit On

''' <summary>
''' Has no members; IOTSystemPlotEx inherits it and declares every member.
''' </summary>
<System.Runtime.InteropServices.Guid(IOTSystemPlotGUID)>
Public Interface IOTSystemPlot
End Interface
