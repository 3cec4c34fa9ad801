' Declares a calculation object with a name, a unique ID, a term and indexed parameters. Calculate
' takes a data object and a start record, and results are read back as named arrays of Single,
' Integer or Date values, as upper and lower trend line records, and as point-and-figure data.
' Arrays are addressed by a Short index and records by an Integer, and the Array and SetArray
' methods read or replace whole arrays at once. Clone returns another INSCalculations, and
' UpdateOrder is exposed read-only.
Option Explicit On

''' <summary>
''' PointAndFigureData returns columns, boxes, their counts and a jagged Single array all through
''' ByRef, so the caller passes variables for the implementer to fill or replace; the SetArray
''' methods also take their arrays ByRef. ArrayNumRec reports a record count for each array index.
''' </summary>
<System.Runtime.InteropServices.Guid("F86CBF95-9060-42AE-9565-2CB9EA768491")>
Public Interface INSCalculations

    'UICOMPLETED
    ReadOnly Property Name() As String

    'UICOMPLETED
    ReadOnly Property UniqueID() As String


    'UICOMPLETED
    Property Term() As enuTerm


    'UICOMPLETED
    ReadOnly Property NumParameters() As Short

    'UICOMPLETED
    Property ParameterValue(ByVal nIndex As Integer) As Single


    'UICOMPLETED
    ReadOnly Property NumArrays() As Short

    'UICOMPLETED
    ReadOnly Property ArrayName(ByVal nArrayIndex As Short) As String

    'UICOMPLETED
    ReadOnly Property ArrayNumRec(ByVal nArrayIndex As Short) As Integer


    'UICOMPLETED
    Property SingleData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Single

    'UICOMPLETED
    Property IntegerData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Integer

    'UICOMPLETED
    Property DateData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Date


    'UICOMPLETED
    ReadOnly Property TrendLineDataByRecord(ByVal bUpper As Boolean, ByVal lRec As Integer) As tTrendLine


    'UICOMPLETED
    ReadOnly Property UpdateOrder() As Integer


    'UICOMPLETED
    Function ArraySingleData(ByVal nArrayIndex As Short) As Single()

    'UICOMPLETED
    Function ArrayIntegerData(ByVal nArrayIndex As Short) As Integer()

    'UICOMPLETED
    Function ArrayDateData(ByVal nArrayIndex As Short) As Date()


    'UICOMPLETED
    Function TrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer) As tTrendLine


    'UICOMPLETED
    Sub PointAndFigureData(ByRef atColumns() As CPNFColumn, ByRef nNumColumns As Integer, ByRef atBoxes() As CPNFBox, ByRef nNumBoxes As Integer, ByRef afData()() As Single)

    'UICOMPLETED
    Sub Calculate(ByVal oDP As IOTDP, ByVal lStartRec As Integer)

    'UICOMPLETED
    Function Clone() As INSCalculations

    'UICOMPLETED
    Sub SetArraySingleData(ByVal nArrayIndex As Short, ByRef afData() As Single)

    'UICOMPLETED
    Sub SetArrayIntegerData(ByVal nArrayIndex As Short, ByRef anData() As Integer)

    'UICOMPLETED
    Sub SetArrayDateData(ByVal nArrayIndex As Short, ByRef adData() As Date)


    'UICOMPLETED
    Sub SetTrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer, ByRef nData As tTrendLine)

End Interface
