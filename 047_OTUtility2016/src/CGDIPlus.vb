Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports DrasaDex

' A picture drawn with GDI+ over a control (ctlSID's signal strip, the strategy finder's summary box):
' the graphs added to it draw in user units that its scales map to pixels (scale 0 is the device), into
' the picture or into buffers that DrawBuffer copies onto it; Render shows the picture on the Graphics
' of the control's paint (GraphicsObject). Colours are OLE colours (BGR), as ReverseColor gives them.
Public Class CGDIPlus
    Implements IOTPicture, IOTGraphManager

    ' An ARGB colour (Color.ToArgb) as an OLE colour: red and blue swapped, alpha dropped.
    Public Shared Function ReverseColor(ByVal nArgb As Integer) As Integer
        ' The low byte (blue) moves up to bits 16-23, the green byte stays in place, and bits
        ' 16-23 (red) move down to the low byte. The mask after the right shift also removes alpha
        ' and any sign bits. For example, &HFF102030 gives &H300000 Or &H2000 Or &H10 = &H302010.
        Return ((nArgb And &HFF) << 16) Or (nArgb And &HFF00) Or ((nArgb >> 16) And &HFF)
    End Function

    Private moControl As Control
    ''' <summary>
    ''' The picture starts at 1×1, so text measuring and Render work before Initialize. Resize later
    ''' replaces it with a bitmap of the control's size.
    ''' </summary>
    Private moPicture As New Bitmap(1, 1)
    ''' <summary>
    ''' Where Draw paints: the picture itself or the buffer last enabled. Every method that disposes
    ''' or replaces a buffer first points this back at moPicture, so Draw never paints into a
    ''' disposed bitmap.
    ''' </summary>
    Private moTarget As Bitmap
    Private moGraphics As Graphics
    ''' <summary>
    ''' The index is the scale number. Entry 0, added in New, is never overwritten or destroyed.
    ''' Destroyed entries keep their slot with bUsed False, so other scale numbers stay valid.
    ''' </summary>
    Private ReadOnly matScales As New List(Of TypeUserScale)
    Private ReadOnly moBuffers As New Dictionary(Of Integer, Bitmap)
    ''' <summary>
    ''' Buffer numbers are incremented before use, so the first buffer is 1. Numbers are never
    ''' handed out twice, even after DestroyBuffer.
    ''' </summary>
    Private mnNextBuffer As Integer
    Private ReadOnly moGraphs As New List(Of IOTGraph)
    Private ReadOnly moZones As New Dictionary(Of IOTGraph, enuPCDChartZone)
    ''' <summary>
    ''' Set only by MouseDown when a graph takes the click. DeleteGraph clears it when that graph is
    ''' removed.
    ''' </summary>
    Private moSelected As IOTGraph
    Private ReadOnly moDefaultSettings As New Dictionary(Of enuGraphType, Object)
    Private mnForeColor, mnBackColor As Integer
    ''' <summary>
    ''' mnDrawScale is the scale every drawing call converts through and clips to. Both the
    ''' DrawScale property and EnableBuffer set it.
    ''' </summary>
    Private mnHDC, mnDrawScale As Integer
    Private mnDrawMode As enuPCDDrawMode = enuPCDDrawMode.enuDrawCopyPen
    Private mnLineStyle As enuLineStyle
    Private mnLineWidth As Short = 1
    Private mbUseClip, mbBufferDrawing As Boolean

    Public Sub New()
        ' Scale 0 keeps all-zero widths and heights, so the conversion functions pass coordinates
        ' through unchanged: in scale 0, user units are pixels.
        matScales.Add(New TypeUserScale With {.bUsed = True})
        moTarget = moPicture
        ' Kept as a Win32 (BGR) value like the other colours. Render converts it back to clear the
        ' picture.
        mnBackColor = ColorTranslator.ToWin32(Color.White)
    End Sub

    ' The control the picture covers: its size is the picture's, and it is repainted when shown.
    Public Sub Initialize(ByVal oControl As Control)
        moControl = oControl
        ' Sizes the picture to the control at once, so scales and measurements see real dimensions
        ' before the first Render.
        Resize()
    End Sub

    ' The Graphics of the control's paint event, set for the one Render or Refresh that paints it.
    Public Property GraphicsObject() As Graphics
        Get
            Return moGraphics
        End Get
        Set(ByVal value As Graphics)
            moGraphics = value
        End Set
    End Property

    ' The picture is cleared and each graph draws over the whole area; then it is shown on GraphicsObject
    ' (or the control is asked to repaint when no paint is under way).
    Public Sub Render()
        ' Resizing first means a control that changed size gets a fresh bitmap before anything is
        ' drawn. A resize discards the old content, which the clear below would erase anyway.
        Resize()
        Using g As Graphics = Graphics.FromImage(moPicture)
            g.Clear(ColorTranslator.FromWin32(mnBackColor))
        End Using
        ' The loop walks a copy of the list, so a graph that adds or deletes graphs while drawing
        ' does not disturb it. Graphs draw in the order they were added, so later ones paint over
        ' earlier ones.
        For Each oGraph As IOTGraph In moGraphs.ToArray
            ' A graph on a canvas control of its own (a chart) draws there over this picture's size and is copied here.
            Dim oCanvas As Control = TryCast(oGraph.PictureObject, Control)
            ' A canvas control is stretched to the picture's size before its graph draws, so its
            ' copy lines up pixel for pixel.
            If oCanvas IsNot Nothing AndAlso oCanvas IsNot moControl Then oCanvas.Bounds = New Rectangle(0, 0, moPicture.Width, moPicture.Height)
            oGraph.Draw(0, 0, moPicture.Width, moPicture.Height, -1, -1)
            ' DrawToBitmap paints the whole canvas into the rectangle. Whatever earlier graphs
            ' drew in that area is therefore covered.
            If oCanvas IsNot Nothing AndAlso oCanvas IsNot moControl Then oCanvas.DrawToBitmap(moPicture, New Rectangle(0, 0, moPicture.Width, moPicture.Height))
        Next
        Show()
    End Sub

    Private Sub Resize()
        ' Bitmap needs positive dimensions. A control with no size (not yet laid out, or
        ' minimised) keeps the current picture.
        If moControl Is Nothing OrElse moControl.Width < 1 OrElse moControl.Height < 1 Then Exit Sub
        ' With an unchanged size the bitmap is reused, so Render does not allocate a new one on
        ' every call.
        If moControl.Width = moPicture.Width AndAlso moControl.Height = moPicture.Height Then Exit Sub
        ' Whether the picture was the draw target must be read before it is disposed. A buffer
        ' that is the target stays the target and keeps its own size until EnableBuffer renews it.
        Dim bTarget As Boolean = (moTarget Is moPicture)
        moPicture.Dispose()
        moPicture = New Bitmap(moControl.Width, moControl.Height)
        If bTarget Then moTarget = moPicture
    End Sub

    Private Sub Show()
        ' During a paint, the picture is copied to the paint Graphics at the origin without
        ' scaling. Outside a paint, the control is invalidated so that its paint event can show
        ' the picture.
        If moGraphics IsNot Nothing Then
            moGraphics.DrawImageUnscaled(moPicture, 0, 0)
        ElseIf moControl IsNot Nothing AndAlso Not mbBufferDrawing Then
            moControl.Invalidate()
        End If
    End Sub

    '--- properties --------------------------------------------------------------------------------------

    Public Property hDC() As Integer Implements IOTPicture.hDC
        Get
            Return mnHDC
        End Get
        Set(ByVal value As Integer)
            mnHDC = value
        End Set
    End Property

    Public Property ForeColor() As Integer Implements IOTPicture.ForeColor
        Get
            Return mnForeColor
        End Get
        Set(ByVal value As Integer)
            mnForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' The new colour takes effect only at the next Render, which clears the picture with it.
    ''' </summary>
    Public Property BackColor() As Integer Implements IOTPicture.BackColor
        Get
            Return mnBackColor
        End Get
        Set(ByVal value As Integer)
            mnBackColor = value
        End Set
    End Property

    Public Property DrawMode() As enuPCDDrawMode Implements IOTPicture.DrawMode
        Get
            Return mnDrawMode
        End Get
        Set(ByVal value As enuPCDDrawMode)
            mnDrawMode = value
        End Set
    End Property

    ''' <summary>
    ''' Any number is accepted. UserScale treats an unknown or destroyed scale as scale 0.
    ''' </summary>
    Public Property DrawScale() As Integer Implements IOTPicture.DrawScale
        Get
            Return mnDrawScale
        End Get
        Set(ByVal value As Integer)
            mnDrawScale = value
        End Set
    End Property

    Public Property LineStyle() As enuLineStyle Implements IOTPicture.LineStyle
        Get
            Return mnLineStyle
        End Get
        Set(ByVal value As enuLineStyle)
            mnLineStyle = value
        End Set
    End Property

    ''' <summary>
    ''' MakePen raises a width of 0 or less to 1.
    ''' </summary>
    Public Property LineWidth() As Short Implements IOTPicture.LineWidth
        Get
            Return mnLineWidth
        End Get
        Set(ByVal value As Short)
            mnLineWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Clipping applies to every later Draw until it is turned off, using the draw scale's area at
    ''' the time of each call.
    ''' </summary>
    Public Property UseClip() As Boolean Implements IOTPicture.UseClip
        Get
            Return mbUseClip
        End Get
        Set(ByVal value As Boolean)
            mbUseClip = value
        End Set
    End Property

    ' While True, drawing is not shown until Render or Refresh.
    Public Property BufferDrawing() As Boolean Implements IOTPicture.BufferDrawing
        Get
            Return mbBufferDrawing
        End Get
        Set(ByVal value As Boolean)
            mbBufferDrawing = value
        End Set
    End Property

    Public ReadOnly Property PriceMagnet() As Boolean Implements IOTPicture.PriceMagnet
        Get
            ' Because this is always False, PointUserToDev and PointDevToUser map points straight
            ' through.
            Return False
        End Get
    End Property

    '--- scales: a device rectangle (top left, size) whose bottom edge is the user origin, user Y up -------

    Public Function CreateUserDevScale(ByVal fDevOriginX As Single, ByVal fDevOriginY As Single, ByVal fDevWidth As Single, ByVal fDevHeight As Single, ByVal fUserOriginX As Single, ByVal fUserOriginY As Single, ByVal fUserWidth As Single, ByVal fUserHeight As Single) As Integer Implements IOTPicture.CreateUserDevScale
        Dim t As New TypeUserScale With {.bUsed = True, .nChartZone = enuPCDChartZone.enuChartZoneNone}
        ' The device origin moves to the rectangle's bottom edge and the device height is negated,
        ' so user Y grows upward. For example, device (10,20,100,50) with user (0,0,10,5): device
        ' origin Y is 70 and height -50. User (10,5) then maps to x 10+10·100/10 = 110 and y
        ' 70+5·(-50)/5 = 20, the top right corner.
        t.tDevScale = New tScale With {.fOriginX = fDevOriginX, .fOriginY = fDevOriginY + fDevHeight, .fWidth = fDevWidth, .fHeight = -fDevHeight}
        t.tUserScale = New tScale With {.fOriginX = fUserOriginX, .fOriginY = fUserOriginY, .fWidth = fUserWidth, .fHeight = fUserHeight}
        ' The search starts at 1 so scale 0 is never taken. The first destroyed slot is reused, so
        ' a freed number can come back for a new scale.
        Dim n As Integer = matScales.FindIndex(1, Function(s) Not s.bUsed)
        If n < 0 Then matScales.Add(t) : Return matScales.Count - 1
        matScales(n) = t
        Return n
    End Function

    Public Sub DestroyScale(ByVal nScale As Integer) Implements IOTPicture.DestroyScale
        ' Resetting the entry marks it unused without shrinking the list, so other scale numbers
        ' keep their meaning. Scale 0 and out-of-range numbers are ignored.
        If nScale > 0 AndAlso nScale < matScales.Count Then matScales(nScale) = New TypeUserScale
    End Sub

    Public Function GetScale(ByVal nZone As enuPCDChartZone) As Integer Implements IOTPicture.GetScale
        ' Every zone maps to the device scale, since this picture has no chart zones.
        Return 0
    End Function

    Public Sub GetScaleInfo(ByVal nZone As enuPCDChartZone, ByVal bDevice As Boolean, ByRef fMinX As Single, ByRef fMinY As Single, ByRef fMaxX As Single, ByRef fMaxY As Single) Implements IOTPicture.GetScaleInfo
        ' Always the whole picture in pixels, whatever the zone and bDevice.
        fMinX = 0 : fMinY = 0 : fMaxX = moPicture.Width : fMaxY = moPicture.Height
    End Sub

    Private Function UserScale(ByVal nScale As Integer) As TypeUserScale
        ' Unknown, destroyed or non-positive numbers fall back to scale 0, the identity mapping.
        If nScale > 0 AndAlso nScale < matScales.Count AndAlso matScales(nScale).bUsed Then Return matScales(nScale)
        Return matScales(0)
    End Function

    Public Function XUserToDev(ByVal fX As Single, ByVal nScale As Integer) As Single Implements IOTPicture.XUserToDev
        Dim t As TypeUserScale = UserScale(nScale)
        ' A zero user width, as in scale 0, passes X through unchanged and avoids a division by
        ' zero.
        If t.tUserScale.fWidth = 0 Then Return fX
        ' A linear map from the user origin to the device origin. With the scale example above,
        ' user x 5 gives 10 + 5·100/10 = 60.
        Return t.tDevScale.fOriginX + (fX - t.tUserScale.fOriginX) * t.tDevScale.fWidth / t.tUserScale.fWidth
    End Function

    Public Function YUserToDev(ByVal fY As Single, ByVal nScale As Integer) As Single Implements IOTPicture.YUserToDev
        Dim t As TypeUserScale = UserScale(nScale)
        If t.tUserScale.fHeight = 0 Then Return fY
        ' The device height is negative for scales from CreateUserDevScale, so a larger user Y
        ' gives a smaller pixel Y. In the example, user y 0 gives 70, the bottom edge.
        Return t.tDevScale.fOriginY + (fY - t.tUserScale.fOriginY) * t.tDevScale.fHeight / t.tUserScale.fHeight
    End Function

    Public Function XDevToUser(ByVal fX As Single, ByVal nScale As Integer) As Single Implements IOTPicture.XDevToUser
        Dim t As TypeUserScale = UserScale(nScale)
        If t.tDevScale.fWidth = 0 Then Return fX
        ' This is the inverse of XUserToDev. In the example, pixel 60 gives back 0 +
        ' (60-10)·10/100 = 5.
        Return t.tUserScale.fOriginX + (fX - t.tDevScale.fOriginX) * t.tUserScale.fWidth / t.tDevScale.fWidth
    End Function

    Public Function YDevToUser(ByVal fY As Single, ByVal nScale As Integer) As Single Implements IOTPicture.YDevToUser
        Dim t As TypeUserScale = UserScale(nScale)
        If t.tDevScale.fHeight = 0 Then Return fY
        ' The inverse of YUserToDev. In the example, pixel 20 gives back (20-70)·5/(-50) = 5.
        Return t.tUserScale.fOriginY + (fY - t.tDevScale.fOriginY) * t.tUserScale.fHeight / t.tDevScale.fHeight
    End Function

    Public Sub PointUserToDev(ByVal fX As Single, ByVal fY As Single, ByRef fDevX As Single, ByRef fDevY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer) Implements IOTPicture.PointUserToDev
        fDevX = XUserToDev(fX, nScale) : fDevY = YUserToDev(fY, nScale)
    End Sub

    Public Sub PointDevToUser(ByVal fX As Single, ByVal fY As Single, ByRef fUserX As Single, ByRef fUserY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer) Implements IOTPicture.PointDevToUser
        fUserX = XDevToUser(fX, nScale) : fUserY = YDevToUser(fY, nScale)
    End Sub

    Public Function PointVisible(ByVal fX As Single, ByVal fY As Single, ByVal nScale As Integer) As Boolean Implements IOTPicture.PointVisible
        ' The point is converted to pixels and tested against the scale's device rectangle.
        ' RectangleF.Contains excludes the right and bottom edges, which is why DevArea extends
        ' them by 1.
        Return DevArea(nScale).Contains(XUserToDev(fX, nScale), YUserToDev(fY, nScale))
    End Function

    Private Function DevArea(ByVal nScale As Integer) As RectangleF
        Dim t As tScale = UserScale(nScale).tDevScale
        ' Scale 0, or a scale without device width, covers the whole picture.
        If nScale = 0 OrElse t.fWidth = 0 Then Return New RectangleF(0, 0, moPicture.Width, moPicture.Height)
        ' Min and Max order the corners, because the device height is negative after
        ' CreateUserDevScale. In the example, (origin 70, height -50) gives top 20 and bottom 71;
        ' (10, width 100) gives left 10 and right 111. The +1 includes the last pixel row and
        ' column.
        Return RectangleF.FromLTRB(Math.Min(t.fOriginX, t.fOriginX + t.fWidth), Math.Min(t.fOriginY, t.fOriginY + t.fHeight), Math.Max(t.fOriginX, t.fOriginX + t.fWidth) + 1, Math.Max(t.fOriginY, t.fOriginY + t.fHeight) + 1)
    End Function

    '--- buffers: layers drawn into while enabled, copied onto the picture by DrawBuffer ---------------------

    Public Function CreateBuffer(ByVal oOwner As Object, ByVal nOrder As Integer, ByVal sDescription As String) As Integer Implements IOTPicture.CreateBuffer
        mnNextBuffer += 1
        ' A buffer is sized to the picture when created and starts fully transparent, as a new
        ' Bitmap is.
        moBuffers(mnNextBuffer) = New Bitmap(moPicture.Width, moPicture.Height)
        Return mnNextBuffer
    End Function

    Public Sub EnableBuffer(ByVal nBuffer As Integer, ByVal bEnable As Boolean, Optional ByVal nScale As Integer = 0) Implements IOTPicture.EnableBuffer
        ' Unknown buffer numbers are ignored, here and in the other buffer methods.
        If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
        ' After the picture has been resized, the buffer is replaced by a blank one of the new
        ' size, and its old content is lost. The target is moved off the old bitmap before it is
        ' disposed.
        If moBuffers(nBuffer).Size <> moPicture.Size Then
            If moTarget Is moBuffers(nBuffer) Then moTarget = moPicture
            moBuffers(nBuffer).Dispose()
            moBuffers(nBuffer) = New Bitmap(moPicture.Width, moPicture.Height)
        End If
        ' Disabling makes the picture the target again, even if a different buffer was enabled.
        moTarget = If(bEnable, moBuffers(nBuffer), moPicture)
        ' Only enabling changes the draw scale (to scale 0 by default). Disabling leaves it as it
        ' was.
        If bEnable Then mnDrawScale = nScale
    End Sub

    Public Sub ClearBuffer(ByVal nBuffer As Integer) Implements IOTPicture.ClearBuffer
        If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
        Using g As Graphics = Graphics.FromImage(moBuffers(nBuffer))
            ' Clearing to transparent, rather than to the back colour, lets DrawBuffer lay only
            ' what was drawn over the picture.
            g.Clear(Color.Transparent)
        End Using
    End Sub

    Public Sub DrawBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DrawBuffer
        If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
        ' Copying a buffer also ends drawing into it.
        If moTarget Is moBuffers(nBuffer) Then moTarget = moPicture
        Using g As Graphics = Graphics.FromImage(moPicture)
            ' The buffer is alpha-blended onto the picture, with transparent pixels leaving the
            ' picture as it was. Nothing is shown here: the copy reaches the screen when the
            ' picture is next shown. Render clears the picture before its graphs draw.
            g.DrawImageUnscaled(moBuffers(nBuffer), 0, 0)
        End Using
    End Sub

    Public Sub DestroyBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DestroyBuffer
        If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
        If moTarget Is moBuffers(nBuffer) Then moTarget = moPicture
        moBuffers(nBuffer).Dispose()
        ' Once removed, the number is never reused, because mnNextBuffer only grows.
        moBuffers.Remove(nBuffer)
    End Sub

    '--- drawing in the draw scale's user units --------------------------------------------------------------

    Private Function DevPoint(ByVal fX As Single, ByVal fY As Single) As PointF
        ' Conversion uses the draw scale in effect when the call is made.
        Return New PointF(XUserToDev(fX, mnDrawScale), YUserToDev(fY, mnDrawScale))
    End Function

    Private Function DevRect(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As RectangleF
        Dim p1 As PointF = DevPoint(fX1, fY1), p2 As PointF = DevPoint(fX2, fY2)
        ' Ordering the coordinates gives a positive size whatever corners are passed. Under a
        ' scale with upward user Y, the first user point is often the bottom corner.
        Return RectangleF.FromLTRB(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y))
    End Function

    Private Function MakePen(ByVal oColor As Color) As Pen
        ' The Short width is widened to Integer so Math.Max can apply the floor of 1.
        Dim oPen As New Pen(oColor, Math.Max(1, CInt(mnLineWidth)))
        ' Solid lines are the default. Any style not listed, including transparent, keeps a solid
        ' pen; transparent is stopped earlier in Draw.
        Select Case mnLineStyle
            Case enuLineStyle.enuLineStyleDash : oPen.DashStyle = DashStyle.Dash
            Case enuLineStyle.enuLineStyleDot : oPen.DashStyle = DashStyle.Dot
            Case enuLineStyle.enuLineStyleDashDot : oPen.DashStyle = DashStyle.DashDot
            Case enuLineStyle.enuLineStyleDashDotDot : oPen.DashStyle = DashStyle.DashDotDot
        End Select
        Return oPen
    End Function

    ' Draws on the target (picture or enabled buffer), clipped to the draw scale's area when UseClip is on.
    Private Sub Draw(ByVal nColor As Integer, ByVal oDraw As Action(Of Graphics, Color))
        ' A transparent line style or the Nop mode suppresses every kind of drawing, fills and
        ' text included. Any other draw mode paints as a plain copy.
        If mnLineStyle = enuLineStyle.enuLineStyleTransparent OrElse mnDrawMode = enuPCDDrawMode.enuDrawNop Then Exit Sub
        Using g As Graphics = Graphics.FromImage(moTarget)
            ' The clip is the device rectangle of the current draw scale, which is the whole
            ' picture for scale 0.
            If mbUseClip Then g.SetClip(DevArea(mnDrawScale))
            ' Masking to 24 bits drops any high byte before the BGR value is converted. For
            ' example, -1 becomes &HFFFFFF, which is white.
            oDraw(g, ColorTranslator.FromWin32(nColor And &HFFFFFF))
        End Using
        ' Each drawing call on the picture is shown at once unless BufferDrawing is on. Drawing
        ' into a buffer is never shown here.
        If moTarget Is moPicture AndAlso Not mbBufferDrawing Then Show()
    End Sub

    ' nLineType 22 (B) draws the box with the two points as corners, 38 (BF) fills it.
    Public Sub Line(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.Line
        ' Points and box are converted before the lambda, so they use the draw scale at the time
        ' of the call.
        Dim p1 As PointF = DevPoint(fX1, fY1), p2 As PointF = DevPoint(fX2, fY2), r As RectangleF = DevRect(fX1, fY1, fX2, fY2)
        Draw(nColor, Sub(g, c)
                         Using oPen As Pen = MakePen(c)
                             Select Case nLineType
                                 Case enuLineFlags.B : g.DrawRectangle(oPen, r.X, r.Y, r.Width, r.Height)
                                 Case enuLineFlags.BF
                                     ' FillRectangle leaves out the right and bottom edges, so 1
                                     ' is added to cover the same pixels the B outline would draw.
                                     Using oBrush As New SolidBrush(c) : g.FillRectangle(oBrush, r.X, r.Y, r.Width + 1, r.Height + 1) : End Using
                                 ' Any other line type draws a plain line between the two points.
                                 Case Else : g.DrawLine(oPen, p1, p2)
                             End Select
                         End Using
                     End Sub)
    End Sub

    Public Sub LineIntoMargin(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.LineIntoMargin
        ' This picture has no margin outside its scales, so this draws exactly as Line does.
        Line(nLineType, fX1, fY1, fX2, fY2, nColor)
    End Sub

    ' A vertical marker runs at x1 from the top to the bottom of the draw scale's area.
    Public Sub VerticalMarker(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.VerticalMarker
        ' The area already extends 1 past the bottom edge, so the marker ends at Bottom - 1, the
        ' last row of the area.
        Dim r As RectangleF = DevArea(mnDrawScale), fX As Single = XUserToDev(fX1, mnDrawScale)
        Draw(nColor, Sub(g, c)
                         Using oPen As Pen = MakePen(c) : g.DrawLine(oPen, fX, r.Top, fX, r.Bottom - 1) : End Using
                     End Sub)
    End Sub

    Private Function DevPoints(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer) As PointF()
        ' The arrays must hold at least nPoints entries. Only that many are converted.
        Dim ap(nPoints - 1) As PointF
        For i As Integer = 0 To nPoints - 1 : ap(i) = DevPoint(afX(i), afY(i)) : Next
        Return ap
    End Function

    Public Sub PolyLine(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer) Implements IOTPicture.PolyLine
        ' DrawLines needs at least two points.
        If nPoints < 2 Then Exit Sub
        Dim ap() As PointF = DevPoints(afX, afY, nPoints)
        Draw(nColor, Sub(g, c)
                         Using oPen As Pen = MakePen(c) : g.DrawLines(oPen, ap) : End Using
                     End Sub)
    End Sub

    ' The fill colour -1 leaves the polygon unfilled.
    Public Sub Polygon(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer) Implements IOTPicture.Polygon
        If nPoints < 2 Then Exit Sub
        Dim ap() As PointF = DevPoints(afX, afY, nPoints)
        ' The fill is drawn before the outline so the outline stays on top. Each of them is shown
        ' separately unless BufferDrawing is on.
        If nFillColor <> -1 Then Draw(nFillColor, Sub(g, c)
                                                      Using oBrush As New SolidBrush(c) : g.FillPolygon(oBrush, ap) : End Using
                                                  End Sub)
        Draw(nColor, Sub(g, c)
                         Using oPen As Pen = MakePen(c) : g.DrawPolygon(oPen, ap) : End Using
                     End Sub)
    End Sub

    ' The arc of the ellipse in the box (x1,y1)-(x2,y2) from fStartAngle to fEndAngle (degrees, counter-clockwise);
    ' equal angles draw the whole ellipse. nFillStyle 0 fills with nFillColor.
    Public Sub Arc(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fStartAngle As Single, ByVal fEndAngle As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.Arc
        Dim r As RectangleF = DevRect(fX1, fY1, fX2, fY2)
        ' A box smaller than one pixel in either direction draws nothing.
        If r.Width < 1 OrElse r.Height < 1 Then Exit Sub
        ' GDI+ measures angles clockwise with Y down, so the start angle and sweep are negated.
        ' VB's Mod keeps the sign of a negative difference, which the added 360 corrects. For
        ' example, start 300 and end 30: -270 Mod 360 = -270, plus 360 is 90, Mod 360 is 90,
        ' giving a sweep of -90.
        Dim fSweep As Single = If(fStartAngle = fEndAngle, 360, -(((fEndAngle - fStartAngle) Mod 360 + 360) Mod 360))
        ' Fill style 0 fills the pie wedge to the centre before the arc is drawn over it. Other
        ' styles draw the arc only.
        If nFillStyle = 0 Then Draw(nFillColor, Sub(g, c)
                                                    Using oBrush As New SolidBrush(c) : g.FillPie(oBrush, r.X, r.Y, r.Width, r.Height, -fStartAngle, fSweep) : End Using
                                                End Sub)
        Draw(nColor, Sub(g, c)
                         Using oPen As Pen = MakePen(c) : g.DrawArc(oPen, r.X, r.Y, r.Width, r.Height, -fStartAngle, fSweep) : End Using
                     End Sub)
    End Sub

    Public Sub Ellipse(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nLineStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.Ellipse
        Dim nOld As enuLineStyle = mnLineStyle
        ' The line style is swapped only for this call and then restored. Angles 0 and 0 make Arc
        ' draw the whole ellipse.
        mnLineStyle = CType(nLineStyle, enuLineStyle)
        Arc(fX1, fY1, fX2, fY2, 0, 0, nColor, nFillColor, nFillStyle, nIndex)
        mnLineStyle = nOld
    End Sub

    Public Sub SineWave(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fAmplitude As Single, ByVal fFrequency As Single, ByVal nLineStyle As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.SineWave
        ' 64 segments, so 65 points including both ends.
        Const cnSteps As Integer = 64
        Dim afX(cnSteps) As Single, afY(cnSteps) As Single
        For i As Integer = 0 To cnSteps
            afX(i) = fX1 + (fX2 - fX1) * i / cnSteps
            ' The wave follows the straight line from (x1,y1) to (x2,y2) and is offset only
            ' vertically, by fAmplitude user units. fFrequency counts full periods over the whole
            ' length: with 2, point 8 is at sin(π/2), a full-amplitude peak.
            afY(i) = CSng(fY1 + (fY2 - fY1) * i / cnSteps + fAmplitude * Math.Sin(2 * Math.PI * fFrequency * i / cnSteps))
        Next
        Dim nOld As enuLineStyle = mnLineStyle
        ' Here too, the line style applies to this call only.
        mnLineStyle = CType(nLineStyle, enuLineStyle)
        PolyLine(afX, afY, cnSteps + 1, nColor)
        mnLineStyle = nOld
    End Sub

    ' Text at (x,y) of the draw scale, aligned by nFormat around that point (or in the box when width and
    ' height are given); oColor is an OLE colour, a Color, or Nothing for the fore colour.
    Public Sub Text(ByVal sText As String, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, Optional ByVal oFont As Font = Nothing, Optional ByVal nFormat As enuTextFormat = 0) Implements IOTPicture.Text
        If String.IsNullOrEmpty(sText) Then Exit Sub
        ' A Color is converted to BGR. Any other object must convert to an Integer OLE colour.
        Dim nColor As Integer = If(oColor Is Nothing, mnForeColor, If(TypeOf oColor Is Color, ColorTranslator.ToWin32(CType(oColor, Color)), CInt(oColor)))
        Dim oUse As Font = If(oFont, GetGraphFont()), p As PointF = DevPoint(fX, fY)
        ' The size is measured unbounded, on the picture's Graphics.
        Dim s As New SizeF(TextWidthEx(sText, oUse), oUse.GetHeight)
        ' The box is at least as large as the text. A negative width or height is taken by its
        ' absolute value.
        Dim r As New RectangleF(p.X, p.Y, Math.Max(Math.Abs(fWidth), s.Width), Math.Max(Math.Abs(fHeight), s.Height))
        ' Alignment shifts the box only when no width is given; with a width, the text starts at
        ' the point. For example, text 40 pixels wide with HCenter at pixel 100 starts at 80.
        If fWidth = 0 Then
            ' If both HCenter and Right are set, HCenter wins.
            If (nFormat And enuTextFormat.enuTextFormatHCenter) <> 0 Then r.X -= s.Width / 2 Else If (nFormat And enuTextFormat.enuTextFormatRight) <> 0 Then r.X -= s.Width
        End If
        If fHeight = 0 Then
            ' If both VCenter and Bottom are set, VCenter wins.
            If (nFormat And enuTextFormat.enuTextFormatVCenter) <> 0 Then r.Y -= s.Height / 2 Else If (nFormat And enuTextFormat.enuTextFormatBottom) <> 0 Then r.Y -= s.Height
        End If
        Draw(nColor, Sub(g, c)
                         ' DrawString wraps and clips the text to the box.
                         Using oBrush As New SolidBrush(c) : g.DrawString(sText, oUse, oBrush, r) : End Using
                     End Sub)
    End Sub

    Public Function TextWidth(ByVal sText As String, Optional ByVal oFont As Font = Nothing) As Single Implements IOTPicture.TextWidth
        Return TextWidthEx(sText, If(oFont, GetGraphFont()))
    End Function

    Public Function TextWidthEx(ByVal sText As String, ByVal oFont As Font) As Single Implements IOTPicture.TextWidthEx
        Using g As Graphics = Graphics.FromImage(moPicture)
            ' Nothing is measured as an empty string.
            Return g.MeasureString(If(sText, ""), If(oFont, GetGraphFont())).Width
        End Using
    End Function

    Public Function TextHeight(ByVal sText As String) As Single Implements IOTPicture.TextHeight
        Using g As Graphics = Graphics.FromImage(moPicture)
            ' Always measured in the graph font. Multi-line text measures all its lines.
            Return g.MeasureString(If(sText, ""), GetGraphFont()).Height
        End Using
    End Function

    Public Function GetGraphFont() As Font Implements IOTPicture.GetGraphFont
        ' Once Initialize has run, text follows the control's font.
        Return If(moControl Is Nothing, SystemFonts.DefaultFont, moControl.Font)
    End Function

    Public Function Palette(ByVal nIndex As enuPCDPalette) As Integer Implements IOTPicture.Palette
        ' Every palette index gives the current fore colour.
        Return mnForeColor
    End Function

    ' Textures are the chart canvas's; this picture has none.
    Public Function LoadTexture(ByVal sPath As String, ByVal nSize As Integer, ByVal nTransparentColor As Integer) As Integer Implements IOTPicture.LoadTexture
        Return 0
    End Function

    Public Sub Texture(ByVal nTexture As Integer, ByVal nColor As Integer, ByVal fU1 As Single, ByVal fV1 As Single, ByVal fU2 As Single, ByVal fV2 As Single, ByVal fOffsetX As Single, ByVal fOffsetY As Single, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements IOTPicture.Texture
    End Sub

    Public Function GetDefaultSettings(ByVal nType As enuGraphType, ByRef oSettings As Object) As Boolean Implements IOTPicture.GetDefaultSettings
        ' When no settings are stored for the type, TryGetValue returns False and sets oSettings
        ' to Nothing.
        Return moDefaultSettings.TryGetValue(nType, oSettings)
    End Function

    Public Sub SetDefaultSettings(ByVal nType As enuGraphType, ByVal oSettings As Object) Implements IOTPicture.SetDefaultSettings
        ' Storing again for a type replaces the earlier settings.
        moDefaultSettings(nType) = oSettings
    End Sub

    Public Sub GraphChange(ByVal oGraph As IOTGraph) Implements IOTPicture.GraphChange
        ' A change only invalidates the control. Redrawing is left to its paint.
        If moControl IsNot Nothing Then moControl.Invalidate()
    End Sub

    Public Sub RecalcChart(ByVal nRecalc As enuRecalcChart, ByVal oPlot As Object) Implements IOTPicture.RecalcChart
        If moControl IsNot Nothing Then moControl.Invalidate()
    End Sub

    Public Sub Refresh() Implements IOTPicture.Refresh
        ' Refresh redraws everything, just as Render does.
        Render()
    End Sub

    '=== IOTGraphManager: the graphs drawn on this picture and the mouse ====================================

    Public ReadOnly Property SelectedGraph() As IOTGraph Implements IOTGraphManager.SelectedGraph
        Get
            Return moSelected
        End Get
    End Property

    Public Sub AddGraph(ByVal oGraph As IOTGraph) Implements IOTGraphManager.AddGraph
        ' Graphs added this way cover the whole picture.
        AddGraph(oGraph, enuPCDChartZone.enuChartZoneNone)
    End Sub

    ' A graph drawn over the whole picture (zone -1) or in a zone, managed here; it draws on this picture unless it
    ' has a canvas of its own.
    Public Sub AddGraph(ByVal oGraph As IOTGraph, ByVal nZone As enuPCDChartZone) Implements IOTGraphManager.AddGraph
        ' Nothing and graphs already managed are ignored, so a graph is never drawn twice.
        If oGraph Is Nothing OrElse moGraphs.Contains(oGraph) Then Exit Sub
        ' A graph with no picture yet (or already this one) is initialised with this object as
        ' both picture and manager. A graph with its own canvas keeps it, and Render copies that
        ' canvas here.
        If oGraph.PictureObject Is Nothing OrElse oGraph.PictureObject Is Me Then oGraph.Initialize(Me, Me, Nothing)
        moGraphs.Add(oGraph)
        moZones(oGraph) = nZone
    End Sub

    Public Sub DeleteGraph(ByVal oGraph As Object) Implements IOTGraphManager.DeleteGraph
        Dim o As IOTGraph = TryCast(oGraph, IOTGraph)
        ' A graph not managed here is left alone and not terminated.
        If o Is Nothing OrElse Not moGraphs.Remove(o) Then Exit Sub
        moZones.Remove(o)
        If moSelected Is o Then moSelected = Nothing
        ' Terminate runs after the graph has left every list, so it is no longer drawn or given
        ' the mouse.
        o.Terminate()
    End Sub

    Private Function Area() As RectangleF
        Return New RectangleF(0, 0, moPicture.Width, moPicture.Height)
    End Function

    ' The mouse goes to the graphs, topmost first, until one takes it (and is then the selected graph).
    Public Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseDown
        For i As Integer = moGraphs.Count - 1 To 0 Step -1
            ' The last graph added is drawn on top, so it is offered the click first. When no
            ' graph takes it, the previous selection stays.
            If moGraphs(i).MouseDown(nButton, nShift, fX, fY, 0, 0, moPicture.Width, moPicture.Height) Then moSelected = moGraphs(i) : Return True
        Next
        Return False
    End Function

    Public Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseMove
        For i As Integer = moGraphs.Count - 1 To 0 Step -1
            ' Moves follow the same topmost-first order but never change the selection.
            If moGraphs(i).MouseMove(nButton, nShift, fX, fY, 0, 0, moPicture.Width, moPicture.Height) Then Return True
        Next
        Return False
    End Function

    Public Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseUp
        For i As Integer = moGraphs.Count - 1 To 0 Step -1
            ' A release goes topmost first, like a move, and stops at the first graph that takes
            ' it.
            If moGraphs(i).MouseUp(nButton, nShift, fX, fY, 0, 0, moPicture.Width, moPicture.Height) Then Return True
        Next
        Return False
    End Function

    ' The picture its graphs draw on: this one.
    Public ReadOnly Property OTPicture() As IOTPicture Implements IOTGraphManager.OTPicture
        Get
            Return Me
        End Get
    End Property

    ' One picture without plot panes: a plot draws over the whole of it.
    Public Function GetPlotArea(ByVal sName As String, ByVal nPlotType As enuPlotType) As Integer Implements IOTPicture.GetPlotArea
        ' -1 tells the caller there is no plot pane.
        Return -1
    End Function

    Public Function DoubleClick(ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.DoubleClick
        For i As Integer = moGraphs.Count - 1 To 0 Step -1
            ' A double-click is offered topmost first, without changing the selection.
            If moGraphs(i).DblClick(fX, fY, 0, 0, moPicture.Width, moPicture.Height) Then Return True
        Next
        Return False
    End Function

End Class
