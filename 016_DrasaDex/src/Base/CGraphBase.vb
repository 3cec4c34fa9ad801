' A drawing tool on a chart pane (trend line, Fibonacci levels ...). The chart drives it through IOTGraph;
' each tool overrides the members below with its own geometry and settings.
Public MustInherit Class CGraphBase
    Implements IOTGraph

    ''' <summary>
    ''' The tool's bar series. It is set through the DataObject setter or by a subclass's
    ''' Initialize. The TryCast in the setter leaves it Nothing when the chart passes a data object
    ''' that is not a COTDPBase, and Refresh then draws over bars 0 to 0.
    ''' </summary>
    Protected moDP As COTDPBase
    ''' <summary>
    ''' The scale index passed with every device-to-user conversion in DrawTrendLine. The chart sets
    ''' it through GraphScale, and changing it does not mark the tool dirty.
    ''' </summary>
    Protected mlScale As Integer
    ''' <summary>
    ''' The interface Initialize stores it before the subclass's Initialize runs, PictureObject
    ''' returns it, and Terminate clears it. It is private, so a subclass draws on the picture
    ''' handed to its own Initialize.
    ''' </summary>
    Private moPicture As IOTPicture
    ''' <summary>
    ''' The device area of the last Move or Draw call, kept so that Refresh can redraw without the
    ''' chart passing the area again.
    ''' </summary>
    Private mfAreaX As Single, mfAreaY As Single, mfAreaWidth As Single, mfAreaHeight As Single
    ''' <summary>
    ''' Set when a handled MouseUp, a changed DoSettings, a double click that changed settings,
    ''' SetProperties or SetSettings touches the tool. It is cleared only after Draw returns through
    ''' the interface Draw, so a Draw that throws leaves it set; MouseDown, MouseMove, Move,
    ''' Selected and GraphScale leave it alone.
    ''' </summary>
    Private mbDirty As Boolean

    Public MustOverride ReadOnly Property Name() As String
    Public MustOverride Property Selected() As Boolean
    Public MustOverride ReadOnly Property IsEmpty() As Boolean
    ''' <summary>
    ''' Receives the data object already cast to COTDPBase, or Nothing when the cast fails. The base
    ''' does not copy it into moDP, so a tool that needs the series keeps it here.
    ''' </summary>
    Public MustOverride Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
    ''' <summary>
    ''' Runs through the interface Draw after the area fields are stored. nStartRec and nEndRec are
    ''' the bar range, which Refresh gives as 0 to NumRec - 1.
    ''' </summary>
    Public MustOverride Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
    Public MustOverride Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    ''' <summary>
    ''' A True return marks the tool dirty, and the flag stays set until the next Draw even if later
    ''' calls return False.
    ''' </summary>
    Public MustOverride Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Public MustOverride Function GetProperties(ByVal nPropId As Short) As Object
    ''' <summary>
    ''' The interface wrapper marks the tool dirty after every call, whether or not the value
    ''' differs from the current one.
    ''' </summary>
    Public MustOverride Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
    Public MustOverride Function GetSettings() As Byte()
    ''' <summary>
    ''' The chart's value arrives here through CType to Byte(). Nothing arrives as Nothing, while an
    ''' object that is not a byte array throws InvalidCastException before this method runs.
    ''' </summary>
    Public MustOverride Sub SetSettings(ByVal abySettings() As Byte)
    Public MustOverride Function GetTag() As Object
    ''' <summary>
    ''' Setting the tag does not mark the tool dirty.
    ''' </summary>
    Public MustOverride Sub SetTag(ByVal Value As Object)

    ' A tool that does not override these has no own type, cannot be dragged, hit or edited, and never expires.
    Public Overridable ReadOnly Property Type() As enuGraphType
        Get
            Return enuGraphType.enuGraphTypeOther
        End Get
    End Property
    ''' <summary>
    ''' A tool that keeps this default ignores mouse moves, and even an override that returns True
    ''' leaves the dirty flag unchanged.
    ''' </summary>
    Public Overridable Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Return False
    End Function
    ' True when (fX, fY) hits the tool, so the chart may delete it.
    Public Overridable Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        ' This method is also the hit test for a double click, so a tool that keeps this default
        ' never opens its settings from the chart.
        Return False
    End Function
    Public Overridable Function DoSettings(ByVal oParent As Object) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The interface version casts the data object to COTDPBase and passes Nothing when the cast
    ''' fails. The date range and the two points arrive as the chart gives them.
    ''' </summary>
    Public Overridable Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Drops the references to the series and the picture. An override that skips MyBase.Terminate
    ''' leaves both references set.
    ''' </summary>
    Public Overridable Sub Terminate()
        moDP = Nothing : moPicture = Nothing
    End Sub

    ' Draws the line through (fX1,fY1)-(fX2,fY2) in user units on the current scale: a segment, a ray from
    ' point 1 through point 2, or a line across the whole drawing area, as nType says.
    Protected Sub DrawTrendLine(ByVal nType As enuGraphType, ByVal oPCD As IOTPicture, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nLineStyle As enuLineStyle, ByVal lColor As Integer)
        ' The segment type keeps both points as given, and only Line and Ray move an end out to
        ' the edge of the drawing area.
        Dim fXA As Single = fX1, fYA As Single = fY1, fXB As Single = fX2, fYB As Single = fY2
        If nType = enuGraphType.enuGraphTypeLine OrElse nType = enuGraphType.enuGraphTypeRay Then
            ' These are the area's edges in user units. Min and Max below choose among them, so
            ' the code works whether user x grows left to right or the reverse.
            Dim fLeft As Single = oPCD.XDevToUser(fOri_X, mlScale), fRight As Single = oPCD.XDevToUser(fOri_X + fWidth, mlScale)
            ' A vertical line takes its own branch, so the slope is never computed from a zero x
            ' difference. The ray then runs to the edge on point 2's side, and equal y values
            ' count as heading toward the larger user y.
            If fX1 = fX2 Then
                Dim fTop As Single = oPCD.YDevToUser(fOri_Y, mlScale), fBottom As Single = oPCD.YDevToUser(fOri_Y + fHeight, mlScale)
                fYB = If(fY2 >= fY1, Math.Max(fTop, fBottom), Math.Min(fTop, fBottom))
                If nType = enuGraphType.enuGraphTypeLine Then fYA = If(fY2 >= fY1, Math.Min(fTop, fBottom), Math.Max(fTop, fBottom))
            Else
                ' Worked example: points (10, 100) and (20, 110) in an area spanning user x 0 to
                ' 50 give a slope of 1. A ray then ends at (50, 140), and a line also starts at
                ' (0, 90).
                Dim fSlope As Single = (fY2 - fY1) / (fX2 - fX1)
                ' The far end goes to the edge on point 2's side of point 1, so a ray starts at
                ' point 1 and passes through point 2.
                fXB = If(fX2 > fX1, Math.Max(fLeft, fRight), Math.Min(fLeft, fRight))
                fYB = fY1 + (fXB - fX1) * fSlope
                If nType = enuGraphType.enuGraphTypeLine Then
                    ' A full line also extends point A to the opposite edge along the same slope.
                    fXA = If(fX2 > fX1, Math.Min(fLeft, fRight), Math.Max(fLeft, fRight))
                    fYA = fY1 + (fXA - fX1) * fSlope
                End If
            End If
        End If
        oPCD.LineStyle = nLineStyle
        ' Both ends are in user units and nothing here clips them, so a segment is drawn exactly
        ' between its two points.
        oPCD.Line(0, fXA, fYA, fXB, fYB, lColor)
    End Sub

    ' IOTGraph: the chart's calls, handed to the tool's own members.
    Private ReadOnly Property IOTGraph_Name() As String Implements IOTGraph.Name
        Get
            Return Name
        End Get
    End Property
    Private ReadOnly Property IOTGraph_Type() As enuGraphType Implements IOTGraph.Type
        Get
            Return Type
        End Get
    End Property
    ''' <summary>
    ''' Only records the area; it neither redraws nor marks the tool dirty.
    ''' </summary>
    Private Sub IOTGraph_Move(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements IOTGraph.Move
        mfAreaX = fX : mfAreaY = fY : mfAreaWidth = fWidth : mfAreaHeight = fHeight
    End Sub
    Private ReadOnly Property IOTGraph_PictureObject() As IOTPicture Implements IOTGraph.PictureObject
        Get
            Return moPicture
        End Get
    End Property
    Private Sub IOTGraph_Draw(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal lStartRec As Integer, ByVal lEndRec As Integer) Implements IOTGraph.Draw
        ' The area is saved before the subclass draws, so a later Refresh can reuse it.
        mfAreaX = fX : mfAreaY = fY : mfAreaWidth = fWidth : mfAreaHeight = fHeight
        Draw(fX, fY, fWidth, fHeight, lStartRec, lEndRec)
        ' The flag clears only after Draw has run, so the tool counts as clean once it has been
        ' drawn with its latest changes.
        mbDirty = False
    End Sub
    ' Redraws in the area of the last Move or Draw, over all bars.
    Private Sub IOTGraph_Refresh() Implements IOTGraph.Refresh
        ' With no series the range is 0 to 0. With 500 bars it is 0 to 499, and with no bars the
        ' end is -1.
        IOTGraph_Draw(mfAreaX, mfAreaY, mfAreaWidth, mfAreaHeight, 0, If(moDP Is Nothing, 0, moDP.NumRec - 1))
    End Sub
    Private Sub IOTGraph_Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As IOTDP) Implements IOTGraph.Initialize
        moPicture = oPicture
        Initialize(oPicture, oGraphManager, TryCast(oDP, COTDPBase))
    End Sub
    ' True once the tool changed (moved, settings or properties set) and has not been drawn since.
    Private ReadOnly Property IOTGraph_Dirty() As Boolean Implements IOTGraph.Dirty
        Get
            Return mbDirty
        End Get
    End Property
    Private Sub IOTGraph_Terminate() Implements IOTGraph.Terminate
        Terminate()
    End Sub
    Private Function IOTGraph_MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseDown
        Return MouseDown(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
    End Function
    Private Function IOTGraph_MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseMove
        Return MouseMove(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
    End Function
    ''' <summary>
    ''' Scroll events are not passed to the tool: every tool ignores them and reports them as
    ''' unhandled.
    ''' </summary>
    Private Function IOTGraph_MouseScroll(ByVal bScrollUp As Boolean, ByVal nKey As Short, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single) As Boolean Implements IOTGraph.MouseScroll
        Return False
    End Function
    Private Function IOTGraph_MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseUp
        Dim bHandled As Boolean = MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
        ' The Or keeps an earlier change pending, so a False return never clears the flag.
        mbDirty = mbDirty Or bHandled
        Return bHandled
    End Function
    ' A double click on the tool opens its settings.
    Private Function IOTGraph_DblClick(ByVal fX As Single, ByVal fY As Single, ByVal fOriX As Single, ByVal fOriY As Single, ByVal Width As Single, ByVal Height As Single) As Boolean Implements IOTGraph.DblClick
        ' Delete serves as the hit test, so a double click away from the tool is left to the
        ' chart.
        If Not Delete(fX, fY, fOriX, fOriY, Width, Height) Then Return False
        ' Calls the tool's own DoSettings with no parent window. The click counts as handled even
        ' when the settings stay unchanged.
        If DoSettings(Nothing) Then mbDirty = True
        Return True
    End Function
    ' The Delete key removes a selected tool: True tells the chart to drop it.
    Private Function IOTGraph_KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean Implements IOTGraph.KeyDown
        Return nKeyCode = System.Windows.Forms.Keys.Delete AndAlso Selected
    End Function
    Private Function IOTGraph_Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.Delete
        Return Delete(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
    End Function
    Private Property IOTGraph_DataObject() As IOTDP Implements IOTGraph.DataObject
        Get
            Return moDP
        End Get
        Set(ByVal Value As IOTDP)
            ' A value that is not a COTDPBase is stored as Nothing, so the getter then returns
            ' Nothing rather than the object that was set.
            moDP = TryCast(Value, COTDPBase)
        End Set
    End Property
    Private Function IOTGraph_DoSettings(ByVal oParent As Object) As Boolean Implements IOTGraph.DoSettings
        Dim bChanged As Boolean = DoSettings(oParent)
        ' Same rule as MouseUp: only a True result sets the flag, and a False result never clears
        ' it.
        mbDirty = mbDirty Or bChanged
        Return bChanged
    End Function
    Private ReadOnly Property IOTGraph_IsEmpty() As Boolean Implements IOTGraph.IsEmpty
        Get
            Return IsEmpty
        End Get
    End Property
    Private Sub IOTGraph_SetProperties(ByVal PropId As Short, ByVal vProp As Object) Implements IOTGraph.SetProperties
        SetProperties(PropId, vProp)
        mbDirty = True
    End Sub
    Private Function IOTGraph_GetProperties(ByVal PropId As Short) As Object Implements IOTGraph.GetProperties
        Return GetProperties(PropId)
    End Function
    Private Property IOTGraph_GraphScale() As Integer Implements IOTGraph.GraphScale
        Get
            Return mlScale
        End Get
        Set(ByVal Value As Integer)
            ' DrawTrendLine reads the new scale on its next call, and the tool is not marked
            ' dirty.
            mlScale = Value
        End Set
    End Property
    Private Property IOTGraph_Selected() As Boolean Implements IOTGraph.Selected
        Get
            Return Selected
        End Get
        Set(ByVal Value As Boolean)
            Selected = Value
        End Set
    End Property
    Private Sub IOTGraph_SetSettings(ByVal vSettings As Object) Implements IOTGraph.SetSettings
        SetSettings(CType(vSettings, Byte()))
        mbDirty = True
    End Sub
    Private Function IOTGraph_GetSettings() As Object Implements IOTGraph.GetSettings
        Return GetSettings()
    End Function
    Private Sub IOTGraph_SetTag(ByVal VTag As Object) Implements IOTGraph.SetTag
        SetTag(VTag)
    End Sub
    Private Function IOTGraph_GetTag() As Object Implements IOTGraph.GetTag
        Return GetTag()
    End Function
    Private Function IOTGraph_IsOutdated(ByVal oDP As IOTDP, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean Implements IOTGraph.IsOutdated
        ' Uses the same cast as Initialize, so a data object of another type reaches the tool as
        ' Nothing.
        Return IsOutdated(TryCast(oDP, COTDPBase), dMinX, dMaxX, fX1, fY1, fX2, fY2)
    End Function

End Class
