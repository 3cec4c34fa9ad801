' Declares an indicator of a given type. Plot draws from a data object and an indicator library
' onto a plot and a vote line, and GetEntryFilterData hands back long and short entry filter
' arrays plus a bSeperateArrays flag through ByRef and returns a Boolean.
Option Explicit On

<System.Runtime.InteropServices.Guid("D6C7BFB7-09F2-47A8-B4A2-762118537C92")>
    Public Interface INSIndicator

    'UICOMPLETED
    ReadOnly Property IndicatorType() As enuIndicatorType

    'UICOMPLETED
    Sub Plot(ByVal oDP As INSDP, ByVal oIndicators As INSIndicatorLib, ByVal oPlot As IOTSystemPlot, ByVal oSignals As INSVoteLine)

    'UICOMPLETED
    Function GetEntryFilterData(ByVal oDP As INSDP, ByVal oIndicators As INSIndicatorLib, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean

End Interface
