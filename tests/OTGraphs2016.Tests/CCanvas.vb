Imports DrasaDex

' The chart canvas of the tests: user x (bar) maps to 10 pixels a bar, user y (price) to 200 - 2 * price;
' every line drawn is kept with the pen it was drawn with.
Public Class CCanvas
    Implements IOTPicture

    ''' <summary>
    ''' One drawn segment: the draw mode in force and the line type at the time of the call, with
    ''' the end points as passed; the colour is not kept, so tests compare geometry only.
    ''' </summary>
    Public Structure TLine
        Public nMode As enuPCDDrawMode, nType As Short, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single
    End Structure
    ''' <summary>
    ''' Every Line, LineIntoMargin, VerticalMarker, SineWave call and each PolyLine or Polygon
    ''' segment is appended here in call order; tests clear it to compare one draw pass with
    ''' another.
    ''' </summary>
    Public ReadOnly Lines As New List(Of TLine)
    ''' <summary>
    ''' Counts GraphChange calls, so a test can check that a tool reported its changes.
    ''' </summary>
    Public Changes As Integer
    ''' <summary>
    ''' Starts at the copy pen, so lines drawn before any DrawMode is set count as solid; mnScale
    ''' starts at 0.
    ''' </summary>
    Private mnDrawMode As enuPCDDrawMode = enuPCDDrawMode.enuDrawCopyPen, mnScale As Integer

    ' The lines drawn with the copy pen of a plain line type, i.e. what stays on the chart.
    Public Function Solid() As List(Of TLine)
        ' FindAll returns a new list in drawing order, so Last() is the most recent solid line;
        ' lines in any other mode or with a nonzero type are left out.
        Return Lines.FindAll(Function(l) l.nMode = enuPCDDrawMode.enuDrawCopyPen AndAlso l.nType = 0)
    End Function

    Public Property hDC As Integer Implements IOTPicture.hDC
    Public Property ForeColor As Integer Implements IOTPicture.ForeColor
    Public Property BackColor As Integer Implements IOTPicture.BackColor
    Public Property DrawMode As enuPCDDrawMode Implements IOTPicture.DrawMode
        Get
            Return mnDrawMode
        End Get
        Set(value As enuPCDDrawMode)
            mnDrawMode = value
        End Set
    End Property
    Public Property DrawScale As Integer Implements IOTPicture.DrawScale
        Get
            Return mnScale
        End Get
        Set(value As Integer)
            mnScale = value
        End Set
    End Property
    Public Property LineStyle As enuLineStyle Implements IOTPicture.LineStyle
    Public Property LineWidth As Short Implements IOTPicture.LineWidth
    Public Property UseClip As Boolean Implements IOTPicture.UseClip
    Public Property BufferDrawing As Boolean Implements IOTPicture.BufferDrawing
    Public ReadOnly Property PriceMagnet As Boolean Implements IOTPicture.PriceMagnet

    Public Function XUserToDev(fX As Single, nScale As Integer) As Single Implements IOTPicture.XUserToDev
        ' Scale 0 passes device values through unchanged; any other scale gives 10 pixels a bar,
        ' so bar 5 becomes 50.
        Return If(nScale = 0, fX, fX * 10)
    End Function
    Public Function YUserToDev(fY As Single, nScale As Integer) As Single Implements IOTPicture.YUserToDev
        ' Higher prices sit higher up: price 50 becomes 100, price 70 becomes 60.
        Return If(nScale = 0, fY, 200 - fY * 2)
    End Function
    Public Function XDevToUser(fX As Single, nScale As Integer) As Single Implements IOTPicture.XDevToUser
        ' Inverse of XUserToDev: pixel 150 becomes bar 15.
        Return If(nScale = 0, fX, fX / 10)
    End Function
    Public Function YDevToUser(fY As Single, nScale As Integer) As Single Implements IOTPicture.YDevToUser
        ' Inverse of YUserToDev: pixel 80 becomes price (200 - 80) / 2 = 60.
        Return If(nScale = 0, fY, (200 - fY) / 2)
    End Function
    ''' <summary>
    ''' bPriceMagnet is ignored; both axes use the plain mappings.
    ''' </summary>
    Public Sub PointUserToDev(fX As Single, fY As Single, ByRef fDevX As Single, ByRef fDevY As Single, bPriceMagnet As Boolean, nScale As Integer) Implements IOTPicture.PointUserToDev
        fDevX = XUserToDev(fX, nScale) : fDevY = YUserToDev(fY, nScale)
    End Sub
    Public Sub PointDevToUser(fX As Single, fY As Single, ByRef fUserX As Single, ByRef fUserY As Single, bPriceMagnet As Boolean, nScale As Integer) Implements IOTPicture.PointDevToUser
        fUserX = XDevToUser(fX, nScale) : fUserY = YDevToUser(fY, nScale)
    End Sub
    Public Function PointVisible(fX As Single, fY As Single, nScale As Integer) As Boolean Implements IOTPicture.PointVisible
        ' Every point counts as visible, so no tool ever skips drawing for clipping.
        Return True
    End Function
    Public Function GetScale(nZone As enuPCDChartZone) As Integer Implements IOTPicture.GetScale
        ' Every zone reports scale 1, so conversions done with it take the mapped path rather than
        ' the pass-through.
        Return 1
    End Function
    Public Sub GetScaleInfo(nZone As enuPCDChartZone, bDevice As Boolean, ByRef fMinX As Single, ByRef fMinY As Single, ByRef fMaxX As Single, ByRef fMaxY As Single) Implements IOTPicture.GetScaleInfo
        ' The user range of 40 bars by 100 points matches the device size of 400 by 200 under the
        ' mappings above.
        fMinX = 0 : fMinY = 0 : fMaxX = If(bDevice, 400, 40) : fMaxY = If(bDevice, 200, 100)
    End Sub
    Public Function CreateUserDevScale(a As Single, b As Single, c As Single, d As Single, e As Single, f As Single, g As Single, h As Single) As Integer Implements IOTPicture.CreateUserDevScale
        ' Returns 1 whatever the inputs, so any scale a tool makes uses the same mapping.
        Return 1
    End Function
    Public Sub DestroyScale(nScale As Integer) Implements IOTPicture.DestroyScale
    End Sub
    Public Function CreateBuffer(oOwner As Object, nOrder As Integer, sDescription As String) As Integer Implements IOTPicture.CreateBuffer
        ' Buffers keep nothing; drawing meant for a buffer still lands in Lines through Line.
        Return 0
    End Function
    Public Sub EnableBuffer(nBuffer As Integer, bEnable As Boolean, Optional nScale As Integer = 0) Implements IOTPicture.EnableBuffer
    End Sub
    Public Sub ClearBuffer(nBuffer As Integer) Implements IOTPicture.ClearBuffer
    End Sub
    Public Sub DrawBuffer(nBuffer As Integer) Implements IOTPicture.DrawBuffer
    End Sub
    Public Sub DestroyBuffer(nBuffer As Integer) Implements IOTPicture.DestroyBuffer
    End Sub
    Public Sub Line(nLineType As Short, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single, nColor As Integer) Implements IOTPicture.Line
        Lines.Add(New TLine With {.nMode = mnDrawMode, .nType = nLineType, .fX1 = fX1, .fY1 = fY1, .fX2 = fX2, .fY2 = fY2})
    End Sub
    Public Sub LineIntoMargin(nLineType As Short, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single, nColor As Integer) Implements IOTPicture.LineIntoMargin
        Line(nLineType, fX1, fY1, fX2, fY2, nColor)
    End Sub
    Public Sub VerticalMarker(nLineType As Short, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single, nColor As Integer) Implements IOTPicture.VerticalMarker
        Line(nLineType, fX1, fY1, fX2, fY2, nColor)
    End Sub
    Public Sub PolyLine(afX() As Single, afY() As Single, nPoints As Integer, nColor As Integer) Implements IOTPicture.PolyLine
        ' Adds nPoints - 1 segments with line type 0, so 0 or 1 points add nothing and a 40-point
        ' curve adds 39.
        For i As Integer = 1 To nPoints - 1 : Line(0, afX(i - 1), afY(i - 1), afX(i), afY(i), nColor) : Next
    End Sub
    Public Sub Polygon(afX() As Single, afY() As Single, nPoints As Integer, nColor As Integer, nFillColor As Integer) Implements IOTPicture.Polygon
        ' The outline is left open: the last point is not joined back to the first, and the fill
        ' is ignored.
        PolyLine(afX, afY, nPoints, nColor)
    End Sub
    Public Sub Arc(a As Single, b As Single, c As Single, d As Single, e As Single, f As Single, nColor As Integer, nFillColor As Integer, nFillStyle As Integer, nIndex As Integer) Implements IOTPicture.Arc
    End Sub
    Public Sub Ellipse(a As Single, b As Single, c As Single, d As Single, nColor As Integer, nFillColor As Integer, nFillStyle As Integer, nLineStyle As Integer, nIndex As Integer) Implements IOTPicture.Ellipse
    End Sub
    Public Sub SineWave(a As Single, b As Single, c As Single, d As Single, e As Single, f As Single, nLineStyle As Integer, nColor As Integer, nFillColor As Integer, nFillStyle As Integer, nIndex As Integer) Implements IOTPicture.SineWave
        ' kept as the line between its two ends
        Line(0, a, b, c, d, nColor)
    End Sub
    ''' <summary>
    ''' Keeps only the strings, not their positions or fonts.
    ''' </summary>
    Public ReadOnly Texts As New List(Of String)
    Public Sub Text(sText As String, fX As Single, fY As Single, fWidth As Single, fHeight As Single, oColor As Object, Optional oFont As Drawing.Font = Nothing, Optional nFormat As enuTextFormat = 0) Implements IOTPicture.Text
        Texts.Add(sText)
    End Sub
    Public Function TextWidth(sText As String, Optional oFont As Drawing.Font = Nothing) As Single Implements IOTPicture.TextWidth
        ' 6 pixels a character, so "Fib" is 18 wide; TextHeight is a fixed 12.
        Return sText.Length * 6
    End Function
    Public Function TextWidthEx(sText As String, oFont As Drawing.Font) As Single Implements IOTPicture.TextWidthEx
        Return sText.Length * 6
    End Function
    Public Function TextHeight(sText As String) As Single Implements IOTPicture.TextHeight
        Return 12
    End Function
    Public Function GetGraphFont() As Drawing.Font Implements IOTPicture.GetGraphFont
        Return Drawing.SystemFonts.DefaultFont
    End Function
    Public Function Palette(nIndex As enuPCDPalette) As Integer Implements IOTPicture.Palette
        ' Every palette entry gives the same colour.
        Return &HFF
    End Function
    Public Function LoadTexture(sPath As String, nSize As Integer, nTransparentColor As Integer) As Integer Implements IOTPicture.LoadTexture
        Return 1
    End Function
    Public Sub Texture(nTexture As Integer, nColor As Integer, a As Single, b As Single, c As Single, d As Single, e As Single, f As Single, fX As Single, fY As Single, fWidth As Single, fHeight As Single) Implements IOTPicture.Texture
    End Sub
    Public Function GetDefaultSettings(nType As enuGraphType, ByRef oSettings As Object) As Boolean Implements IOTPicture.GetDefaultSettings
        ' Reports that no defaults are stored and leaves oSettings as passed.
        Return False
    End Function
    Public Sub SetDefaultSettings(nType As enuGraphType, oSettings As Object) Implements IOTPicture.SetDefaultSettings
    End Sub
    Public Sub GraphChange(oGraph As IOTGraph) Implements IOTPicture.GraphChange
        Changes += 1
    End Sub
    Public Sub RecalcChart(nRecalc As enuRecalcChart, oPlot As Object) Implements IOTPicture.RecalcChart
    End Sub
    Public Sub Refresh() Implements IOTPicture.Refresh
    End Sub
    Public Function GetPlotArea(sName As String, nPlotType As enuPlotType) As Integer Implements IOTPicture.GetPlotArea
        ' No plot area is ever found, whatever the name or type.
        Return -1
    End Function
End Class
