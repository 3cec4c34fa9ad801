' Draws a two-corner rectangle annotation on a chart and lets the user place, resize and move it
' with the mouse; in inside-range mode it also draws dotted midlines and counts clicks inside the
' box as hits. The corners are kept in user units: X is the axis position that ConvertTBOToDate
' turns into a date, and Y is the value returned as the price properties. The settings blob stores
' the corners as dates, and Initialize or SetSettings turns them back into X positions for the
' current data provider. While a drag is active, MouseDown, MouseMove and MouseUp erase and redraw
' through Draw in XOR mode, so drawing the same shape twice restores the pixels. GraphChange is
' raised only when a drag actually moved a corner or when the cross-timeframe flag changes.
Imports DrasaDex
Imports OTUtility2016
Imports System.Runtime.InteropServices

<ComClass("08F70D7A-27B1-46DA-B991-AE0D0F89703A", "4BD05925-3D45-44D3-B429-938696DCF402")> _
Partial Public Class CDrawRectangle
Inherits CGraphBase

  ''' <summary>
  ''' Surface that is drawn on and that converts between device and user coordinates; it is set in
  ''' Initialize, and most members do nothing while it is Nothing.
  ''' </summary>
  Private moPCD As IOTPicture

  ''' <summary>
  ''' The part being dragged: set from DoSelection on a left MouseDown, read by MouseMove to decide
  ''' which coordinates to change, and reset to none on MouseUp.
  ''' </summary>
  Private mnSelect As enuSelect
  Private mbSelected As Boolean   ' If True the selction was made by user and not by system

  ''' <summary>
  ''' False until the first left click places the rectangle; while False, DoSelection answers corner
  ''' 2 for any click so the new shape is stretched from its first corner. It is saved as nRealLine.
  ''' </summary>
  Private mbRealLine As Boolean
  ''' <summary>
  ''' True while a drag is in progress; Draw and DrawSelection then use the XOR pen so the next
  ''' identical draw erases the shape.
  ''' </summary>
  Private mbMouseIn As Boolean

  ''' <summary>
  ''' Style, anchor dates, period, compression and tag that GetSettings serialises and SetSettings
  ''' reloads.
  ''' </summary>
  Private moSettings As New CDrawSettingsRectangle

  ''' <summary>
  ''' Corner coordinates in user units; corner 1 is (mfX1, mfY1) and corner 2 is (mfX2, mfY2), and
  ''' either corner may be the larger one.
  ''' </summary>
  Private mfX1 As Single
  Private mfX2 As Single
  Private mfY1 As Single
  Private mfY2 As Single
  ''' <summary>
  ''' Snapshot of the corners at MouseDown, compared in MouseUp to decide whether GraphChange must
  ''' be raised.
  ''' </summary>
  Private mfX1Orig As Single
  Private mfX2Orig As Single
  Private mfY1Orig As Single
  Private mfY2Orig As Single
  ''' <summary>
  ''' Last pointer position in user units, so a whole-shape move can apply only the change since the
  ''' previous MouseMove.
  ''' </summary>
  Private mfX As Single
  Private mfY As Single

  ''' <summary>
  ''' Plot-area geometry from the last Draw or MouseDown, reused by the erase and redraw calls in
  ''' MouseMove and MouseUp, which are not given it.
  ''' </summary>
  Private mfOri_X As Single
  Private mfOri_Y As Single
  Private mfWidth As Single
  Private mfHeight As Single

  Private mfDistance As Single
  Private mfRec1 As Single
  Private mfRec2 As Single

  Private mbInRange As Boolean ' If True it draws a rectangle that can be filled

  ''' <summary>
  ''' Hit-test results from DoSelection: nothing, one of the two corner handles, or the whole shape.
  ''' </summary>
  Private Enum enuSelect
    enuSelectNone    ' Table of constant used for selection
    enuSelectPoint1
    enuSelectPoint2
    enuSelectAll
  End Enum

  ''' <summary>
  ''' Paints the selection handles when selected, then the four edges, plus two dotted midlines in
  ''' inside-range mode; the shape is skipped when there is no surface or provider, no records, or
  ''' both corners coincide.
  ''' </summary>
  Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
    Dim sNativeStack As String = String.Empty

    Try
      Dim afX(4), afY(4) As Single
      Dim i As Integer

      If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
      If moDP.NumRec = 0 Then Exit Sub

        ' Kept so that MouseMove and MouseUp can redraw with the same plot area.
        mfOri_X = fOri_X
        mfOri_Y = fOri_Y
        mfWidth = fWidth
        mfHeight = fHeight

        ' Handles are drawn before the degenerate-shape exit, so a selected shape whose corners
        ' coincide still shows its handles.
        If mbSelected Then DrawSelection()

        ' Right after a new shape's first click both corners equal the click point, so nothing is
        ' drawn until the pointer moves.
        If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub

      Dim nPCDDrawModeOrig As enuPCDDrawMode = moPCD.DrawMode
      Dim nLineStyleOrig As enuLineStyle = moSettings.lLineStyle

      ' XOR during a drag lets MouseMove erase the old outline by drawing it a second time; the
      ' copy pen is used otherwise.
      moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)

      ' The corners are passed in user units, so the surface is given the scale here and reset to
      ' 0 after drawing.
      moPCD.DrawScale = mlScale
      moPCD.ForeColor = moSettings.lColor
      moPCD.LineStyle = nLineStyleOrig
      moPCD.LineWidth = moSettings.lLineWidth


      ' Closed five-point path where point 4 repeats point 0, so the loop draws four edges; e.g.
      ' X1=10, Y1=100, X2=20, Y2=90 gives (10,100)-(20,100), (20,100)-(20,90), (20,90)-(10,90) and
      ' (10,90)-(10,100).
      afX(0) = mfX1 : afY(0) = mfY1
      afX(1) = mfX2 : afY(1) = mfY1
      afX(2) = mfX2 : afY(2) = mfY2
      afX(3) = mfX1 : afY(3) = mfY2
      afX(4) = mfX1 : afY(4) = mfY1

        ' Inside-range mode draws with LineIntoMargin and the plain rectangle with Line.
        If mbInRange Then
          For i = 0 To 3
            moPCD.LineIntoMargin(0, afX(i), afY(i), afX(i + 1), afY(i + 1), moSettings.lColor)
          Next
          ' The dotted midlines cross at the centre; for the example corners they run at Y=95 and
          ' X=15. LineStyle is set again from the settings at the start of the next Draw.
          moPCD.LineStyle = enuLineStyle.enuLineStyleDot
          moPCD.LineIntoMargin(0, mfX1, (mfY1 + mfY2) / 2, mfX2, (mfY1 + mfY2) / 2, moSettings.lColor)
          moPCD.LineIntoMargin(0, (mfX1 + mfX2) / 2, mfY1, (mfX1 + mfX2) / 2, mfY2, moSettings.lColor)
        Else
          For i = 0 To 3
            moPCD.Line(0, afX(i), afY(i), afX(i + 1), afY(i + 1), moSettings.lColor)
          Next

        End If

        moPCD.DrawScale = 0

        ' Restores the caller's draw mode so later drawing on the shared surface is not left in
        ' XOR.
        moPCD.DrawMode = nPCDDrawModeOrig
      Exit Sub

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Sub

  ''' <summary>
  ''' Returns one property by id; date ids convert the stored X positions with the saved period and
  ''' compression, and any id not listed returns 0.
  ''' </summary>
  Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
    Dim sNativeStack As String = String.Empty

    Try
      Select Case nPropId
        Case enuTrendlineProp.enuLinePropStyle
          GetProperties = moSettings.lLineStyle
        Case enuTrendlineProp.enuLinePropWidth
          GetProperties = moSettings.lLineWidth
        Case enuTrendlineProp.enuLinePropColor
          GetProperties = moSettings.lColor
        Case enuTrendlineProp.enuLinePropDate1
          If Not moDP Is Nothing Then
            ' Uses the saved period and compression rather than the provider's, so the date
            ' matches the timeframe the shape was drawn on.
            GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          Else
            ' With no data provider there is no axis to map X onto, so the current time is
            ' returned instead.
            GetProperties = Now()
          End If
        Case enuTrendlineProp.enuLinePropDate2
          If Not moDP Is Nothing Then
            GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          Else
            GetProperties = Now()
          End If
        Case enuTrendlineProp.enuLinePropPrice1
          GetProperties = mfY1
        Case enuTrendlineProp.enuLinePropPrice2
          GetProperties = mfY2
        Case enuTrendlineProp.enuLinePropTag
          GetProperties = moSettings.lTag
        Case enuGraphProp.enuGraphType
          GetProperties = moSettings.GraphType
        Case enuGraphProp.enuGraphPropChartZone
          GetProperties = moSettings.nChartZone
        Case enuGraphProp.enuGraphPropDataPeriod
          GetProperties = moSettings.nPeriod
        Case enuGraphProp.enuGraphPropDataCompression
          GetProperties = moSettings.nCompression
        Case enuGraphProp.enuGraphTPExchange
          GetProperties = moSettings.sTPExchange
        Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
          GetProperties = moSettings.bShowAcrossTimeframes
        Case enuGraphProp.enuGraphPoints
          ' Two points, corner 1 then corner 2, in user units.
          GetProperties = GraphPoints()
        Case 108 'enuGPMax
          GetProperties = False
        Case 111 'enuInRange
          GetProperties = moSettings.InRange
        Case Else
          GetProperties = 0
      End Select

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  ''' <summary>
  ''' Serialises the shape for storage; an empty shape gives Nothing, and the corners are written as
  ''' dates plus prices.
  ''' </summary>
  Public Overrides Function GetSettings() As Byte()
    Dim sNativeStack As String = String.Empty

    Try

      ' See IsEmpty; nothing is saved for a rectangle that was never drawn or has collapsed to a
      ' point.
      If IsEmpty Then GetSettings = Nothing : Exit Function

      If Not moDP Is Nothing Then
        ' When the chart now shows another timeframe, the X positions are in that timeframe's
        ' units, so the dates loaded earlier are kept as they are.
        If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then   ' There is no need of conversion toDate if periodicity is different because will be recalculate in Initialize
          moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
        End If
        moSettings.fY1 = mfY1
        moSettings.fY2 = mfY2
      End If

      ' Saves whether the shape has been placed, so SetSettings and Initialize know whether to
      ' rebuild the corners from the dates.
      moSettings.nRealLine = mbRealLine

      GetSettings = moSettings.WriteToBinary()

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try

  End Function

  Public Overrides Function GetTag() As Object
    Dim sNativeStack As String = String.Empty

    Try
      GetTag = moSettings.lTag

    Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  ''' <summary>
  ''' Binds the surface and data provider. A shape not yet placed takes the default style and the
  ''' provider's timeframe; a placed one has its X positions rebuilt from the stored dates.
  ''' </summary>
  Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
    Dim sNativeStack As String = String.Empty
    Dim oTag As Object

    Try

      ' Both references are stored before the Nothing checks, so a later call can still see
      ' whichever one was supplied.
      moDP = oDP
      moPCD = oPicture

      If moDP Is Nothing Then Exit Sub

      If oPicture Is Nothing Then Exit Sub

      If Not mbRealLine Then
        ' GetDefaultSettings fills oTag with a settings blob; only style fields are copied from it
        ' (see SetDefaultSettings), otherwise the palette's graph-line colour is used.
        If moPCD.GetDefaultSettings(moSettings.GraphType, oTag) Then
          SetDefaultSettings(oTag)
        Else
          moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
        End If

        ' A new shape records the timeframe it is drawn on; this period and compression are used
        ' later for every date and X conversion.
        moSettings.nPeriod = moDP.Periodicity
        moSettings.nCompression = moDP.Compression
        moSettings.sTPExchange = moDP.TradePeriodPC.Exchange

      Else
        ' An OLE date of 0 is treated as unset; if either anchor date is unset the shape reverts
        ' to not placed, and the next left click starts a new rectangle.
        If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
          mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
          mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
          mfY1 = moSettings.fY1
          mfY2 = moSettings.fY2
        Else
          mbRealLine = False
        End If
      End If

      Exit Sub

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Sub

  ''' <summary>
  ''' True only when a provider is bound, the shape is not selected, and either X is 0 or below or
  ''' the corners coincide; e.g. X1=0 counts as empty, and so does X1=X2=5 with Y1=Y2=10. With no
  ''' provider this is always False.
  ''' </summary>
  Public Overrides ReadOnly Property IsEmpty() As Boolean
    Get
      Dim sNativeStack As String = String.Empty

      Try
        IsEmpty = Not moDP Is Nothing And Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2))

        Exit Property

      Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
        LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

      End Try
    End Get
  End Property

  ''' <summary>
  ''' Rectangles never report themselves outdated, whatever range is given.
  ''' </summary>
  Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
    Dim sNativeStack As String = String.Empty

    Try
      IsOutdated = False

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  ''' <summary>
  ''' Starts a drag: DoSelection picks a handle, the edge or none. A left click snapshots the
  ''' corners and, for a shape not yet placed, puts both corners at the click point. The result and
  ''' the selection state show whether anything was hit.
  ''' </summary>
  Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Dim sNativeStack As String = String.Empty

    Try

      Dim nSelect As enuSelect

      ' Stored before the Nothing checks so that later MouseMove and MouseUp redraws use this plot
      ' area.
      mfOri_X = fOri_X
      mfOri_Y = fOri_Y
      mfWidth = fWidth
      mfHeight = fHeight

      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

      ' If a drag was not finished, it is completed first so its XOR outline is erased and any
      ' change is reported before a new one starts.
      If mbMouseIn Then MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight) : mbMouseIn = False

      nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

      ' Only the left button starts a drag; other buttons just report the hit and change the
      ' selection.
      If (nButton And enuMouseButtons.enuLeftButton) Then
        mfX1Orig = mfX1
        mfX2Orig = mfX2
        mfY1Orig = mfY1
        mfY2Orig = mfY2
        mnSelect = nSelect
        ' The drag flag is set before any Draw call, so the next redraw uses XOR.
        mbMouseIn = mnSelect <> enuSelect.enuSelectNone
        mfX = moPCD.XDevToUser(fX, mlScale)
        mfY = moPCD.YDevToUser(fY, mlScale)
        ' First click on a new shape: because DoSelection answered corner 2, the drag that follows
        ' stretches corner 2 away from the click point.
        If Not mbRealLine Then
          mbRealLine = True
          mfX1 = mfX : mfX2 = mfX
          mfY1 = mfY : mfY2 = mfY
        End If

      End If

      MouseDown = nSelect <> enuSelect.enuSelectNone
      ' Goes through the Selected setter, so the handles are drawn or erased only when the
      ' selection state actually changes.
      Selected = nSelect <> enuSelect.enuSelectNone 'Abilito la selezione automatica quando inserisco la retta

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  ''' <summary>
  ''' Each move during a drag erases the XOR outline, updates the dragged corner or shifts the whole
  ''' shape by the pointer's change, and draws it again; it returns True only while a drag is
  ''' active.
  ''' </summary>
  Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Dim sNativeStack As String = String.Empty
    Dim fRX As Single
    Dim fRY As Single
    Dim bLockPoints As Boolean

    Try
      If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

      MouseMove = True

      ' Do erasure
      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

      ' Corner locking applies only when a single corner is dragged and the surface's PriceMagnet
      ' is on, never when the whole shape is moved.
      bLockPoints = (moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2))

      ' Converts the pointer to user units into fRX and fRY, and may lock them when bLockPoints is
      ' True.
      moPCD.PointDevToUser(fX, fY, fRX, fRY, bLockPoints, mlScale)

      Select Case mnSelect
        Case enuSelect.enuSelectPoint1
          mfX1 = fRX : mfY1 = fRY
        Case enuSelect.enuSelectPoint2
          mfX2 = fRX : mfY2 = fRY
        Case enuSelect.enuSelectAll
          ' Moves by the change since the previous event; e.g. mfX=50 and fRX=53 shift X1 and X2
          ' by 3.
          mfX1 = mfX1 + (fRX - mfX) : mfY1 = mfY1 + (fRY - mfY)
          mfX2 = mfX2 + (fRX - mfX) : mfY2 = mfY2 + (fRY - mfY)
      End Select

      ' The pointer position is stored only after the shift, so each event applies only its own
      ' increment.
      mfX = fRX
      mfY = fRY

      ' Re-draw new position
      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  ''' <summary>
  ''' Ends a drag: erases the XOR outline, rounds both X values to whole units, draws the final
  ''' shape with the copy pen, and reports a change if the corners differ from the MouseDown
  ''' snapshot.
  ''' </summary>
  Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Dim sNativeStack As String = String.Empty

    Try

      If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

      ' Erazing
      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
      ' Cleared between the two draws, so the erase uses XOR and the final draw uses the copy pen;
      ' in the other order the outline would stay on screen.
      mbMouseIn = False

      ' Math.Round uses round-half-to-even by default, so 12.6 becomes 13 and 12.5 becomes 12; Y
      ' values are not rounded.
      mfX1 = Math.Round(mfX1)
      mfX2 = Math.Round(mfX2)

      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

      mnSelect = enuSelect.enuSelectNone

      ' Compared after rounding, so a drag that ends back on the original whole X position and the
      ' same Y raises no GraphChange.
      If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Then moPCD.GraphChange(Me)

      MouseUp = True

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  Public Overrides ReadOnly Property Name() As String
    Get
      Dim sNativeStack As String = String.Empty

      Try
        ' The provider's symbol is added when one is bound.
        Name = "CDrawRectangle: "
        If Not moDP Is Nothing Then Name &= moDP.Symbol
        Exit Property

      Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
        LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

      End Try
    End Get
  End Property

  Public Overrides Property Selected() As Boolean
    Get
      Dim sNativeStack As String = String.Empty

      Try
        Selected = mbSelected

        Exit Property

      Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
        LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

      End Try
    End Get

    Set(ByVal Value As Boolean)
      Dim bChanged As Boolean

      ' Handles are redrawn only on a real change, since a second draw in XOR mode would erase
      ' them.
      bChanged = mbSelected <> Value
      mbSelected = Value
      If bChanged Then DrawSelection()
    End Set
  End Property

  ''' <summary>
  ''' Sets one property by id; only a change to the show-across-timeframes flag raises GraphChange.
  ''' </summary>
  Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
    Dim sNativeStack As String = String.Empty
    Dim bChanged As Boolean

    Try
      Select Case nPropId
        Case enuTrendlineProp.enuLinePropStyle
          moSettings.lLineStyle = Value
        Case enuTrendlineProp.enuLinePropWidth
          moSettings.lLineWidth = Value
        Case enuTrendlineProp.enuLinePropColor
          moSettings.lColor = Value
        Case enuTrendlineProp.enuLinePropDate1
          If Not moDP Is Nothing Then
            ' Date setters are ignored without a provider, because the conversion to an X position
            ' needs its bars.
            mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
          End If
        Case enuTrendlineProp.enuLinePropDate2
          If Not moDP Is Nothing Then
            mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
          End If
        Case enuTrendlineProp.enuLinePropPrice1
          mfY1 = Value
        Case enuTrendlineProp.enuLinePropPrice2
          mfY2 = Value
        Case enuTrendlineProp.enuLinePropTag
          moSettings.lTag = Value
        Case enuTrendlineProp.enuInRange
          ' Value is not read here: this id only turns inside-range mode on, while the InRange
          ' property can both set and clear it.
          mbInRange = True
          moSettings.InRange = True
        Case enuGraphProp.enuGraphType
          moSettings.GraphType = Value
        Case enuGraphProp.enuGraphPropChartZone
          moSettings.nChartZone = Value
        Case enuGraphProp.enuGraphPropDataPeriod
          moSettings.nPeriod = Value
        Case enuGraphProp.enuGraphPropDataCompression
          moSettings.nCompression = Value
        Case enuGraphProp.enuGraphTPExchange
          moSettings.sTPExchange = Value
        Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
          moSettings.bShowAcrossTimeframes = Value : bChanged = True
        Case enuGraphProp.enuGraphPropRealLine
          ' Lets the caller mark the shape as placed or not placed without a mouse click.
          mbRealLine = Value
      End Select

      If bChanged And Not moPCD Is Nothing Then moPCD.GraphChange(Me)

      Exit Sub

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Sub

  ''' <summary>
  ''' Loads a saved blob; the corners are rebuilt only if the shape was placed, a provider is bound
  ''' and both dates are set, otherwise Initialize rebuilds them later.
  ''' </summary>
  Public Overrides Sub SetSettings(ByVal oValue() As Byte)
    Dim sNativeStack As String = String.Empty

    Try
      moSettings.LoadFromBinary(oValue)

      ' The placed flag is restored even when the corners cannot be rebuilt yet, so Initialize
      ' takes its rebuilding branch.
      mbRealLine = moSettings.nRealLine
      If mbRealLine And Not moDP Is Nothing And moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
        mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
        mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
        mfY1 = moSettings.fY1
        mfY2 = moSettings.fY2

      End If

      Exit Sub

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try

  End Sub

  Public Overrides Sub SetTag(ByVal oValue As Object)
    Dim sNativeStack As String = String.Empty

    Try

      moSettings.lTag = oValue

      Exit Sub

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Sub

  ''' <summary>
  ''' Reports the inside-range type or the plain rectangle type, depending on the current mode.
  ''' </summary>
  Public Overrides ReadOnly Property Type() As enuGraphType
    Get
      Dim sNativeStack As String = String.Empty

      Try
        If mbInRange Then
          Type = enuGraphType.enuGraphTypeInsideRange
        Else
          Type = enuGraphType.enuGraphTypeRectangle
        End If

        Exit Property

      Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
        LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

      End Try
    End Get
  End Property

  ''' <summary>
  ''' Hit test for deleting; bBoxes=False skips the corner-handle checks, so only edge hits, or
  ''' interior hits in inside-range mode, count. A shape not yet placed always reports a hit.
  ''' </summary>
  Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Dim sNativeStack As String = String.Empty

    Try
      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

      Delete = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) <> enuSelect.enuSelectNone

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  ''' <summary>
  ''' Shows the settings dialog modally, titled for the current mode, and returns whether the dialog
  ''' reported a change; the form is disposed afterwards.
  ''' </summary>
  Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
    Dim sNativeStack As String = String.Empty

    Try
      Dim oForm As New frmTrendLineSet

      oForm.Initialize(Me, moPCD)

      If mbInRange Then
        oForm.Text = TL("Inside Range Settings")
      Else
        oForm.Text = TL("Rectangle Line Settings")
      End If

      oForm.ShowDialog()

      DoSettings = oForm.SettingsChanged
      oForm.Dispose()

      Exit Function

    Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
      LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

    End Try
  End Function

  ''' <summary>
  ''' Draws a 6-by-6 pixel box (±3) around each corner in a highlight colour derived from the
  ''' background, then restores the surface's mode, style and width.
  ''' </summary>
  Private Sub DrawSelection()
    Dim fX1 As Single
    Dim fX2 As Single
    Dim fY1 As Single
    Dim fY2 As Single

    Dim nPCDDrawModeOrig As enuPCDDrawMode
    Dim nLineStyleOrig As enuLineStyle
    Dim nLineWidthOrig As Short

    ' Corners are converted to device pixels so the boxes keep their size whatever the scale;
    ' DoSelection uses the same ±3 pixel area for handle hits.
    fX1 = moPCD.XUserToDev(mfX1, mlScale)
    fY1 = moPCD.YUserToDev(mfY1, mlScale)
    fX2 = moPCD.XUserToDev(mfX2, mlScale)
    fY2 = moPCD.YUserToDev(mfY2, mlScale)

    nPCDDrawModeOrig = moPCD.DrawMode
    nLineStyleOrig = moPCD.LineStyle
    nLineWidthOrig = moPCD.LineWidth

    ' During a drag the handles use XOR as well, so they are erased and redrawn together with the
    ' outline.
    moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)

    moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
    moPCD.LineWidth = 1

    moPCD.ForeColor = moSettings.lColor
#If Debug = 0 Then
    ' Compiled only when the Debug constant is 0; the box coordinates here are already device
    ' values.
    moPCD.DrawScale = 0
#End If
    If mbInRange Then
      moPCD.LineIntoMargin(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, modGraphUtils.HighLightColor(moPCD.BackColor))
      moPCD.LineIntoMargin(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, modGraphUtils.HighLightColor(moPCD.BackColor))
    Else
      moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, modGraphUtils.HighLightColor(moPCD.BackColor))
      moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, modGraphUtils.HighLightColor(moPCD.BackColor))
    End If
    moPCD.LineStyle = nLineStyleOrig
    moPCD.LineWidth = nLineWidthOrig

    moPCD.DrawMode = nPCDDrawModeOrig
  End Sub

  ''' <summary>
  ''' Copies only colour, line style, line width and the cross-timeframe flag from the default blob;
  ''' corners, timeframe and tag are left as they are.
  ''' </summary>
  Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
    Dim oSettings As New CDrawSettingsRectangle

    oSettings.LoadFromBinary(abySettings)

    With moSettings
      .lColor = oSettings.lColor
      .lLineStyle = oSettings.lLineStyle
      .lLineWidth = oSettings.lLineWidth
      .bShowAcrossTimeframes = oSettings.bShowAcrossTimeframes
    End With
  End Sub

  ''' <summary>
  ''' Classifies a device-pixel point against the shape. Corner handles are checked first (within 3
  ''' pixels on both axes), then the four edges (tolerance 4), then the interior in inside-range
  ''' mode. Points outside the plot area give none.
  ''' </summary>
  Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
    Dim fX1 As Single
    Dim fX2 As Single
    Dim fY1 As Single
    Dim fY2 As Single

    Dim fXOri1 As Single
    Dim fYOri1 As Single
    Dim fXOri2 As Single
    Dim fYOri2 As Single
    Dim tPA, tPB, tPX As TypePoint

    DoSelection = enuSelect.enuSelectNone

    ' A shape not yet placed has no corners to test, so any click counts as grabbing corner 2;
    ' MouseDown relies on this to start a new rectangle.
    If Not mbRealLine Then DoSelection = enuSelect.enuSelectPoint2 : Exit Function

    fX1 = moPCD.XUserToDev(mfX1, mlScale)
    fY1 = moPCD.YUserToDev(mfY1, mlScale)
    fX2 = moPCD.XUserToDev(mfX2, mlScale)
    fY2 = moPCD.YUserToDev(mfY2, mlScale)

    fXOri1 = fOri_X
    fYOri1 = fOri_Y
    fXOri2 = fOri_X + fWidth
    fYOri2 = fOri_Y + fHeight

    'Out of area
    If Not (x >= Math.Min(fXOri1, fXOri2) And x <= Math.Max(fXOri1, fXOri2) And y >= Math.Min(fYOri1, fYOri2) And y <= Math.Max(fYOri1, fYOri2)) Then Exit Function
    ' Handles are tested before edges, so a click near a corner resizes instead of moving; e.g.
    ' corner 1 at (100,50) and a click at (102,47) gives corner 1.
    If bBoxes And System.Math.Abs(x - fX1) <= 3 And System.Math.Abs(y - fY1) <= 3 Then DoSelection = enuSelect.enuSelectPoint1 : Exit Function
    If bBoxes And System.Math.Abs(x - fX2) <= 3 And System.Math.Abs(y - fY2) <= 3 Then DoSelection = enuSelect.enuSelectPoint2 : Exit Function

    ' Each edge is one side of the box, built from the two corners, with a 4-pixel tolerance;
    ' outside inside-range mode, a click in the interior hits nothing.
    If PointOnSegment(x, y, fX1, fY1, fX2, fY1, 4) OrElse PointOnSegment(x, y, fX2, fY1, fX2, fY2, 4) OrElse PointOnSegment(x, y, fX1, fY2, fX2, fY2, 4) OrElse PointOnSegment(x, y, fX1, fY1, fX1, fY2, 4) Then

      DoSelection = enuSelect.enuSelectAll

    End If

    If mbInRange Then
      tPA.dX = fX1 : tPA.dY = fY1
      tPB.dX = fX2 : tPB.dY = fY2
      tPX.dX = x : tPX.dY = y
      ' In inside-range mode any point inside the box also selects the whole shape, so it can be
      ' dragged by its area.
      If modGraphUtils.PointInRect(tPX, tPA, tPB, True) Then
        DoSelection = enuSelect.enuSelectAll
      End If
    End If
  End Function


  ''' <summary>
  ''' Keeps the field and the saved settings in step, so the mode is written out by GetSettings and
  ''' restored on load.
  ''' </summary>
  Public Property InRange() As Boolean

    Get
      Dim sNativeStack As String = String.Empty

      Try
        InRange = mbInRange

        Exit Property

      Catch exception_cur_Renamed As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
        LogError(exception_cur_Renamed, Err.Number, Err.Description, exception_cur_Renamed.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)

      End Try
    End Get

    Set(ByVal Value As Boolean)
      mbInRange = Value
      moSettings.InRange = Value
    End Set
  End Property

  ' The anchor points in user units (bar offset, price), for the chart's enuGraphPoints query.
  Private Function GraphPoints() As TypePoint()
    ' Corner 1 comes first, then corner 2, using the same X units as the date properties.
    Return New TypePoint() {New TypePoint With {.dX = mfX1, .dY = mfY1}, New TypePoint With {.dX = mfX2, .dY = mfY2}}
  End Function

End Class
