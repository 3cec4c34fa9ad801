Option Explicit On

''' <summary>
''' Has no members; IOTSystemPlotEx.PlotPriceSignals takes it as its parameter type.
''' </summary>
<System.Runtime.InteropServices.Guid(IOTSignalsGUID)>
Public Interface IOTSignals
End Interface
