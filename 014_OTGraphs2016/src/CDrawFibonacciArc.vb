' Draws and edits a chart study made of two anchor points joined by a dashed line, plus three
' half-circle arcs centred on the second anchor whose radii are fixed fractions of the on-screen
' distance between the anchors. Anchors are held as bar offset and price, converted to screen
' units for drawing and hit testing, and kept as dates and prices in a settings object that is
' serialized to bytes. MouseDown hit-tests and records what was grabbed, MouseMove erases and
' redraws with an XOR pen as the anchors move, and MouseUp rounds the bar offsets, redraws with a
' copy pen and reports any change. Draw caches the arcs' screen boxes, and the later hit test
' reads them, so arc hits follow the last drawing.
Option Strict On
Option Explicit On
Imports DrasaDex

''' <summary>
''' Exposes the class to COM under the given class and interface GUIDs so host code can create it as
''' a graph object.
''' </summary>
<ComClass("660C6F4D-86BB-4B09-AB92-3DA5448E1199", "1B41BF99-F9B0-4417-80A0-6417335B921C")>
Public Class CDrawFibonacciArc
    Inherits CGraphBase
    #Region "Private Declarations"
    ''' <summary>
    ''' Result of a hit test: nothing, one of the two anchor boxes, or the whole figure (line or any
    ''' arc), which MouseMove uses to decide what to move.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone
        enuSelectPoint1
        enuSelectPoint2
        enuSelectAll
    End Enum
    
    ''' <summary>
    ''' Drawing surface that also converts between user units (bar offset, price) and device units,
    ''' and is told through GraphChange when the figure changes.
    ''' </summary>
    Private moPCD As DrasaDex.IOTPicture
    ''' <summary>
    ''' Part grabbed by the current left-button drag; reset to none in MouseUp.
    ''' </summary>
    Private mnSelect As enuSelect
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the first left click places the anchors; while False every hit test returns the
    ''' second anchor so the first drag pulls that anchor out from the click point.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True while a drag is in progress; it also makes Draw and DrawSelection use the XOR pen so a
    ''' second identical draw erases the first.
    ''' </summary>
    Private mbMouseIn As Boolean

    Private moSettings As New CDrawsettingsFibonacciArc
    ''' <summary>
    ''' Anchor positions in user units: X is a bar offset, Y is a price.
    ''' </summary>
    Private mfX1 As Single, mfX2 As Single
    Private mfY1 As Single, mfY2 As Single
    ''' <summary>
    ''' Radius fractions for the three arcs; each arc's radius is the anchor distance times one
    ''' entry.
    ''' </summary>
    Private mafRatios() As Single = {0.382F, 0.5F, 0.618F}
    ''' <summary>
    ''' Per arc, the device-unit box passed to Arc: x2-r, y2+r, x2+r, y2-r, with r the scaled
    ''' radius; filled by Draw and read by DoSelection.
    ''' </summary>
    Private mafDevArcs(2, 3) As Single
    ''' <summary>
    ''' Anchor values captured on MouseDown so MouseUp can tell whether the drag changed anything.
    ''' </summary>
    Private mfX1Orig As Single, mfX2Orig As Single
    Private mfY1Orig As Single, mfY2Orig As Single
    ''' <summary>
    ''' Last mouse position in user units; whole-figure drags move both anchors by the change from
    ''' this point.
    ''' </summary>
    Private mfX As Single, mfY As Single
    ''' <summary>
    ''' Last view rectangle, kept so the mouse handlers can call Draw again with the same bounds.
    ''' </summary>
    Private mfOri_X As Single, mfOri_Y As Single, mfWidth As Single, mfHeight As Single

#End Region

#Region "Public Methods"
Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
   Dim sNativeInfo As String = String.Empty
   Try
      Dim dX1 As Single, dY1 As Single
      Dim dX2 As Single, dY2 As Single
      Dim dX As Single, dY As Single
      Dim lLine As DrasaDex.enuLineStyle
      Dim nOldDrawMode As DrasaDex.enuPCDDrawMode
      Dim i As Integer
      
      ' Both the surface and a data provider are needed to convert coordinates, and an empty
      ' series has no bars to place the figure against.
      If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
      If moDP.NumRec = 0 Then Exit Sub
      
      ' Stored for the mouse handlers, which redraw without being given the rectangle.
      mfOri_X = fOri_X
      mfOri_Y = fOri_Y
      mfWidth = fWidth
      mfHeight = fHeight
            
      ' Selection markers are drawn before the degenerate check, so a selected figure with both
      ' anchors on one point still shows its markers.
      If mbSelected Then
         Call DrawSelection()
      End If
      ' With both anchors equal the radius would be zero, so no arcs or line are drawn.
      If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub

      nOldDrawMode = moPCD.DrawMode
      lLine = CType(moSettings.lLineStyle, DrasaDex.enuLineStyle)
            
      ' During a drag the XOR pen lets MouseMove and MouseUp erase the previous image by drawing
      ' it a second time.
      moPCD.DrawMode = DirectCast(IIf(mbMouseIn, DrasaDex.enuPCDDrawMode.enuDrawXorPen, DrasaDex.enuPCDDrawMode.enuDrawCopyPen), DrasaDex.enuPCDDrawMode)
      moPCD.DrawScale = mlScale
      moPCD.ForeColor = moSettings.lColor
      moPCD.LineStyle = lLine
      moPCD.LineWidth = CShort(moSettings.lLineWidth)
      
      dX1 = mfX1
      dY1 = mfY1
      dX2 = mfX2
      dY2 = mfY2
      ' The radius is measured in device units so the arcs are circles on screen whatever the
      ' price and time scales.
      dX = moPCD.XUserToDev(dX1, mlScale)
      dY = moPCD.YUserToDev(dY1, mlScale)
      Dim x2 As Single = moPCD.XUserToDev(dX2, mlScale)
      Dim y2 As Single = moPCD.YUserToDev(dY2, mlScale)
      ' Example: anchors at device (100,200) and (130,160) give sqrt(30²+40²) = 50, so the 0.5 arc
      ' has radius 25 and box 105..155 by 135..185.
      Dim RadiusX As Single = CType(Math.Sqrt((dX - x2) ^ 2 + (dY - y2) ^ 2), Single)

      For i = 0 To mafRatios.Length - 1
         ' The box corners are converted back to user units because Arc is called with DrawScale
         ' set, while the device-unit copies are cached for hit testing.
         dX1 = moPCD.XDevToUser(x2 - RadiusX * mafRatios(i), mlScale)
         dY1 = moPCD.YDevToUser(y2 + RadiusX * mafRatios(i), mlScale)
         dX2 = moPCD.XDevToUser(x2 + RadiusX * mafRatios(i), mlScale)
         dY2 = moPCD.YDevToUser(y2 - RadiusX * mafRatios(i), mlScale)
         mafDevArcs(i, 0) = x2 - RadiusX * mafRatios(i)
         mafDevArcs(i, 1) = y2 + RadiusX * mafRatios(i)
         mafDevArcs(i, 2) = x2 + RadiusX * mafRatios(i)
         mafDevArcs(i, 3) = y2 - RadiusX * mafRatios(i)
         ' The half circle drawn is chosen by whether the second anchor's price is below the
         ' first: angles run 0 to PI in that case and PI to 0 otherwise.
         If mfY2 < mfY1 Then
            moPCD.Arc(dX1, dY1, dX2, dY2, 0, CType(Math.PI, Single), moSettings.lColor, 0, 0, 0)
         Else
            moPCD.Arc(dX1, dY1, dX2, dY2, CType(Math.PI, Single), 0, moSettings.lColor, 0, 0, 0)
         End If
      Next
      ' The line joining the anchors is dashed whatever line style the settings hold for the arcs.
      moPCD.LineStyle = DrasaDex.enuLineStyle.enuLineStyleDash
       moPCD.Line(0, mfX1, mfY1, mfX2, mfY2, moSettings.lColor)
      ' Clears the scale and restores the saved draw mode so later drawing on the shared surface
      ' is not affected.
      moPCD.DrawScale = 0
      moPCD.DrawMode = nOldDrawMode
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Sub

''' <summary>
''' Returns one property by id; dates are derived from the bar offsets through the recorded
''' timeframe, and any id not listed yields 0.
''' </summary>
Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
   Dim sNativeInfo As String = String.Empty
   Try
      Select Case nPropId
         Case enuTrendlineProp.enuLinePropStyle
            GetProperties = moSettings.lLineStyle
         Case enuTrendlineProp.enuLinePropWidth
            GetProperties = moSettings.lLineWidth
         Case enuTrendlineProp.enuLinePropColor
            GetProperties = moSettings.lColor
         Case enuTrendlineProp.enuLinePropDate1
            If Not (moDP Is Nothing) Then
               GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
            Else
               ' Without a data provider no bar offset can be converted, so the current time is
               ' returned in place of an anchor date.
               GetProperties = Now
            End If
         Case enuTrendlineProp.enuLinePropDate2
            If Not (moDP Is Nothing) Then
               GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
            Else
               GetProperties = Now
            End If
         Case enuTrendlineProp.enuLinePropPrice1
            GetProperties = mfY1
         Case enuTrendlineProp.enuLinePropPrice2
            GetProperties = mfY2
         Case enuTrendlineProp.enuLinePropTag
            GetProperties = moSettings.lTag
         Case CDrawSettingsBase.enuGraphPropID.enuType
            GetProperties = moSettings.GraphType
         Case CDrawSettingsBase.enuGraphPropID.enuChartZone
            GetProperties = moSettings.nChartZone
         Case CDrawSettingsBase.enuGraphPropID.enuPeriod
            GetProperties = moSettings.nPeriod
         Case CDrawSettingsBase.enuGraphPropID.enuCompression
            GetProperties = moSettings.nCompression
         Case CDrawSettingsBase.enuGraphPropID.enuTPExchange
            GetProperties = moSettings.sTPExchange
         Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeframes
            GetProperties = moSettings.bShowAcrossTimeframes
         Case Else
            GetProperties = 0
      End Select
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Function

''' <summary>
''' Serializes the current state; returns Nothing for an empty figure so callers can skip storing
''' it.
''' </summary>
Public Overrides Function GetSettings() As Byte()
   Dim sNativeInfo As String = String.Empty
   Try
      If IsEmpty Then
         GetSettings = Nothing
         Exit Function
      End If

      If Not (moDP Is Nothing) Then
           ' Stored dates are rewritten only when the chart shows the timeframe recorded in
           ' settings, while prices are always copied. Without a data provider neither is updated.
           If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then
               moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
               moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
           End If
           moSettings.fY1 = mfY1
           moSettings.fY2 = mfY2
       End If

       ' Converting True to Byte gives a nonzero value, and SetSettings only tests for nonzero, so
       ' the flag survives the round trip.
       moSettings.nRealLine = CByte(mbRealLine)
      GetSettings = moSettings.WriteToBinary()

   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try

End Function

Public Overrides Function GetTag() As Object
   Dim sNativeInfo As String = String.Empty
   Try
      GetTag = moSettings.lTag
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Function

''' <summary>
''' Binds the figure to a surface and data provider. A new figure takes default looks and the
''' chart's current timeframe; a figure restored by SetSettings has its stored dates turned into bar
''' offsets here.
''' </summary>
Public Overrides Sub Initialize(ByVal oPicture As DrasaDex.IOTPicture, ByVal oGraphManager As DrasaDex.IOTGraphManager, ByVal oDP As DrasaDex.COTDPBase)
   Dim sNativeInfo As String = String.Empty
   Dim vDefSettings As Object = Nothing
   Try
      moDP = oDP
      moPCD = oPicture

      ' Without a data provider no timeframe can be recorded and no date converted, so the figure
      ' stays unchanged.
      If moDP Is Nothing Then Exit Sub
      
      If Not (mbRealLine) Then
         ' Looks saved as defaults for this graph type take precedence; otherwise only the colour
         ' comes from the surface's palette.
         If moPCD.GetDefaultSettings(moSettings.GraphType, vDefSettings) Then
            Call SetDefaultSettings(CType(vDefSettings, Byte()))
            vDefSettings = CType(vDefSettings, Byte())
         Else
            moSettings.lColor = moPCD.Palette(DrasaDex.enuPCDPalette.enuPalGraphLine)
         End If
         ' The timeframe and exchange in effect when the figure is created are recorded so its
         ' dates can later be converted against the same bars.
         moSettings.nPeriod = moDP.Periodicity
         moSettings.nCompression = moDP.Compression
         moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
         
      Else
           ' A date equal to OLE date zero counts as unset; then the figure is treated as unplaced
           ' and the next click starts a new one.
           If moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then
               mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, Integer), moSettings.nCompression)
               mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, Integer), moSettings.nCompression)
               mfY1 = moSettings.fY1
               mfY2 = moSettings.fY2
           Else
               mbRealLine = False
           End If
      End If

   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Sub

''' <summary>
''' True only when a data provider is present, the figure is not selected, and an anchor offset is
''' zero or negative or both anchors coincide; without a provider it reports not empty.
''' </summary>
Public Overrides ReadOnly Property IsEmpty() As Boolean
  Get
     Dim sNativeInfo As String = String.Empty
     Try
        ' And binds tighter than Or, so the coincide test needs X and Y equal while either
        ' non-positive offset alone is enough; both Ands are evaluated fully.
        IsEmpty = Not (moDP Is Nothing) And (Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or mfX1 = mfX2 And mfY1 = mfY2))
     Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
        Call modOTError.LogError(ex, Err.Number, Err.Description, _
                                 ex.StackTrace & ControlChars.CrLf & _
                                 ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
     End Try
  End Get
End Property

''' <summary>
''' Decides whether the stored figure lies outside a chart window given as a date range and a
''' rectangle in bar offset and price. When the segment only crosses the window it clips the stored
''' dates and prices to the crossing points and reports False, so the settings are changed as a side
''' effect.
''' </summary>
Public Overrides Function IsOutdated(ByVal oDP As DrasaDex.COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
   Dim sNativeInfo As String = String.Empty
   Dim bX1 As Boolean
   Dim bX2 As Boolean
   Dim dTempDate As Date
   Dim oStartPoint_Settings As DrasaDex.TypePoint
   Dim oEndPoint_Settings As DrasaDex.TypePoint
   Dim oStartPoint_Window As DrasaDex.TypePoint
   Dim oEndPoint_Window As DrasaDex.TypePoint
   Dim oWindowMin As DrasaDex.TypePoint
   Dim oWindowMax As DrasaDex.TypePoint

   Try
      ' Event daß der Chart im Grenzbereich ist mit rauskopieren.
      
      If dMinX > dMaxX Then
         dTempDate = dMinX
         dMinX = dMaxX
         dMaxX = dTempDate
      End If
      
      ' The window rectangle is normalized the same way so that PointInRect gets its minimum and
      ' maximum corners.
      oWindowMin.dX = Math.Min(fX1, fX2)
      oWindowMin.dY = Math.Min(fY1, fY2)
      oWindowMax.dX = Math.Max(fX1, fX2)
      oWindowMax.dY = Math.Max(fY1, fY2)

      With moSettings
         ' Die Line wurde außerhalb des sichtbaren Areals gezeichnet.
         If (.dX1 < dMinX) Or _
            (.dX1 > dMaxX) Or _
            (.dX2 < dMinX) Or _
            (.dX2 > dMaxX) Then
         
            IsOutdated = True
            Exit Function
         End If

         ' A non-positive compression cannot be used to convert dates into bar offsets, so the
         ' figure is treated as outdated.
         If .nCompression <= 0 Then
            IsOutdated = True
            Exit Function
         End If

         ' The conversion uses the chart's timeframe when the figure is shown across timeframes,
         ' else the timeframe recorded with the figure.
         If .bShowAcrossTimeframes Then
            oStartPoint_Settings.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
            oStartPoint_Settings.dY = .fY1
            oEndPoint_Settings.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
            oEndPoint_Settings.dY = .fY2
         Else
            oStartPoint_Settings.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
            oStartPoint_Settings.dY = .fY1
            oEndPoint_Settings.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
            oEndPoint_Settings.dY = .fY2
         End If

         bX1 = OTUtility2016.modGraphUtils.PointInRect(oStartPoint_Settings, oWindowMin, oWindowMax, True)
         bX2 = OTUtility2016.modGraphUtils.PointInRect(oEndPoint_Settings, oWindowMin, oWindowMax, True)

         ' Wenn zumindest ein Punkt im Zeichenbereich liegt dann False zurückliefern.
         If bX1 Or bX2 Then
            IsOutdated = False
            Exit Function
         End If

         ' Jetzt noch testen ob es Schnittpunkte der Linie mit dem Untersuchungsbereich gibt.
         If OTUtility2016.modGraphUtils.IntersectLineRect(oStartPoint_Settings, oEndPoint_Settings, oWindowMin, oWindowMax, oStartPoint_Window, oEndPoint_Window) = False Then
            ' A segment that misses the window is kept when the chart's timeframe differs from the
            ' recorded one, and reported outdated only when they match.
            If moSettings.nPeriod <> oDP.Periodicity Or moSettings.nCompression <> oDP.Compression Then
               IsOutdated = False
               Exit Function
            End If
            IsOutdated = True
            Exit Function
         End If

         ' Wenn ja rückrechnen in Settingkoordinaten und die Linie neu zeichnen.
         If moSettings.bShowAcrossTimeframes Then
            moSettings.dX1 = oDP.ConvertTBOToDate(CInt(oStartPoint_Window.dX), oDP.Periodicity, oDP.Compression)
            moSettings.dX2 = oDP.ConvertTBOToDate(CInt(oEndPoint_Window.dX), oDP.Periodicity, oDP.Compression)
         Else
            moSettings.dX1 = oDP.ConvertTBOToDate(CInt(oStartPoint_Window.dX), .nPeriod, .nCompression)
            moSettings.dX2 = oDP.ConvertTBOToDate(CInt(oEndPoint_Window.dX), .nPeriod, .nCompression)
         End If
         moSettings.fY1 = CType(oStartPoint_Window.dY, Single)
         moSettings.fY2 = CType(oEndPoint_Window.dY, Single)
      End With

      IsOutdated = False

   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Function

''' <summary>
''' Starts a click or drag: finishes any drag still open, hit-tests the point, and for the left
''' button records what was grabbed and where. Returns and sets Selected to whether anything was
''' hit, for any button.
''' </summary>
Public Overrides Function MouseDown(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
   Dim sNativeInfo As String = String.Empty
   Dim nSelect As enuSelect
   Try
      mfOri_X = fOri_X
      mfOri_Y = fOri_Y
      mfWidth = fWidth
      mfHeight = fHeight

      ' Wenn keine Kopie des Einstellungsobjektes vorhanden ist dann
      ' wieder abbrechen.
      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
      
      ' A drag that never received its MouseUp is completed first so its XOR image is settled and
      ' any change is reported.
      If mbMouseIn Then
         Call MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
         mbMouseIn = False
      End If
      
      ' Hit testing runs before mbRealLine is set, so on an unplaced figure it returns the second
      ' anchor.
      nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

      ' Only the left button starts a drag; other buttons just select or deselect.
      If nButton = DrasaDex.enuMouseButtons.enuLeftButton Then
         mfX1Orig = mfX1
         mfX2Orig = mfX2
         mfY1Orig = mfY1
         mfY2Orig = mfY2
         mnSelect = nSelect

         mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
         mfX = moPCD.XDevToUser(fX, mlScale)
         mfY = moPCD.YDevToUser(fY, mlScale)

         ' The first click places both anchors on the click point; because the second anchor is
         ' the grabbed part, dragging then stretches the figure out from there.
         If Not (mbRealLine) Then
            mbRealLine = True
            mfX1 = mfX
            mfX2 = mfX
            mfY1 = mfY
            mfY2 = mfY
         End If
      End If
      MouseDown = nSelect <> enuSelect.enuSelectNone
      Selected = nSelect <> enuSelect.enuSelectNone
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Function

''' <summary>
''' Handles a drag step by erasing the XOR image, moving the grabbed part and drawing it again; does
''' nothing unless a drag is active, and returns True when it handled the move.
''' </summary>
Public Overrides Function MouseMove(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
   Dim dX As Single, dY As Single, bKontakt As Boolean
   Dim sNativeInfo As String = String.Empty
   Try
      If mbMouseIn = False Then Exit Function
      ' Wenn keine Kopie des Einstellungsobjektes vorhanden ist dann
      ' wieder abbrechen.
      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

      MouseMove = True

      ' Einmal die Linie mittels XOR uns Platz löschen.
      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
      
      ' Snapping to prices applies only when dragging a single anchor; moving the whole figure
      ' keeps the raw mouse position.
      If (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2) Then
         bKontakt = moPCD.PriceMagnet
      Else
         bKontakt = False
      End If
      
       Call moPCD.PointDevToUser(fX, fY, dX, dY, bKontakt, mlScale)

      Select Case mnSelect
         Case enuSelect.enuSelectPoint1
               mfX1 = dX
               mfY1 = dY
         Case enuSelect.enuSelectPoint2
            mfX2 = dX
            mfY2 = dY
         ' Both anchors move by the mouse change since the last step; e.g. last X 10 and new X 12
         ' shift both X values by 2.
         Case enuSelect.enuSelectAll
            mfX1 = mfX1 + (dX - mfX)
            mfY1 = mfY1 + (dY - mfY)
            mfX2 = mfX2 + (dX - mfX)
            mfY2 = mfY2 + (dY - mfY)
      End Select

      ' Temporäre Rechengrößen weiterschreiben.
      mfX = dX
      mfY = dY

      ' Jetzt die Line mit <MODE_XOR> wieder drüberzeichnen.
       Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Function

''' <summary>
''' Ends a drag: erases the XOR image, rounds both bar offsets, redraws with the copy pen and
''' notifies the surface if any anchor differs from its MouseDown value.
''' </summary>
Public Overrides Function MouseUp(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
   Dim sNativeInfo As String = String.Empty
   Try
      If mbMouseIn = False Then Exit Function
      ' Wenn keine Kopie des Einstellungsobjektes vorhanden ist dann
      ' wieder abbrechen.
      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
      
      ' Einmal die Linie mittels XOR uns Platz löschen.
       Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
      
      ' Must be cleared after the erase and before the final draw so that the erase uses the XOR
      ' pen and the last draw uses the copy pen.
      mbMouseIn = False
      ' Bar offsets snap to whole bars; Math.Round rounds halves to even, so 12.6 becomes 13 and
      ' 12.5 becomes 12.
      mfX1 = CSng(System.Math.Round(mfX1))
      mfX2 = CSng(System.Math.Round(mfX2))
      ' Jetzt die Linie mit <MODE_COPY> wieder drüberzeichnen.
       Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
      mnSelect = enuSelect.enuSelectNone

      If mfX1Orig <> mfX1 Or _
         mfX2Orig <> mfX2 Or _
         mfY1Orig <> mfY1 Or _
         mfY2Orig <> mfY2 Then
         ' Dem Manager mitteilen daß sich was geändert hat
         Call moPCD.GraphChange(Me)
      End If

      MouseUp = True
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Function

''' <summary>
''' Identifies the figure by type label followed by the symbol of the bound data provider, if any.
''' </summary>
Public Overrides ReadOnly Property Name() As String
  Get
     Dim sNativeInfo As String = String.Empty
     Dim sString As String
     Try
        sString = "CDrawFibonacciArc: "
        If Not (moDP Is Nothing) Then sString = sString & moDP.Symbol
        
        Name = sString
     Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
        Call modOTError.LogError(ex, Err.Number, Err.Description, _
                                 ex.StackTrace & ControlChars.CrLf & _
                                 ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
     End Try
  End Get
End Property

Public Overrides Property Selected() As Boolean
   Get
      Dim sNativeInfo As String = String.Empty
      Try
         Selected = mbSelected
      Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
         Call modOTError.LogError(ex, Err.Number, Err.Description, _
                                  ex.StackTrace & ControlChars.CrLf & _
                                  ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
      End Try
   End Get
   Set(ByVal Value As Boolean)
      ' Markers are drawn only when the value actually changes; this setter has no error handler,
      ' so exceptions from drawing reach the caller.
      Dim bOutDated As Boolean
      
      bOutDated = mbSelected <> Value
      mbSelected = Value

      If bOutDated Then
         Call DrawSelection()
      End If
   End Set
End Property

''' <summary>
''' Sets one property by id. Date values are converted to bar offsets through the recorded timeframe
''' and are ignored without a data provider; only the across-timeframes flag makes it notify the
''' surface.
''' </summary>
Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
   Dim sNativeInfo As String = String.Empty
   Dim bRepaint As Boolean
   Try
      Select Case nPropId
         Case enuTrendlineProp.enuLinePropStyle
            moSettings.lLineStyle = CInt(Value)
         Case enuTrendlineProp.enuLinePropWidth
            moSettings.lLineWidth = CInt(Value)
         Case enuTrendlineProp.enuLinePropColor
            moSettings.lColor = CInt(Value)
         Case enuTrendlineProp.enuLinePropDate1
            If Not (moDP Is Nothing) Then
               mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, Integer), moSettings.nCompression)
            End If
         Case enuTrendlineProp.enuLinePropDate2
            If Not (moDP Is Nothing) Then
               mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, Integer), moSettings.nCompression)
            End If
         Case enuTrendlineProp.enuLinePropPrice1
            mfY1 = CType(Value, Single)
         Case enuTrendlineProp.enuLinePropPrice2
            mfY2 = CType(Value, Single)
         Case enuTrendlineProp.enuLinePropTag
            moSettings.lTag = CInt(Value)
         Case CDrawSettingsBase.enuGraphPropID.enuType
            moSettings.GraphType = CType(Value, DrasaDex.enuGraphType)
         Case CDrawSettingsBase.enuGraphPropID.enuChartZone
            moSettings.nChartZone = CType(Value, DrasaDex.enuPCDChartZone)
         Case CDrawSettingsBase.enuGraphPropID.enuPeriod
            moSettings.nPeriod = CType(Value, DrasaDex.enuPeriodicity)
         Case CDrawSettingsBase.enuGraphPropID.enuCompression
            moSettings.nCompression = CShort(Value)
         Case CDrawSettingsBase.enuGraphPropID.enuTPExchange
            moSettings.sTPExchange = CStr(Value)
         Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeframes
           moSettings.bShowAcrossTimeframes = CBool(Value)
           bRepaint = True
      End Select
      
      If bRepaint And Not (moPCD Is Nothing) Then
         Call moPCD.GraphChange(Me)
      End If
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Sub

