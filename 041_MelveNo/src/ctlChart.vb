Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

' The chart canvas: CChart and the drawing tools draw on its picture through IOTPicture, in user units
' (bar, price) that a scale maps to device pixels; scale 0 is the device itself. Colours are Win32 (BGR).
Partial Public Class ctlChart
  Inherits UserControl
  Implements IOTPicture

  ''' <summary>
  ''' One layer. Its bitmap is created at the picture's size by CreateBuffer and recreated by
  ''' EnableBuffer when the picture has since changed size.
  ''' </summary>
  Private Class CBuffer
    Public oOwner As Object, nOrder As Integer, sDescription As String, oBitmap As Bitmap
  End Class

  ''' <summary>
  ''' Raised only by GraphChange, which passes the graph it is given straight to whoever handles the
  ''' event.
  ''' </summary>
  Public Event GraphChanged(ByVal oGraph As IOTGraph)
  Public Event RecalcChartRequest(ByVal nRecalc As enuRecalcChart, ByVal oPlot As Object)

  ''' <summary>
  ''' Starts as a 1×1 bitmap so that Cls, text measuring and drawing have a surface before the first
  ''' resize; OnResize replaces it with one the size of the control.
  ''' </summary>
  Private moPicture As New Bitmap(1, 1)
  ''' <summary>
  ''' The bitmap every drawing method writes to: either moPicture or the bitmap of the buffer last
  ''' enabled. OnResize and DestroyBuffer repoint it before the bitmap it refers to is disposed.
  ''' </summary>
  Private moTarget As Bitmap
  ''' <summary>
  ''' The list index is the scale number. Entry 0 is added in New and is never reused or cleared,
  ''' because CreateUserDevScaleEx searches from 1 and DestroyScale ignores 0. Slots with bUsed
  ''' False are free for reuse.
  ''' </summary>
  Private matScales As New List(Of TypeUserScale)
  Private moBuffers As New Dictionary(Of Integer, CBuffer)
  ''' <summary>
  ''' Last buffer number handed out. Numbers only grow, so a destroyed buffer's number is never
  ''' given to a new one and stays invalid.
  ''' </summary>
  Private mnNextBuffer As Integer
  ''' <summary>
  ''' Texture number n is item n - 1; LoadTexture returns Count, so 0 never names a texture.
  ''' </summary>
  Private moTextures As New List(Of Bitmap)
  Private moDefaultSettings As New Dictionary(Of enuGraphType, Object)
  Private manPalette() As Integer = {&H0, &H808080, &H0, &H0, &HFFFFFF, &HE0E0E0, &H808080, &H8000&, &HFF, &H800000, &HFF0000, &H8000&, &HFF, &H800080, &H808000, &H0, &H8000&, &HFF, &HFF0000, &H0, &HFF0000, &H808080, &H0, &H800000, &HFF, &H8080&, &HC000&, &HC0&, &H8000&, &H80&, &HFF0000}
  ''' <summary>
  ''' Win32 colour used for the cross-hair line, for text given no colour, and as the Palette result
  ''' for an index outside the table.
  ''' </summary>
  Private mnForeColor As Integer
  Private mnDrawMode As enuPCDDrawMode = enuPCDDrawMode.enuDrawCopyPen
  ''' <summary>
  ''' Scale number that DevPoint, DevArea and every drawing method map through; EnableBuffer sets it
  ''' when a buffer is enabled.
  ''' </summary>
  Private mnDrawScale As Integer
  Private mnLineStyle As enuLineStyle
  Private mnLineWidth As Short = 1
  Private mbUseClip As Boolean
  ''' <summary>
  ''' While True, Shown does not invalidate, so drawing piles up unseen until BufferDrawing is set
  ''' back to False or Refresh is called.
  ''' </summary>
  Private mbBufferDrawing As Boolean
  ''' <summary>
  ''' Only stored and returned; nothing in this class draws through it.
  ''' </summary>
  Private mnHDC As Integer
  Private mbCrossHairs As Boolean, mnCrossHairsX As Integer

  ''' <summary>
  ''' The scale-0 entry has all sizes zero, so the zero-width and zero-height checks in the
  ''' transform methods return coordinates unchanged: scale 0 is the identity onto device pixels.
  ''' </summary>
  Public Sub New()
    ' The control paints itself only in OnPaint, and with double buffering, so copying the whole
    ' picture each time does not flicker.
    SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    MyBase.BackColor = Color.White
    matScales.Add(New TypeUserScale With {.bUsed = True})
    moTarget = moPicture
  End Sub

  ' What the chart shows (and prints).
  Public ReadOnly Property Picture() As Bitmap
    Get
      Return moPicture
    End Get
  End Property

  ' The canvas draws with GDI+, not through the Win32 API, so there is no native window tracking.
  Public ReadOnly Property API() As Boolean
    Get
      Return False
    End Get
  End Property

  Public ReadOnly Property hWnd() As Integer
    Get
      ' Reading Handle creates the window handle if the control has none yet.
      Return Handle.ToInt32
    End Get
  End Property

  ''' <summary>
  ''' The cross-hair is painted over the picture in OnPaint and never into the bitmap, so moving it
  ''' only needs a repaint, not a redraw of the chart. nX is in device pixels.
  ''' </summary>
  Public Sub SetCrossHairs(ByVal bVisible As Boolean, ByVal nX As Integer)
    mbCrossHairs = bVisible : mnCrossHairsX = nX
    Invalidate()
  End Sub

  ' Clears the picture to the background colour.
  Public Sub Cls()
    ' Clears the picture only; buffer bitmaps keep their contents even when a buffer is the
    ' current target.
    Using g As Graphics = Graphics.FromImage(moPicture)
      g.Clear(MyBase.BackColor)
    End Using
    Shown()
  End Sub

  Protected Overrides Sub OnResize(ByVal e As EventArgs)
    MyBase.OnResize(e)
    ' A minimised control (zero size) or an unchanged size keeps the current bitmap. Any real
    ' resize loses the picture, and the chart has to draw it again.
    If Width < 1 OrElse Height < 1 OrElse (Width = moPicture.Width AndAlso Height = moPicture.Height) Then Exit Sub
    ' Whether the picture was the drawing target is taken before disposing it, so that a buffer
    ' which is the target stays the target.
    Dim bTarget As Boolean = (moTarget Is moPicture)
    ' Buffers are not resized here; EnableBuffer replaces a buffer's bitmap the next time it is
    ' enabled.
    moPicture.Dispose()
    moPicture = New Bitmap(Width, Height)
    If bTarget Then moTarget = moPicture
    Cls()
  End Sub

  Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
    e.Graphics.DrawImageUnscaled(moPicture, 0, 0)
    If mbCrossHairs Then
      Using oPen As New Pen(ColorTranslator.FromWin32(mnForeColor))
        e.Graphics.DrawLine(oPen, mnCrossHairsX, 0, mnCrossHairsX, Height)
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Every drawing path calls this to request a repaint; while buffering it does nothing, and
  ''' BufferDrawing's setter invalidates once when buffering ends.
  ''' </summary>
  Private Sub Shown()
    If Not mbBufferDrawing Then Invalidate()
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

  Private Property IOTPicture_ForeColor() As Integer Implements IOTPicture.ForeColor
    Get
      Return mnForeColor
    End Get
    Set(ByVal value As Integer)
      mnForeColor = value
    End Set
  End Property

  Private Property IOTPicture_BackColor() As Integer Implements IOTPicture.BackColor
    Get
      ' The control keeps a .NET Color; the interface works in Win32 BGR integers, so the value is
      ' converted both ways.
      Return ColorTranslator.ToWin32(MyBase.BackColor)
    End Get
    Set(ByVal value As Integer)
      MyBase.BackColor = ColorTranslator.FromWin32(value)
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

  Public Property LineWidth() As Short Implements IOTPicture.LineWidth
    Get
      Return mnLineWidth
    End Get
    Set(ByVal value As Short)
      mnLineWidth = value
    End Set
  End Property

  ' With clipping on, drawing stays inside the device area of the draw scale.
  Public Property UseClip() As Boolean Implements IOTPicture.UseClip
    Get
      Return mbUseClip
    End Get
    Set(ByVal value As Boolean)
      mbUseClip = value
    End Set
  End Property

  ' While True, drawing is not shown until Refresh.
  Public Property BufferDrawing() As Boolean Implements IOTPicture.BufferDrawing
    Get
      Return mbBufferDrawing
    End Get
    Set(ByVal value As Boolean)
      mbBufferDrawing = value
      ' One repaint shows everything drawn while buffering; turning buffering on does not repaint.
      If Not value Then Invalidate()
    End Set
  End Property

  Public ReadOnly Property PriceMagnet() As Boolean Implements IOTPicture.PriceMagnet
    Get
      Return False
    End Get
  End Property

  '--- scales ------------------------------------------------------------------------------------------

  Public Function CreateUserDevScale(ByVal fDevOriginX As Single, ByVal fDevOriginY As Single, ByVal fDevWidth As Single, ByVal fDevHeight As Single, ByVal fUserOriginX As Single, ByVal fUserOriginY As Single, ByVal fUserWidth As Single, ByVal fUserHeight As Single) As Integer Implements IOTPicture.CreateUserDevScale
    ' Same as the extended form with a linear Y axis.
    Return CreateUserDevScaleEx(False, fDevOriginX, fDevOriginY, fDevWidth, fDevHeight, fUserOriginX, fUserOriginY, fUserWidth, fUserHeight)
  End Function

  ' The device rectangle is given by its top left corner and size; user Y runs up from its bottom edge, where the
  ' user origin lies. A log scale maps log(price) linearly; its user origin and origin + height must be above 0.
  Public Function CreateUserDevScaleEx(ByVal bLogScale As Boolean, ByVal fDevOriginX As Single, ByVal fDevOriginY As Single, ByVal fDevWidth As Single, ByVal fDevHeight As Single, ByVal fUserOriginX As Single, ByVal fUserOriginY As Single, ByVal fUserWidth As Single, ByVal fUserHeight As Single) As Integer
    ' A log scale is only kept when both user Y ends are above 0; otherwise it silently becomes
    ' linear. Origin -5 with height 10 gives a linear scale even when bLogScale is True.
    Dim t As New TypeUserScale With {.bUsed = True, .bLogScale = bLogScale AndAlso fUserOriginY > 0 AndAlso fUserOriginY + fUserHeight > 0, .nChartZone = enuPCDChartZone.enuChartZoneNone}
    ' The device origin moves to the bottom edge and the height is negated, so user Y grows
    ' upward. Device top 10 with height 100 gives originY 110 and height -100: the user origin
    ' lands on row 110 and origin + height on row 10.
    t.tDevScale = New tScale With {.fOriginX = fDevOriginX, .fOriginY = fDevOriginY + fDevHeight, .fWidth = fDevWidth, .fHeight = -fDevHeight}
    t.tUserScale = New tScale With {.fOriginX = fUserOriginX, .fOriginY = fUserOriginY, .fWidth = fUserWidth, .fHeight = fUserHeight}
    ' The search begins at index 1 so the identity scale 0 is never overwritten. The first freed
    ' slot is reused; otherwise the scale is appended.
    Dim n As Integer = matScales.FindIndex(1, Function(s) Not s.bUsed)
    ' Both statements belong to the single-line If: the new scale is appended and its index
    ' returned only when no free slot exists.
    If n < 0 Then matScales.Add(t) : Return matScales.Count - 1
    matScales(n) = t
    Return n
  End Function

  Public Sub DestroyScale(ByVal nScale As Integer) Implements IOTPicture.DestroyScale
    ' Resetting to a default entry clears bUsed, which frees the slot for CreateUserDevScaleEx and
    ' makes UserScale fall back to scale 0 for this number. Scale 0 and out-of-range numbers are
    ' ignored.
    If nScale > 0 AndAlso nScale < matScales.Count Then matScales(nScale) = New TypeUserScale
  End Sub

  ' The chart zones and their scales are the chart's (CChart); the canvas alone knows only the device.
  Public Function GetScale(ByVal nZone As enuPCDChartZone) As Integer Implements IOTPicture.GetScale
    Return 0
  End Function

  Public Sub GetScaleInfo(ByVal nZone As enuPCDChartZone, ByVal bDevice As Boolean, ByRef fMinX As Single, ByRef fMinY As Single, ByRef fMaxX As Single, ByRef fMaxY As Single) Implements IOTPicture.GetScaleInfo
    ' The zone and bDevice are ignored; the answer is always the whole picture in device pixels.
    fMinX = 0 : fMinY = 0 : fMaxX = moPicture.Width : fMaxY = moPicture.Height
  End Sub

  Private Function UserScale(ByVal nScale As Integer) As TypeUserScale
    ' A number that is 0, out of range or destroyed falls back to scale 0, so drawing with a stale
    ' scale maps one-to-one onto pixels instead of failing.
    If nScale > 0 AndAlso nScale < matScales.Count AndAlso matScales(nScale).bUsed Then Return matScales(nScale)
    Return matScales(0)
  End Function

  Private Shared Function UserY(ByVal t As TypeUserScale, ByVal fY As Double) As Double
    ' Values at or below 0 are raised to 0.000001 before the logarithm, so a zero or negative
    ' price gives a finite, very low position instead of an error.
    Return If(t.bLogScale, Math.Log(Math.Max(fY, 0.000001)), fY)
  End Function

  Public Function XUserToDev(ByVal fX As Single, ByVal nScale As Integer) As Single Implements IOTPicture.XUserToDev
    Dim t As TypeUserScale = UserScale(nScale)
    ' A zero user width means scale 0 or a degenerate scale; the value passes through unchanged.
    ' With device origin 50 and width 400, and user origin 100 and width 200, fX 125 maps to 50 +
    ' 25 × 400 / 200 = 100.
    If t.tUserScale.fWidth = 0 Then Return fX
    Return CSng(t.tDevScale.fOriginX + (fX - t.tUserScale.fOriginX) * t.tDevScale.fWidth / t.tUserScale.fWidth)
  End Function

  Public Function YUserToDev(ByVal fY As Single, ByVal nScale As Integer) As Single Implements IOTPicture.YUserToDev
    Dim t As TypeUserScale = UserScale(nScale)
    If t.tUserScale.fHeight = 0 Then Return fY
    ' f0 and f1 are the user range ends in axis units (logarithms on a log scale), so the mapping
    ' below is linear in those units.
    Dim f0 As Double = UserY(t, t.tUserScale.fOriginY), f1 As Double = UserY(t, t.tUserScale.fOriginY + t.tUserScale.fHeight)
    ' Linear example: device originY 110 and height -100, user origin 0 and height 50; fY 25 gives
    ' 110 + 25 × (-100) / 50 = 60. Log example over 10..100: fY 31.62 lies halfway between ln 10
    ' and ln 100, so it also maps to row 60.
    Return CSng(t.tDevScale.fOriginY + (UserY(t, fY) - f0) * t.tDevScale.fHeight / (f1 - f0))
  End Function

  Public Function XDevToUser(ByVal fX As Single, ByVal nScale As Integer) As Single Implements IOTPicture.XDevToUser
    Dim t As TypeUserScale = UserScale(nScale)
    ' Exact inverse of XUserToDev: with the numbers there, device 100 maps back to 125.
    If t.tDevScale.fWidth = 0 Then Return fX
    Return CSng(t.tUserScale.fOriginX + (fX - t.tDevScale.fOriginX) * t.tUserScale.fWidth / t.tDevScale.fWidth)
  End Function

  Public Function YDevToUser(ByVal fY As Single, ByVal nScale As Integer) As Single Implements IOTPicture.YDevToUser
    Dim t As TypeUserScale = UserScale(nScale)
    If t.tDevScale.fHeight = 0 Then Return fY
    Dim f0 As Double = UserY(t, t.tUserScale.fOriginY), f1 As Double = UserY(t, t.tUserScale.fOriginY + t.tUserScale.fHeight)
    ' Inverse of YUserToDev, done in axis units. Device row 60 on the 10..100 log scale gives f0 +
    ' (60 - 110) × (f1 - f0) / (-100), which is halfway between f0 and f1.
    Dim f As Double = f0 + (fY - t.tDevScale.fOriginY) * (f1 - f0) / t.tDevScale.fHeight
    ' On a log scale the axis value is exponentiated back to a price, so row 60 returns about
    ' 31.62.
    Return CSng(If(t.bLogScale, Math.Exp(f), f))
  End Function

  ' The canvas holds no prices, so the magnet is the chart's (CChart) to apply.
  Public Sub PointUserToDev(ByVal fX As Single, ByVal fY As Single, ByRef fDevX As Single, ByRef fDevY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer) Implements IOTPicture.PointUserToDev
    fDevX = XUserToDev(fX, nScale) : fDevY = YUserToDev(fY, nScale)
  End Sub

  Public Sub PointDevToUser(ByVal fX As Single, ByVal fY As Single, ByRef fUserX As Single, ByRef fUserY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer) Implements IOTPicture.PointDevToUser
    fUserX = XDevToUser(fX, nScale) : fUserY = YDevToUser(fY, nScale)
  End Sub

  Public Function PointVisible(ByVal fX As Single, ByVal fY As Single, ByVal nScale As Integer) As Boolean Implements IOTPicture.PointVisible
    ' For scale 0, or any scale whose device width is 0, the area is the whole picture.
    Return DevArea(nScale).Contains(XUserToDev(fX, nScale), YUserToDev(fY, nScale))
  End Function

  Private Function DevArea(ByVal nScale As Integer) As RectangleF
    Dim t As tScale = UserScale(nScale).tDevScale
    ' Also covers unknown scale numbers, because UserScale returns scale 0, whose device width is
    ' 0.
    If nScale = 0 OrElse t.fWidth = 0 Then Return New RectangleF(0, 0, moPicture.Width, moPicture.Height)
    ' Min and Max normalise the negated device height. The +1 on the right and bottom makes the
    ' last pixel row and column count as inside. Origin row 110 with height -100 gives top 10 and
    ' bottom 111.
    Return RectangleF.FromLTRB(Math.Min(t.fOriginX, t.fOriginX + t.fWidth), Math.Min(t.fOriginY, t.fOriginY + t.fHeight), Math.Max(t.fOriginX, t.fOriginX + t.fWidth) + 1, Math.Max(t.fOriginY, t.fOriginY + t.fHeight) + 1)
  End Function

  '--- buffers: layers drawn into while enabled, copied onto the picture by DrawBuffer ---------------------

  Public Function CreateBuffer(ByVal oOwner As Object, ByVal nOrder As Integer, ByVal sDescription As String) As Integer Implements IOTPicture.CreateBuffer
    ' Incremented before use, so the first buffer is number 1.
    mnNextBuffer += 1
    ' A new Bitmap of this size is 32-bit ARGB and fully transparent, so an untouched buffer
    ' changes nothing when drawn.
    moBuffers(mnNextBuffer) = New CBuffer With {.oOwner = oOwner, .nOrder = nOrder, .sDescription = sDescription, .oBitmap = New Bitmap(moPicture.Width, moPicture.Height)}
    Return mnNextBuffer
  End Function

  Public Sub EnableBuffer(ByVal nBuffer As Integer, ByVal bEnable As Boolean, Optional ByVal nScale As Integer = 0) Implements IOTPicture.EnableBuffer
    If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
    With moBuffers(nBuffer)
      ' If the picture was resized since the buffer was made, the bitmap is replaced at the new
      ' size and its old contents are lost.
      If .oBitmap.Size <> moPicture.Size Then .oBitmap.Dispose() : .oBitmap = New Bitmap(moPicture.Width, moPicture.Height)
      ' Disabling any known buffer sends drawing back to the picture, even when a different buffer
      ' is the current target.
      moTarget = If(bEnable, .oBitmap, moPicture)
    End With
    ' Only enabling sets the draw scale; disabling leaves it as it was.
    If bEnable Then mnDrawScale = nScale
  End Sub

  Public Sub ClearBuffer(ByVal nBuffer As Integer) Implements IOTPicture.ClearBuffer
    If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
    Using g As Graphics = Graphics.FromImage(moBuffers(nBuffer).oBitmap)
      ' Cleared to transparent, not to the background colour, so DrawBuffer overlays only what was
      ' drawn into the layer.
      g.Clear(Color.Transparent)
    End Using
  End Sub

  Public Sub DrawBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DrawBuffer
    If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
    Using g As Graphics = Graphics.FromImage(moPicture)
      ' Alpha-blended onto the picture at 1:1. The buffer keeps its contents, so it can be drawn
      ' again after a Cls without redrawing it.
      g.DrawImageUnscaled(moBuffers(nBuffer).oBitmap, 0, 0)
    End Using
    Shown()
  End Sub

  Public Sub DestroyBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DestroyBuffer
    If Not moBuffers.ContainsKey(nBuffer) Then Exit Sub
    ' The target is repointed before the bitmap is disposed, so later drawing never goes to a
    ' disposed bitmap.
    If moTarget Is moBuffers(nBuffer).oBitmap Then moTarget = moPicture
    moBuffers(nBuffer).oBitmap.Dispose()
    moBuffers.Remove(nBuffer)
  End Sub

  '--- drawing -----------------------------------------------------------------------------------------

  Private Function DevPoint(ByVal fX As Single, ByVal fY As Single) As PointF
    Return New PointF(XUserToDev(fX, mnDrawScale), YUserToDev(fY, mnDrawScale))
  End Function

  Private Function DevRect(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As RectangleF
    Dim p1 As PointF = DevPoint(fX1, fY1), p2 As PointF = DevPoint(fX2, fY2)
    ' The corners are normalised because the Y flip can put the first point below the second in
    ' device space.
    Return RectangleF.FromLTRB(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y))
  End Function

  Private Function MakePen(ByVal nColor As Integer, ByVal nStyle As enuLineStyle) As Pen
    ' Line widths of 0 or less still give a 1-pixel pen. Styles without a matching Case, solid
    ' included, stay solid.
    Dim oPen As New Pen(ColorTranslator.FromWin32(nColor), Math.Max(1, CInt(mnLineWidth)))
    Select Case nStyle
      Case enuLineStyle.enuLineStyleDash : oPen.DashStyle = DashStyle.Dash
      Case enuLineStyle.enuLineStyleDot : oPen.DashStyle = DashStyle.Dot
      Case enuLineStyle.enuLineStyleDashDot : oPen.DashStyle = DashStyle.DashDot
      Case enuLineStyle.enuLineStyleDashDotDot : oPen.DashStyle = DashStyle.DashDotDot
    End Select
    Return oPen
  End Function

  ' Draws with the draw mode: the copy pen paints the colour; any other mode renders the shape as a mask
  ' and combines pen and picture bit by bit as the GDI raster operation of the same number (XOR pen
  ' drawn twice restores the picture).
  Private Sub Render(ByVal nColor As Integer, ByVal bClipToScale As Boolean, ByVal oDraw As Action(Of Graphics, Color))
    ' Nothing is drawn at all in these cases, including fills, because Polygon, Arc and the BF box
    ' also draw through this method.
    If mnLineStyle = enuLineStyle.enuLineStyleTransparent OrElse mnDrawMode = enuPCDDrawMode.enuDrawNop Then Exit Sub
    ' Clipping to the scale's area happens only when the caller allows it and UseClip is on;
    ' otherwise the whole target is the clip.
    Dim oClip As RectangleF = If(bClipToScale AndAlso mbUseClip, DevArea(mnDrawScale), New RectangleF(0, 0, moTarget.Width, moTarget.Height))
    If mnDrawMode = enuPCDDrawMode.enuDrawCopyPen Then
      Using g As Graphics = Graphics.FromImage(moTarget)
        g.SetClip(oClip)
        oDraw(g, ColorTranslator.FromWin32(nColor))
      End Using
    Else
      ' The shape is drawn in white onto a transparent bitmap the size of the target. Any pixel
      ' whose alpha is not zero counts as covered by the shape.
      Using oMask As New Bitmap(moTarget.Width, moTarget.Height)
        Using g As Graphics = Graphics.FromImage(oMask)
          g.SetClip(oClip)
          oDraw(g, Color.White)
        End Using
        ' nRop is a 4-bit truth table over pen and destination bits. Bit 1 means neither is set,
        ' bit 2 destination only, bit 4 pen only, bit 8 both. The XOR pen, mode 7, gives nRop 6
        ' (bits 2 and 4), which is (not pen and dst) or (pen and not dst). The pen is taken in the
        ' same ARGB order as the pixels.
        Dim nRop As Integer = CInt(mnDrawMode) - 1, nPen As Integer = ColorTranslator.FromWin32(nColor).ToArgb And &HFFFFFF
        Dim anMask() As Integer = Pixels(oMask, Nothing), anDst() As Integer = Pixels(moTarget, Nothing)
        For i As Integer = 0 To anDst.Length - 1
          ' Pixels outside the shape keep their value.
          If (anMask(i) And &HFF000000) = 0 Then Continue For
          Dim nDst As Integer = anDst(i) And &HFFFFFF, nRes As Integer = 0
          If (nRop And 1) <> 0 Then nRes = nRes Or (Not nPen And Not nDst)
          If (nRop And 2) <> 0 Then nRes = nRes Or (Not nPen And nDst)
          If (nRop And 4) <> 0 Then nRes = nRes Or (nPen And Not nDst)
          If (nRop And 8) <> 0 Then nRes = nRes Or (nPen And nDst)
          ' The result is written fully opaque; any alpha the destination had is replaced.
          anDst(i) = &HFF000000 Or (nRes And &HFFFFFF)
        Next
        ' The whole array is written back, but only covered pixels were changed.
        Pixels(moTarget, anDst)
      End Using
    End If
    Shown()
  End Sub

  ' Reads the bitmap's pixels (ARGB), or writes them back when given.
  Private Shared Function Pixels(ByVal oBitmap As Bitmap, ByVal anPixels() As Integer) As Integer()
    ' Locking in 32bppArgb makes each Integer one pixel in ARGB, whatever format the bitmap stores
    ' internally.
    Dim oData As Imaging.BitmapData = oBitmap.LockBits(New Rectangle(0, 0, oBitmap.Width, oBitmap.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppArgb)
    If anPixels Is Nothing Then
      ' Read path: the array is sized width × height and filled from the locked bits.
      ReDim anPixels(oBitmap.Width * oBitmap.Height - 1)
      Runtime.InteropServices.Marshal.Copy(oData.Scan0, anPixels, 0, anPixels.Length)
    Else
      Runtime.InteropServices.Marshal.Copy(anPixels, 0, oData.Scan0, anPixels.Length)
    End If
    ' Writes into the locked data reach the bitmap when it is unlocked.
    oBitmap.UnlockBits(oData)
    Return anPixels
  End Function

  ' nLineType 22 (B) draws the box with the two points as corners, 38 (BF) fills it.
  Public Sub Line(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.Line
    ' Clipped to the draw scale's area when UseClip is on; LineIntoMargin draws the same shapes
    ' without that clip.
    DrawLine(nLineType, fX1, fY1, fX2, fY2, nColor, True)
  End Sub

  Public Sub LineIntoMargin(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.LineIntoMargin
    DrawLine(nLineType, fX1, fY1, fX2, fY2, nColor, False)
  End Sub

  ' A vertical marker runs at x1 from the top to the bottom of the draw scale's area.
  Public Sub VerticalMarker(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.VerticalMarker
    ' The marker's extent comes from the scale's device area, not from y1 and y2. That area is the
    ' whole picture for scale 0.
    Dim r As RectangleF = DevArea(mnDrawScale), fX As Single = XUserToDev(fX1, mnDrawScale)
    Render(nColor, False, Sub(g, c)
                            ' In mask mode c is white, so the colour is converted back to Win32
                            ' for MakePen.
                            Using oPen As Pen = MakePen(ColorTranslator.ToWin32(c), mnLineStyle)
                              ' r.Bottom - 1 removes the extra pixel that DevArea adds, so the
                              ' line ends on the area's last row.
                              g.DrawLine(oPen, fX, r.Top, fX, r.Bottom - 1)
                            End Using
                          End Sub)
  End Sub

  Private Sub DrawLine(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer, ByVal bClip As Boolean)
    ' Device geometry is worked out once, before Render, and reused by the drawing callback.
    Dim p1 As PointF = DevPoint(fX1, fY1), p2 As PointF = DevPoint(fX2, fY2), r As RectangleF = DevRect(fX1, fY1, fX2, fY2)
    Render(nColor, bClip, Sub(g, c)
                            Using oPen As Pen = MakePen(ColorTranslator.ToWin32(c), mnLineStyle)
                              Select Case nLineType
                                Case enuLineFlags.B : g.DrawRectangle(oPen, r.X, r.Y, r.Width, r.Height)
                                Case enuLineFlags.BF
                                  ' The fill is one pixel wider and taller because DrawRectangle's
                                  ' outline covers Width + 1 pixels; this makes the filled box
                                  ' cover the same pixels as the outline box.
                                  Using oBrush As New SolidBrush(c) : g.FillRectangle(oBrush, r.X, r.Y, r.Width + 1, r.Height + 1) : End Using
                                Case Else : g.DrawLine(oPen, p1, p2)
                              End Select
                            End Using
                          End Sub)
  End Sub

  Private Function DevPoints(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer) As PointF()
    ' The caller's arrays must hold at least nPoints entries.
    Dim ap(nPoints - 1) As PointF
    For i As Integer = 0 To nPoints - 1 : ap(i) = DevPoint(afX(i), afY(i)) : Next
    Return ap
  End Function

  Public Sub PolyLine(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer) Implements IOTPicture.PolyLine
    ' A single point or an empty list draws nothing.
    If nPoints < 2 Then Exit Sub
    Dim ap() As PointF = DevPoints(afX, afY, nPoints)
    Render(nColor, True, Sub(g, c)
                           Using oPen As Pen = MakePen(ColorTranslator.ToWin32(c), mnLineStyle) : g.DrawLines(oPen, ap) : End Using
                         End Sub)
  End Sub

  ' The fill colour -1 leaves the polygon unfilled.
  Public Sub Polygon(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer) Implements IOTPicture.Polygon
    If nPoints < 2 Then Exit Sub
    Dim ap() As PointF = DevPoints(afX, afY, nPoints)
    ' The fill is drawn first and the outline on top. In a raster mode each one combines with the
    ' picture separately.
    If nFillColor <> -1 Then Render(nFillColor, True, Sub(g, c)
                                                        Using oBrush As New SolidBrush(c) : g.FillPolygon(oBrush, ap) : End Using
                                                      End Sub)
    Render(nColor, True, Sub(g, c)
                           Using oPen As Pen = MakePen(ColorTranslator.ToWin32(c), mnLineStyle) : g.DrawPolygon(oPen, ap) : End Using
                         End Sub)
  End Sub

  ' The arc of the ellipse in the box (x1,y1)-(x2,y2) from fStartAngle to fEndAngle (degrees, counter-clockwise
  ' as on screen); equal angles draw the whole ellipse. nFillStyle 0 fills with nFillColor (a pie, or the ellipse).
  Public Sub Arc(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fStartAngle As Single, ByVal fEndAngle As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.Arc
    Dim r As RectangleF = DevRect(fX1, fY1, fX2, fY2)
    ' A box less than one device pixel wide or high draws nothing.
    If r.Width < 1 OrElse r.Height < 1 Then Exit Sub
    ' Equal angles give a full 360° sweep. Otherwise the span is brought into 0..360 and negated,
    ' because GDI+ angles run clockwise on screen. Start 300 and end 60: (-240 Mod 360 + 360) Mod
    ' 360 = 120, so the sweep is -120 from -300.
    Dim fSweep As Single = If(fStartAngle = fEndAngle, 360, -(((fEndAngle - fStartAngle) Mod 360 + 360) Mod 360))
    ' A fill colour of 0 gives no fill, even when nFillStyle is 0.
    If nFillStyle = 0 AndAlso nFillColor <> 0 Then Render(nFillColor, True, Sub(g, c)
                                                                              ' FillPie with a 360° sweep fills the whole ellipse.
                                                                              Using oBrush As New SolidBrush(c) : g.FillPie(oBrush, r.X, r.Y, r.Width, r.Height, -fStartAngle, fSweep) : End Using
                                                                            End Sub)
    Render(nColor, True, Sub(g, c)
                           Using oPen As Pen = MakePen(ColorTranslator.ToWin32(c), mnLineStyle) : g.DrawArc(oPen, r.X, r.Y, r.Width, r.Height, -fStartAngle, fSweep) : End Using
                         End Sub)
  End Sub

  Public Sub Ellipse(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nLineStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.Ellipse
    ' Arc draws with mnLineStyle, so the style passed in replaces it for this call and the old one
    ' is restored afterwards.
    Dim nOld As enuLineStyle = mnLineStyle
    mnLineStyle = CType(nLineStyle, enuLineStyle)
    Arc(fX1, fY1, fX2, fY2, 0, 0, nColor, nFillColor, nFillStyle, nIndex)
    mnLineStyle = nOld
  End Sub

  ' A sine wave from (x1,y1) to (x2,y2): fFrequency cycles of fAmplitude (user price units) about the line.
  Public Sub SineWave(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fAmplitude As Single, ByVal fFrequency As Single, ByVal nLineStyle As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.SineWave
    ' 64 segments, which gives 65 points with both end points included.
    Const cnSteps As Integer = 64
    Dim afX(cnSteps) As Single, afY(cnSteps) As Single
    For i As Integer = 0 To cnSteps
      Dim f As Single = CSng(i / cnSteps)
      afX(i) = fX1 + (fX2 - fX1) * f
      ' The wave is added to the straight line in user units. With fFrequency 2, the point at f =
      ' 0.125 has a phase of π/2 and sits a full fAmplitude above the line.
      afY(i) = CSng(fY1 + (fY2 - fY1) * f + fAmplitude * Math.Sin(2 * Math.PI * fFrequency * f))
    Next
    Dim nOld As enuLineStyle = mnLineStyle
    mnLineStyle = CType(nLineStyle, enuLineStyle)
    ' PolyLine maps the points through the draw scale, clips to it and draws with the style set
    ' just above.
    PolyLine(afX, afY, cnSteps + 1, nColor)
    mnLineStyle = nOld
  End Sub

  ' Text at (x,y) of the draw scale, aligned by nFormat around that point (or in the box when width and
  ' height are given); oColor is a Win32 colour, a Color, or Nothing for the fore colour.
  Public Sub TextOut(ByVal sText As String, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, Optional ByVal oFont As Font = Nothing, Optional ByVal nFormat As enuTextFormat = enuTextFormat.enuTextFormatLeft) Implements IOTPicture.Text
    If String.IsNullOrEmpty(sText) Then Exit Sub
    ' Nothing means the fore colour. A Color is converted to Win32, and anything else goes through
    ' CInt.
    Dim nColor As Integer = If(oColor Is Nothing, mnForeColor, If(TypeOf oColor Is Color, ColorTranslator.ToWin32(CType(oColor, Color)), CInt(oColor)))
    ' Without a font, the control's own font is used.
    Dim oUse As Font = If(oFont, GetGraphFont()), p As PointF = DevPoint(fX, fY)
    ' The width is measured with MeasureString and the height is the font's line spacing, so
    ' alignment uses the size of one line.
    Dim s As SizeF = New SizeF(TextWidthEx(sText, oUse), oUse.GetHeight)
    ' The layout box is never smaller than the text, so a small width or height does not cut it
    ' off.
    Dim r As New RectangleF(p.X, p.Y, Math.Max(fWidth, s.Width), Math.Max(fHeight, s.Height))
    If fWidth = 0 Then
      ' Horizontal alignment applies only when no box width is given, and HCenter is checked
      ' before Right. A text 40 wide at x 100 starts at 80 when centred and at 60 when
      ' right-aligned.
      If (nFormat And enuTextFormat.enuTextFormatHCenter) <> 0 Then r.X -= s.Width / 2 Else If (nFormat And enuTextFormat.enuTextFormatRight) <> 0 Then r.X -= s.Width
    End If
    If fHeight = 0 Then
      ' Vertical alignment follows the same rule: the point is the top by default, the middle with
      ' VCenter and the bottom with Bottom.
      If (nFormat And enuTextFormat.enuTextFormatVCenter) <> 0 Then r.Y -= s.Height / 2 Else If (nFormat And enuTextFormat.enuTextFormatBottom) <> 0 Then r.Y -= s.Height
    End If
    ' Text is never clipped to the scale's area.
    Render(nColor, False, Sub(g, c)
                            Using oBrush As New SolidBrush(c) : g.DrawString(sText, oUse, oBrush, r) : End Using
                          End Sub)
  End Sub

  Public Function TextWidth(ByVal sText As String, Optional ByVal oFont As Font = Nothing) As Single Implements IOTPicture.TextWidth
    Return TextWidthEx(sText, If(oFont, GetGraphFont()))
  End Function

  Public Function TextWidthEx(ByVal sText As String, ByVal oFont As Font) As Single Implements IOTPicture.TextWidthEx
    ' Measured on the picture's Graphics, so the result is in device pixels at the picture's
    ' resolution.
    Using g As Graphics = Graphics.FromImage(moPicture)
      Return g.MeasureString(sText, If(oFont, GetGraphFont())).Width
    End Using
  End Function

  Public Function TextHeight(ByVal sText As String) As Single Implements IOTPicture.TextHeight
    Using g As Graphics = Graphics.FromImage(moPicture)
      ' Nothing is measured as an empty string, which still gives the height of one line.
      Return g.MeasureString(If(sText, ""), GetGraphFont()).Height
    End Using
  End Function

  Public Function GetGraphFont() As Font Implements IOTPicture.GetGraphFont
    Return MyBase.Font
  End Function

  Public Function Palette(ByVal nIndex As enuPCDPalette) As Integer Implements IOTPicture.Palette
    ' Indices outside the table return the fore colour instead of failing.
    If nIndex < 0 OrElse nIndex > manPalette.GetUpperBound(0) Then Return mnForeColor
    Return manPalette(nIndex)
  End Function

  ' Loads an image; the transparent colour is made see-through. Returns its texture number (0 when it can't be read).
  Public Function LoadTexture(ByVal sPath As String, ByVal nSize As Integer, ByVal nTransparentColor As Integer) As Integer Implements IOTPicture.LoadTexture
    ' A missing file returns 0 without trying to open it.
    If Not IO.File.Exists(sPath) Then Return 0
    Try
      Dim oBitmap As New Bitmap(sPath)
      ' Every pixel of exactly this colour becomes transparent.
      oBitmap.MakeTransparent(ColorTranslator.FromWin32(nTransparentColor))
      moTextures.Add(oBitmap)
      ' Textures are never removed, so each returned number stays valid for the life of the
      ' control.
      Return moTextures.Count
    Catch ex As ArgumentException
      Return 0
    End Try
  End Function

  ' Copies the part (u1,v1)-(u2,v2) (fractions of the texture) to the box (x,y,width,height) of the draw scale.
  Public Sub Texture(ByVal nTexture As Integer, ByVal nColor As Integer, ByVal fU1 As Single, ByVal fV1 As Single, ByVal fU2 As Single, ByVal fV2 As Single, ByVal fOffsetX As Single, ByVal fOffsetY As Single, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements IOTPicture.Texture
    ' Texture numbers are 1-based; 0 and unknown numbers draw nothing.
    If nTexture < 1 OrElse nTexture > moTextures.Count Then Exit Sub
    Dim oTex As Bitmap = moTextures(nTexture - 1), p As PointF = DevPoint(fX, fY)
    Using g As Graphics = Graphics.FromImage(moTarget)
      ' Only the position is mapped through the draw scale; the offsets, width and height are
      ' device pixels. The source box is the fractions times the texture size: u from 0.25 to 0.75
      ' on a 200-pixel texture copies x 50, width 100.
      g.DrawImage(oTex, New RectangleF(p.X + fOffsetX, p.Y + fOffsetY, fWidth, fHeight), New RectangleF(fU1 * oTex.Width, fV1 * oTex.Height, (fU2 - fU1) * oTex.Width, (fV2 - fV1) * oTex.Height), GraphicsUnit.Pixel)
    End Using
    ' Drawn straight onto the target, so the draw mode, line style and clipping do not apply.
    Shown()
  End Sub

  '--- graphs ------------------------------------------------------------------------------------------

  Public Function GetDefaultSettings(ByVal nType As enuGraphType, ByRef oSettings As Object) As Boolean Implements IOTPicture.GetDefaultSettings
    ' Returns False, and oSettings is Nothing, when no settings were stored for this graph type.
    Return moDefaultSettings.TryGetValue(nType, oSettings)
  End Function

  Public Sub SetDefaultSettings(ByVal nType As enuGraphType, ByVal oSettings As Object) Implements IOTPicture.SetDefaultSettings
    ' A later call for the same type replaces the stored object.
    moDefaultSettings(nType) = oSettings
  End Sub

  Public Sub GraphChange(ByVal oGraph As IOTGraph) Implements IOTPicture.GraphChange
    RaiseEvent GraphChanged(oGraph)
  End Sub

  Public Sub RecalcChart(ByVal nRecalc As enuRecalcChart, ByVal oPlot As Object) Implements IOTPicture.RecalcChart
    ' The canvas does no recalculation itself; the handler of RecalcChartRequest does it.
    RaiseEvent RecalcChartRequest(nRecalc, oPlot)
  End Sub

  Private Sub IOTPicture_Refresh() Implements IOTPicture.Refresh
    ' Control.Refresh repaints at once, even while BufferDrawing is True, since it does not go
    ' through Shown.
    Refresh()
  End Sub

  ' The canvas has no panes of its own: its chart (CChart) gives them.
  Private Function IOTPicture_GetPlotArea(ByVal sName As String, ByVal nPlotType As enuPlotType) As Integer Implements IOTPicture.GetPlotArea
    Return -1
  End Function

End Class
