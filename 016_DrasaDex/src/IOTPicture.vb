Option Explicit On

<System.Runtime.InteropServices.Guid(IOTPictureGUID)>
Public Interface IOTPicture
    ' Chart canvas the graphs draw on: user (bar/price) coordinates map to device pixels through scales.
    Property hDC() As Integer
    Property ForeColor() As Integer
    Property BackColor() As Integer
    ''' <summary>
    ''' DrawMode, DrawScale, LineStyle and LineWidth are read-write drawing state. PriceMagnet is
    ''' read-only, but the two point conversions below take their own bPriceMagnet flag on each
    ''' call.
    ''' </summary>
    Property DrawMode() As enuPCDDrawMode
    Property DrawScale() As Integer
    Property LineStyle() As enuLineStyle
    Property LineWidth() As Short
    Property UseClip() As Boolean
    Property BufferDrawing() As Boolean
    ReadOnly Property PriceMagnet() As Boolean

    ''' <summary>
    ''' Each of these conversions takes an nScale, an Integer handle of the kind that
    ''' CreateUserDevScale and GetScale return.
    ''' </summary>
    Function XUserToDev(ByVal fX As Single, ByVal nScale As Integer) As Single
    Function YUserToDev(ByVal fY As Single, ByVal nScale As Integer) As Single
    Function XDevToUser(ByVal fX As Single, ByVal nScale As Integer) As Single
    Function YDevToUser(ByVal fY As Single, ByVal nScale As Integer) As Single
    ''' <summary>
    ''' PointUserToDev and PointDevToUser return both coordinates through ByRef parameters and add a
    ''' bPriceMagnet flag, unlike the single-axis conversions above.
    ''' </summary>
    Sub PointUserToDev(ByVal fX As Single, ByVal fY As Single, ByRef fDevX As Single, ByRef fDevY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer)
    Sub PointDevToUser(ByVal fX As Single, ByVal fY As Single, ByRef fUserX As Single, ByRef fUserY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer)
    Function PointVisible(ByVal fX As Single, ByVal fY As Single, ByVal nScale As Integer) As Boolean
    Function GetScale(ByVal nZone As enuPCDChartZone) As Integer
    ''' <summary>
    ''' GetScaleInfo writes four bounds for a chart zone into ByRef parameters, with a bDevice flag.
    ''' Note the order: min X, min Y, then max X, max Y.
    ''' </summary>
    Sub GetScaleInfo(ByVal nZone As enuPCDChartZone, ByVal bDevice As Boolean, ByRef fMinX As Single, ByRef fMinY As Single, ByRef fMaxX As Single, ByRef fMaxY As Single)
    ''' <summary>
    ''' CreateUserDevScale takes a device rectangle and then a user rectangle, each given as origin,
    ''' width and height, and returns an Integer handle. DestroyScale takes that handle back.
    ''' </summary>
    Function CreateUserDevScale(ByVal fDevOriginX As Single, ByVal fDevOriginY As Single, ByVal fDevWidth As Single, ByVal fDevHeight As Single, ByVal fUserOriginX As Single, ByVal fUserOriginY As Single, ByVal fUserWidth As Single, ByVal fUserHeight As Single) As Integer
    Sub DestroyScale(ByVal nScale As Integer)

    ''' <summary>
    ''' CreateBuffer takes an owner object, an order and a description, and returns an Integer
    ''' handle. EnableBuffer, ClearBuffer, DrawBuffer and DestroyBuffer all take that handle.
    ''' </summary>
    Function CreateBuffer(ByVal oOwner As Object, ByVal nOrder As Integer, ByVal sDescription As String) As Integer
    ''' <summary>
    ''' nScale is Optional and defaults to 0 when omitted.
    ''' </summary>
    Sub EnableBuffer(ByVal nBuffer As Integer, ByVal bEnable As Boolean, Optional ByVal nScale As Integer = 0)
    Sub ClearBuffer(ByVal nBuffer As Integer)
    Sub DrawBuffer(ByVal nBuffer As Integer)
    Sub DestroyBuffer(ByVal nBuffer As Integer)

    ''' <summary>
    ''' Line, LineIntoMargin and VerticalMarker share one signature: a Short line type, two
    ''' endpoints and a color.
    ''' </summary>
    Sub Line(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer)
    Sub LineIntoMargin(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer)
    Sub VerticalMarker(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer)
    ''' <summary>
    ''' PolyLine and Polygon take the point count nPoints separately from the two coordinate arrays,
    ''' so the count passed need not match the array length. Polygon adds a fill color.
    ''' </summary>
    Sub PolyLine(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer)
    Sub Polygon(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer)
    ''' <summary>
    ''' Arc, Ellipse and SineWave each take two corner points, a color, a fill color, a fill style
    ''' and an nIndex. Ellipse and SineWave also take a line style.
    ''' </summary>
    Sub Arc(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fStartAngle As Single, ByVal fEndAngle As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer)
    Sub Ellipse(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nLineStyle As Integer, ByVal nIndex As Integer)
    Sub SineWave(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fAmplitude As Single, ByVal fFrequency As Single, ByVal nLineStyle As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer)
    ''' <summary>
    ''' oColor is typed Object, oFont is Optional with Nothing as its default, and nFormat defaults
    ''' to 0.
    ''' </summary>
    Sub Text(ByVal sText As String, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, Optional ByVal oFont As System.Drawing.Font = Nothing, Optional ByVal nFormat As enuTextFormat = 0)
    ''' <summary>
    ''' TextWidth's font is Optional, TextWidthEx requires one, and TextHeight takes no font at all.
    ''' </summary>
    Function TextWidth(ByVal sText As String, Optional ByVal oFont As System.Drawing.Font = Nothing) As Single
    Function TextWidthEx(ByVal sText As String, ByVal oFont As System.Drawing.Font) As Single
    Function TextHeight(ByVal sText As String) As Single
    Function GetGraphFont() As System.Drawing.Font
    Function Palette(ByVal nIndex As enuPCDPalette) As Integer
    ''' <summary>
    ''' LoadTexture returns an Integer that Texture takes as nTexture.
    ''' </summary>
    Function LoadTexture(ByVal sPath As String, ByVal nSize As Integer, ByVal nTransparentColor As Integer) As Integer
    Sub Texture(ByVal nTexture As Integer, ByVal nColor As Integer, ByVal fU1 As Single, ByVal fV1 As Single, ByVal fU2 As Single, ByVal fV2 As Single, ByVal fOffsetX As Single, ByVal fOffsetY As Single, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)

    ''' <summary>
    ''' GetDefaultSettings returns a Boolean and hands the settings back through the ByRef
    ''' oSettings. SetDefaultSettings takes them by value for the same enuGraphType.
    ''' </summary>
    Function GetDefaultSettings(ByVal nType As enuGraphType, ByRef oSettings As Object) As Boolean
    Sub SetDefaultSettings(ByVal nType As enuGraphType, ByVal oSettings As Object)
    Sub GraphChange(ByVal oGraph As IOTGraph)
    ''' <summary>
    ''' RecalcChart takes an enuRecalcChart and a plot typed Object.
    ''' </summary>
    Sub RecalcChart(ByVal nRecalc As enuRecalcChart, ByVal oPlot As Object)
    Sub Refresh()
    ' A plot pane for the plot sName of type nPlotType (enuPCDChartZone); -1 when the picture has none to give.
    Function GetPlotArea(ByVal sName As String, ByVal nPlotType As enuPlotType) As Integer
End Interface
