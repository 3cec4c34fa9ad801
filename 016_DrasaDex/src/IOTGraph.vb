Option Explicit On

<System.Runtime.InteropServices.Guid(IOTGraphGUID)>
Public Interface IOTGraph
    ReadOnly Property Name() As String
    ReadOnly Property Type() As enuGraphType
    ''' <summary>
    ''' Move and Draw take the same x, y, width and height. Draw adds a record range from lStartRec
    ''' to lEndRec.
    ''' </summary>
    Sub Move(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)
    ReadOnly Property PictureObject() As IOTPicture
    Sub Draw(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal lStartRec As Integer, ByVal lEndRec As Integer)
    Sub Refresh()
    ''' <summary>
    ''' Initialize receives the picture, the manager and the data object. PictureObject reads the
    ''' picture back, while DataObject can also be reassigned later.
    ''' </summary>
    Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As IOTDP)
    ReadOnly Property Dirty() As Boolean
    Sub Terminate()
    ''' <summary>
    ''' The mouse handlers get a point (fX, fY), an origin (fOri_X, fOri_Y) and a size, and each
    ''' returns a Boolean. MouseScroll omits the size, and DblClick names its origin and size
    ''' parameters differently.
    ''' </summary>
    Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Function MouseScroll(ByVal bScrollUp As Boolean, ByVal nKey As Short, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single) As Boolean
    Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Function DblClick(ByVal fX As Single, ByVal fY As Single, ByVal fOriX As Single, ByVal fOriY As Single, ByVal Width As Single, ByVal Height As Single) As Boolean
    Function KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean
    ''' <summary>
    ''' Delete takes the same point, origin and size as MouseDown.
    ''' </summary>
    Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Property DataObject() As IOTDP
    Function DoSettings(ByVal oParent As Object) As Boolean
    ReadOnly Property IsEmpty() As Boolean
    ''' <summary>
    ''' SetProperties and GetProperties are keyed by a Short PropId and pass Object values, so
    ''' nothing here is type-checked at compile time.
    ''' </summary>
    Sub SetProperties(ByVal PropId As Short, ByVal vProp As Object)
    Function GetProperties(ByVal PropId As Short) As Object
    Property GraphScale() As Integer
    Property Selected() As Boolean
    ''' <summary>
    ''' Settings and tag are typed Object, so whatever value a caller passes is accepted by the
    ''' signature.
    ''' </summary>
    Sub SetSettings(ByVal vSettings As Object)
    Function GetSettings() As Object
    Sub SetTag(ByVal VTag As Object)
    Function GetTag() As Object
    ''' <summary>
    ''' IsOutdated takes a data object, a date range from dMinX to dMaxX, and four Single
    ''' coordinates.
    ''' </summary>
    Function IsOutdated(ByVal oDP As IOTDP, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fY1 As Single, ByVal fX1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
End Interface
