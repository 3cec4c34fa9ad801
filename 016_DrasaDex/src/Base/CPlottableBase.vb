' Common part of indicators, systems, stops and simulation methods: identity, parameters and plot lines.
Public MustInherit Class CPlottableBase
    Implements INSPlottable

    ''' <summary>
    ''' One line's look kept together: name, colour, style and width, the same four things the
    ''' per-line arrays below hold for each line.
    ''' </summary>
    Public Structure TypeFulcrumPlotInfo
        Dim sName As String
        Dim nColor As Integer
        Dim nStyle As enuLineStyle
        Dim nWidth As Short
    End Structure

    ''' <summary>
    ''' The four parameter arrays are parallel and start empty (upper bound -1); AddParameter grows
    ''' all of them at once, so index n names the same parameter in each.
    ''' </summary>
    Protected masParamName(-1) As String
    Protected manParamType(-1) As enuParamType
    Protected mafParamValue(-1) As Single
    Protected masParamValueString(-1) As String
    ''' <summary>
    ''' The four line arrays are parallel in the same way and are grown only by AddLine.
    ''' </summary>
    Protected masLineName(-1) As String
    Protected manLineColor(-1) As Integer
    Protected manLineStyle(-1) As enuLineStyle
    Protected manLineWidth(-1) As Short
    ''' <summary>
    ''' Never Nothing: it starts empty and SetSymbol turns Nothing into an empty string.
    ''' </summary>
    Protected msSymbol As String = ""

    Public Overridable Property Name As String = "" Implements INSPlottable.Name
    Public Overridable Property ShortName As String = ""
    Public Overridable Property MenuCategory As String = ""
    Public Overridable Property LibraryID As Integer
    Public Overridable Property Proprietary As Boolean
    Public Overridable Property Enabled As Boolean = True

    ' Declares the next parameter; its value starts at fDefault.
    Public Function AddParameter(sName As String, nType As enuParamType, fDefault As Single, Optional sDefault As String = "") As Integer
        ' The new parameter's index is the current count: with two parameters declared, the next
        ' gets index 2 and the arrays grow to length 3.
        Dim n As Integer = NumParameters
        ' ReDim to upper bound n gives length n+1, room for exactly the new entry, while Preserve
        ' keeps the earlier values.
        ReDim Preserve masParamName(n) : ReDim Preserve manParamType(n) : ReDim Preserve mafParamValue(n) : ReDim Preserve masParamValueString(n)
        masParamName(n) = sName : manParamType(n) = nType : mafParamValue(n) = fDefault : masParamValueString(n) = sDefault
        Return n
    End Function

    ' Declares the next plot line with its default look.
    Public Function AddLine(sName As String, nColor As Integer, nStyle As enuLineStyle, nWidth As Short) As Integer
        ' Same scheme as AddParameter: the new line takes index NumLines and all four line arrays
        ' grow by one.
        Dim n As Integer = NumLines
        ReDim Preserve masLineName(n) : ReDim Preserve manLineColor(n) : ReDim Preserve manLineStyle(n) : ReDim Preserve manLineWidth(n)
        masLineName(n) = sName : manLineColor(n) = nColor : manLineStyle(n) = nStyle : manLineWidth(n) = nWidth
        Return n
    End Function

    Public ReadOnly Property NumParameters As Integer
        Get
            ' Counted from the value array alone, which matches the other three only because
            ' AddParameter resizes them together.
            Return mafParamValue.Length
        End Get
    End Property
    ''' <summary>
    ''' None of the indexed accessors checks nParam; an index outside 0..NumParameters-1 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property ParameterName(nParam As Integer) As String
        Get
            Return masParamName(nParam)
        End Get
    End Property
    Public ReadOnly Property ParameterType(nParam As Integer) As enuParamType
        Get
            Return manParamType(nParam)
        End Get
    End Property
    Public Property ParameterValue(nParam As Integer) As Single Implements INSPlottable.ParameterValue
        Get
            Return mafParamValue(nParam)
        End Get
        Set(value As Single)
            mafParamValue(nParam) = value
        End Set
    End Property
    Public Property ParameterValueString(nParam As Integer) As String
        Get
            Return masParamValueString(nParam)
        End Get
        Set(value As String)
            masParamValueString(nParam) = value
        End Set
    End Property

    ' An enumeration parameter holds the name of its chosen item.
    Public Property ParameterValueEnum(nParam As Integer) As String
        Get
            ' Reads and writes the same slot as ParameterValueString, so setting either changes
            ' both; the Single value of that parameter is kept apart.
            Return masParamValueString(nParam)
        End Get
        Set(value As String)
            masParamValueString(nParam) = value
        End Set
    End Property

    ' What kind of plot the chart makes of it.
    Public Overridable ReadOnly Property PlotType As enuPlotType
        Get
            ' Tested in this order against the runtime type; anything else derived from this
            ' class, such as a simulation method, reports enuPlotTypeNone.
            If TypeOf Me Is CIndicatorBase Then Return enuPlotType.enuPlotTypeIndicator
            If TypeOf Me Is CSystemBase Then Return enuPlotType.enuPlotTypeSystem
            If TypeOf Me Is CStopBase Then Return enuPlotType.enuPlotTypeStops
            Return enuPlotType.enuPlotTypeNone
        End Get
    End Property

    Public ReadOnly Property NumLines As Integer
        Get
            ' Counted from the colour array, which AddLine keeps the same length as the name,
            ' style and width arrays.
            Return manLineColor.Length
        End Get
    End Property
    Public Property LineName(nLine As Integer) As String
        Get
            Return masLineName(nLine)
        End Get
        Set(value As String)
            masLineName(nLine) = value
        End Set
    End Property
    Public Property LineColor(nLine As Integer) As Integer
        Get
            Return manLineColor(nLine)
        End Get
        Set(value As Integer)
            manLineColor(nLine) = value
        End Set
    End Property
    Public Property LineStyle(nLine As Integer) As enuLineStyle
        Get
            Return manLineStyle(nLine)
        End Get
        Set(value As enuLineStyle)
            manLineStyle(nLine) = value
        End Set
    End Property
    Public Property LineWidth(nLine As Integer) As Short
        Get
            Return manLineWidth(nLine)
        End Get
        Set(value As Short)
            manLineWidth(nLine) = value
        End Set
    End Property
    ''' <summary>
    ''' These hand out the stored arrays themselves, so writing into them changes the lines' look;
    ''' after a later AddLine the ReDim makes a new array, and an array taken earlier keeps the old,
    ''' shorter contents.
    ''' </summary>
    Public ReadOnly Property ArrLineColor As Integer()
        Get
            Return manLineColor
        End Get
    End Property
    Public ReadOnly Property ArrLineStyle As enuLineStyle()
        Get
            Return manLineStyle
        End Get
    End Property
    Public ReadOnly Property ArrLineWidth As Short()
        Get
            Return manLineWidth
        End Get
    End Property

    ' The symbol the plottable reports on (a focus-list label or a symbol parameter).
    Public Overridable Sub SetSymbol(sSymbol As String)
        ' If() with two arguments falls back to the empty string when sSymbol is Nothing.
        msSymbol = If(sSymbol, "")
    End Sub
    Public ReadOnly Property Symbol As String
        Get
            Return msSymbol
        End Get
    End Property

    ' Lets the plottable swap the series it runs on; False when there are no bars to run on.
    Public Overridable Function AdjustDP(ByRef oDP As CNSDPBase) As Boolean
        ' The base check only: a series is usable when it exists and has at least one bar, and
        ' RunSignals stops at False; overrides may hand back another series through the ByRef oDP.
        Return oDP IsNot Nothing AndAlso oDP.NumRec > 0
    End Function

    ''' <summary>
    ''' Nothing to release at this level; subclasses override it when they hold resources.
    ''' </summary>
    Public Overridable Sub Dispose() Implements INSPlottable.Dispose
    End Sub

End Class
