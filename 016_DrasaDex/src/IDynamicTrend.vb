' Defines the settings of one named dynamic trend: a formula, a symbol that UseSymbol switches on,
' a timeframe and its segments, a method, low, middle and high colours, and a value scale that is
' set by hand or automatically over a number of bars. GetColors reads a main data object and a
' segment data object, hands back a colours string and a sort value through ByRef, and returns a
' Boolean. ConvertValuesToColors fills a colour array from an integer value array, also through
' ByRef.
Imports DrasaDex.CIndicatorLibBase
Imports System.Drawing

<System.Runtime.InteropServices.Guid("6F245415-E6DB-4EB3-B5ED-1A8E88F05F78")>
    Public Interface IDynamicTrend

    'UICOMPLETED
    Property Name() As String

    'UICOMPLETED
    Property Formula() As String

    'UICOMPLETED
    Property UseSymbol() As Boolean

    'UICOMPLETED
    Property Symbol() As String

    'UICOMPLETED
    Property Timeframe() As Integer

    'UICOMPLETED
    Property Segments() As Integer

    'UICOMPLETED
    Property SegmentTimeframe() As Integer

    'UICOMPLETED
    Property Method() As enuDynamicTrendMethod

    'UICOMPLETED
    Property LowColor() As Color

    'UICOMPLETED
    Property MiddleColor() As Color

    'UICOMPLETED
    Property HighColor() As Color

    'UICOMPLETED
    Property SegmentsToDisplay() As Integer

    'UICOMPLETED
    Property SegmentsToSortOn() As Integer

    'UICOMPLETED
    Property DisplayNumericValues() As Boolean

    'UICOMPLETED
    Property AutomaticScaling() As Boolean

    'UICOMPLETED
    Property AutomaticBars() As Integer

    'UICOMPLETED
    Property MinimumValue() As Single

    'UICOMPLETED
    Property MaximumValue() As Single

    'UICOMPLETED
    Function GetColors(oDP As CNSDPBase, oSegmentDP As CNSDPBase, ByRef sColors As String, ByRef fSortValue As Single) As Boolean

    'UICOMPLETED
    Function ConvertValuesToColors(anValues() As Integer, ByRef anColors() As Integer) As Boolean

End Interface