''' <summary>
''' Restores state from bytes. Anchor positions are rebuilt only when a data provider is already
''' bound and both dates are set; otherwise Initialize rebuilds them later from the same settings.
''' </summary>
Public Overrides Sub SetSettings(ByVal oValue() As Byte)
  Dim sNativeInfo As String = String.Empty
  Try
      Call moSettings.LoadFromBinary(oValue)
      ' Any nonzero stored value marks the figure as already placed.
      mbRealLine = moSettings.nRealLine <> 0

      If mbRealLine And Not (moDP Is Nothing) Then
           If moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then
               mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, Integer), moSettings.nCompression)
               mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, Integer), moSettings.nCompression)
               mfY1 = moSettings.fY1
               mfY2 = moSettings.fY2
           End If
      End If
  Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
  End Try
End Sub

Public Overrides Sub SetTag(ByVal oValue As Object)
   Dim sNativeInfo As String = String.Empty
   Try
      moSettings.lTag = CInt(oValue)
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try

End Sub

Public Overrides ReadOnly Property Type() As DrasaDex.enuGraphType
  Get
   Dim sNativeInfo As String = String.Empty
   Try
      ' Always reports the Fibonacci arc graph type regardless of state.
      Type = DrasaDex.enuGraphType.enuGraphTypeFibonacciArc
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
  End Get
End Property


''' <summary>
''' Reports whether the point hits the figure for deletion; anchor boxes are skipped, so only the
''' line or an arc counts on a placed figure.
''' </summary>
Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
   Dim sNativeInfo As String = String.Empty
   Dim nSelect As enuSelect
   Try
      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
      
      nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
      Delete = (nSelect <> enuSelect.enuSelectNone)

   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try

End Function

''' <summary>
''' Shows the shared trend-line settings dialog modally and returns whether the user changed
''' anything.
''' </summary>
Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
   Dim sNativeInfo As String = String.Empty
   Dim frmSettings As frmTrendLineSet
   Try
      frmSettings = New frmTrendLineSet
      Call frmSettings.Initialize(Me, moPCD)
      frmSettings.Text = TL("Fibonacci Arc Study Settings")
      frmSettings.ShowDialog()
      DoSettings = frmSettings.SettingsChanged
      frmSettings.Dispose()
   Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
      Call modOTError.LogError(ex, Err.Number, Err.Description, _
                               ex.StackTrace & ControlChars.CrLf & _
                               ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeInfo, False)
   End Try
End Function
#End Region

#Region "Private Methods"
''' <summary>
''' Draws a small diagonal mark of 3 device units each way at both anchors, matching the 3-unit
''' tolerance of the anchor hit test, in a colour derived from the background.
''' </summary>
Private Sub DrawSelection()
    Dim dX1 As Single, dY1 As Single
    Dim dX2 As Single, dY2 As Single
    Dim nOldDrawMode As DrasaDex.enuPCDDrawMode
    Dim nOldLineStyle As DrasaDex.enuLineStyle, nOldLineWidth As Short

    dX1 = moPCD.XUserToDev(mfX1, mlScale)
    dY1 = moPCD.YUserToDev(mfY1, mlScale)
    dX2 = moPCD.XUserToDev(mfX2, mlScale)
    dY2 = moPCD.YUserToDev(mfY2, mlScale)

    nOldDrawMode = moPCD.DrawMode
    nOldLineStyle = moPCD.LineStyle
    nOldLineWidth = moPCD.LineWidth

    ' Uses the same pen choice as Draw so the markers are erased and redrawn alongside the figure
    ' during a drag.
    moPCD.DrawMode = DirectCast(IIf(mbMouseIn, DrasaDex.enuPCDDrawMode.enuDrawXorPen, DrasaDex.enuPCDDrawMode.enuDrawCopyPen), DrasaDex.enuPCDDrawMode)

    moPCD.LineStyle = DrasaDex.enuLineStyle.enuLineStyleSolid
    moPCD.LineWidth = 1
    moPCD.ForeColor = moSettings.lColor
    ' With the scale cleared the coordinates below are taken as device units, which is why the
    ' anchors were converted first.
    moPCD.DrawScale = 0

    moPCD.Line(15 + 1 + 0 + 4 + 2, dX1 - 3, dY1 - 3, dX1 + 3, dY1 + 3, OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))
    moPCD.Line(15 + 1 + 0 + 4 + 2, dX2 - 3, dY2 - 3, dX2 + 3, dY2 + 3, OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))

    moPCD.LineStyle = nOldLineStyle
    moPCD.LineWidth = nOldLineWidth
    moPCD.DrawMode = nOldDrawMode
End Sub

''' <summary>
''' Copies only the look and the across-timeframes flag from the default bytes; anchors and
''' timeframe are left untouched.
''' </summary>
Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
    Dim oSettings As New CDrawsettingsFibonacciArc

    Call oSettings.LoadFromBinary(abySettings)

    With moSettings
        .lColor = oSettings.lColor
        .lLineStyle = oSettings.lLineStyle
        .lLineWidth = oSettings.lLineWidth
        .bShowAcrossTimeframes = oSettings.bShowAcrossTimeframes
    End With
End Sub

''' <summary>
''' Maps a device-unit point to the part of the figure it hits. Order of checks: first anchor box,
''' second anchor box, joining line, then each arc; the first match wins.
''' </summary>
Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
    Dim sngSX1 As Single, sngSX2 As Single
    Dim sngSY1 As Single, sngSY2 As Single
    Dim lLeft As Single, lTop As Single, lRight As Single, lBottom As Single

    DoSelection = enuSelect.enuSelectNone

    ' An unplaced figure always reports the second anchor, which MouseDown relies on to start the
    ' stretch drag.
    If mbRealLine = False Then
        DoSelection = enuSelect.enuSelectPoint2
    Else
        sngSX1 = moPCD.XUserToDev(mfX1, mlScale)
        sngSY1 = moPCD.YUserToDev(mfY1, mlScale)
        sngSX2 = moPCD.XUserToDev(mfX2, mlScale)
        sngSY2 = moPCD.YUserToDev(mfY2, mlScale)

        lLeft = fOri_X
        lTop = fOri_Y
        lRight = fOri_X + fWidth
        lBottom = fOri_Y + fHeight
        ' Min and Max make the bounds test work when width or height is negative; points outside
        ' the view hit nothing.
        If (y < System.Math.Min(lTop, lBottom)) Or (y > System.Math.Max(lTop, lBottom)) Or _
                (x < System.Math.Min(lLeft, lRight)) Or (x > System.Math.Max(lLeft, lRight)) Then Exit Function

        ' Example: first anchor at device (100,200) and click at (102,197) gives offsets 2 and 3,
        ' both within 3, so the first anchor is selected.
        If (bBoxes And (Math.Abs(x - sngSX1) <= 3) And (Math.Abs(y - sngSY1) <= 3)) Then
            DoSelection = enuSelect.enuSelectPoint1
        ElseIf (bBoxes And (Math.Abs(x - sngSX2) <= 3) And (Math.Abs(y - sngSY2) <= 3)) Then
            DoSelection = enuSelect.enuSelectPoint2
        ElseIf OTUtility2016.modGraphUtils.PointOnLine(x, y, sngSX1, sngSY1, sngSX2, sngSY2, 4) Then
            DoSelection = enuSelect.enuSelectAll
        Else
            ' Arc hits use the boxes cached by the last Draw; before any Draw they are all zero.
            For i = 0 To mafRatios.Length - 1
                If OTUtility2016.modGraphUtils.PointOnArc(x, y, mafDevArcs(i, 0), mafDevArcs(i, 1), mafDevArcs(i, 2), mafDevArcs(i, 3), 4) Then
                    DoSelection = enuSelect.enuSelectAll
                    Exit For
                End If
            Next
        End If
    End If
End Function

#End Region
End Class
