' Implements a chart drawing object that fans nine straight lines out from one anchor point. Each
' line ends at the second anchor's bar, at a price offset scaled by a fixed ratio. The anchors are
' held as bar offsets and prices in mfX1/mfY1 and mfX2/mfY2. Initialize and SetSettings fill them
' from stored dates, GetSettings writes them back as dates, and IsOutdated clips the stored copy
' to a visible range. Mouse handling runs as MouseDown, MouseMove, MouseUp, with DoSelection
' deciding whether one endpoint or the whole fan is dragged. Drags redraw with an XOR pen, and
' DoSelection hit-tests against fan prices that Draw caches on every call.
Option Explicit On

Imports System.Runtime.InteropServices

Imports DrasaDex
Imports OTUtility2016.modGraphUtils

'''---------------------------------------------------------------------------------------
''' Class CDrawGannFan
'''---------------------------------------------------------------------------------------
<ComClass("64EFA9B0-E63D-40A6-84BF-A31B2F8E18BD", "FA7FED78-4F11-4519-9435-EDA901E8BB9C")> _
Public Class CDrawGannFan
    Inherits CGraphBase

    ''' <summary>
    ''' Records what a mouse press hit, and so what the following drag changes: nothing, the first
    ''' anchor, the second anchor, or the whole fan shifted by the mouse delta.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone
        enuSelectPoint1
        enuSelectPoint2
        enuSelectAll
    End Enum

    ''' <summary>
    ''' Drawing surface supplied by Initialize. All coordinate conversion and drawing goes through
    ''' it, and most public methods exit early while it is Nothing.
    ''' </summary>
    Private moPCD As IOTPicture
    ''' <summary>
    ''' Target of the current drag. MouseDown sets it, MouseMove's Select Case reads it, and MouseUp
    ''' resets it to enuSelectNone.
    ''' </summary>
    Private mnSelect As enuSelect
    ''' <summary>
    ''' Whether the handle boxes are shown. Draw paints them when True, and IsEmpty never reports a
    ''' selected fan as empty.
    ''' </summary>
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the anchors hold real coordinates. While False, DoSelection reports
    ''' enuSelectPoint2 for any point, so the first left press places both anchors at the cursor and
    ''' the drag that follows stretches anchor 2. It is persisted through nRealLine.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True while a left-button drag on the fan is in progress. Draw and DrawSelection use the XOR
    ''' pen while it is set, which lets MouseMove erase the old fan by drawing it a second time.
    ''' </summary>
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Persisted style, tag, timeframe, exchange and anchor dates. GetSettings and SetSettings move
    ''' it to and from a byte array.
    ''' </summary>
    Private moSettings As New CDrawSettingsGannFan

    ''' <summary>
    ''' Anchor 1 in user units: X is a bar offset as produced by ConvertDateToTBO, and Y is a price.
    ''' All nine fan lines start here.
    ''' </summary>
    Private mfX1 As Single
    ''' <summary>
    ''' Anchor 2 bar offset. Every fan line ends at this X, which CalculateGannFanLines copies to
    ''' mfLastX.
    ''' </summary>
    Private mfX2 As Single
    Private mfY1 As Single
    ''' <summary>
    ''' Anchor 2 price. CalculateGannFanLines reassigns it from mafY(4), whose ratio is 1, so its
    ''' value is kept.
    ''' </summary>
    Private mfY2 As Single
    ''' <summary>
    ''' Nine ratios applied to the price rise from anchor 1 to anchor 2. Index 4 is the ratio-1 line
    ''' through anchor 2; lower indices give flatter lines and higher ones steeper lines.
    ''' </summary>
    Private mafSlopes() As Single = {1 / 8.0F, 1 / 4.0F, 1 / 3.0F, 1 / 2.0F, 1, 2, 3, 4, 8}
    ''' <summary>
    ''' Cached end price of each fan line, with indices 0 to 8 matching mafSlopes.
    ''' CalculateGannFanLines fills it and DoSelection reads it.
    ''' </summary>
    Private mafY(8) As Single
    ''' <summary>
    ''' Common end bar of all fan lines, set together with mafY.
    ''' </summary>
    Private mfLastX As Single
    ''' <summary>
    ''' Snapshot of the anchors taken at MouseDown. MouseUp compares the final anchors against it to
    ''' decide whether to call GraphChange.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single

    ''' <summary>
    ''' Last mouse position in user units during a drag. For enuSelectAll, MouseMove shifts both
    ''' anchors by the change from this point.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single

    ''' <summary>
    ''' Viewport from the last Draw or MouseDown. MouseMove and MouseUp use it for their redraws
    ''' instead of their own arguments.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single

    '-----------------------------------------------------------------------------------
    ' Draws the gann fan lines
    '-----------------------------------------------------------------------------------
    Public Overrides Sub Draw(ByVal fOri_X As Single, _
                              ByVal fOri_Y As Single, _
                              ByVal fWidth As Single, _
                              ByVal fHeight As Single, _
                              ByVal nStartRec As Integer, _
                              ByVal nEndRec As Integer)
        ' Text produced by FilterNativeException is appended to the logged stack trace in the
        ' Catch block.
        Dim sExInfo As String = String.Empty
        Try
            Dim fAngle As Single
            Dim fDiffX As Single
            Dim fDiffY As Single
            Dim nDrawModeOrig As enuPCDDrawMode
            Dim nCount As Integer
            Dim nLineStyle As enuLineStyle

            ' The non-short-circuit And evaluates both tests. The fan is drawn only when a picture
            ' is set and the data provider holds at least one record.
            If Not moPCD Is Nothing And Not moDP Is Nothing Then
                If moDP.NumRec = 0 Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            ' Stored so that MouseMove and MouseUp redraw into the same area.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Draw selection boxes
            If mbSelected Then
                ' Runs before DrawScale is set to mlScale below. DrawSelection leaves DrawScale at
                ' 0, but that value is overwritten before any fan line is drawn.
                DrawSelection()
            End If

            ' Coincident anchors give the fan no extent, so nothing more is drawn; the handle
            ' boxes may already have been painted above.
            If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub

            ' Saved so the caller's draw mode is put back after the lines are drawn.
            nDrawModeOrig = moPCD.DrawMode
            nLineStyle = CType(moSettings.lLineStyle, enuLineStyle)

            ' XOR is used during a drag: drawing the same lines twice in XOR restores the pixels.
            ' MouseMove therefore calls Draw once before moving the anchors, which erases, and
            ' once after, which paints. The copy pen is used otherwise.
            moPCD.DrawMode = DirectCast(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = nLineStyle
            moPCD.LineWidth = CType(moSettings.lLineWidth, Short)

            ' Recomputed on every draw so mafY follows the current anchors. DoSelection depends on
            ' this having run.
            CalculateGannFanLines()

            For nCount = 0 To mafY.Length - 1
                ' Index 4 is the ratio-1 line, which passes through anchor 2. It is drawn with the
                ' fixed color value 255 rather than the settings color, and it carries the angle
                ' label while selected.
                If nCount = 4 Then
                    ' The angle is measured in device pixels so it matches what is on screen.
                    ' Example: 120 px across and 120 px up gives Atan(1) = 45 degrees; 200 across
                    ' and 100 up gives about 26.57, which CInt rounds to 27.
                    fDiffX = Math.Abs(moPCD.XUserToDev(mfLastX, mlScale) - moPCD.XUserToDev(mfX1, mlScale))
                    fDiffY = Math.Abs(moPCD.YUserToDev(mafY(nCount), mlScale) - moPCD.YUserToDev(mfY1, mlScale))
                    fAngle = CInt(Math.Atan(fDiffY / fDiffX) * 180 / Math.PI)

                    ' Each line runs from anchor 1 to (mfLastX, mafY(n)) in user units, scaled
                    ' through DrawScale = mlScale.
                    moPCD.Line(0, mfX1, mfY1, mfLastX, mafY(nCount), 255)
                    If mbSelected Then
                        ' Concatenating with an empty string turns the rounded angle into the
                        ' label text.
                        DrawLabel(fAngle & "", mfLastX, mafY(nCount))
                    End If
                Else
                    moPCD.Line(0, mfX1, mfY1, mfLastX, mafY(nCount), moSettings.lColor)
                End If

            Next

            ' Resets the scale to 0 and restores the saved draw mode. Line style, width and color
            ' stay as set above.
            moPCD.DrawScale = 0
            moPCD.DrawMode = nDrawModeOrig

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------
    ' Returns requested graph property value
    '-----------------------------------------------------------------------------------
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sExInfo As String = String.Empty
        Try
            ' Property ids from two enums share one Select. An id matched by no case yields 0.
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    GetProperties = moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth
                    GetProperties = moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor
                    GetProperties = moSettings.lColor
                Case enuTrendlineProp.enuLinePropDate1
                    If Not moDP Is Nothing Then
                        ' Anchor bar offsets are returned as dates, converted with the stored
                        ' timeframe. Without a data provider the current time is returned instead.
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    ' Prices are returned as held, with no conversion.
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
                ' Property id 108 always reads False for this graph.
                Case 108
                    GetProperties = False
                Case Else
                    GetProperties = 0
            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Returns settings in binary format
    '-----------------------------------------------------------------------------------
    Public Overrides Function GetSettings() As Byte()
        Dim sExInfo As String = String.Empty
        Try
            ' An empty fan returns Nothing, so callers must handle a null array.
            If IsEmpty Then
                Return Nothing
            End If

            If Not moDP Is Nothing Then
                ' Dates are rewritten only when the chart shows the timeframe the fan was drawn
                ' in; on another timeframe the bar offsets would map to different dates, so the
                ' stored ones are kept. Prices are updated in either case.
                If moDP.Periodicity = moSettings.nPeriod AndAlso _
                    moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
            End If
            ' True is stored as a nonzero byte, and SetSettings treats any nonzero value as True.
            moSettings.nRealLine = CByte(mbRealLine)
            Return moSettings.WriteToBinary

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Returns the user tag
    '-----------------------------------------------------------------------------------
    Public Overrides Function GetTag() As Object
        Dim sExInfo As String = String.Empty
        Try
            ' The tag lives in moSettings, so it travels through GetSettings and SetSettings.
            GetTag = moSettings.lTag

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Initializes object
    '-----------------------------------------------------------------------------------
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, _
                                    ByVal oGraphManager As IOTGraphManager, _
                                    ByVal oDP As COTDPBase)
        Dim sExInfo As String = String.Empty
        Dim oArgs As Object
        Try
            Dim abySettings() As Byte

            ' Both references are stored before the Nothing check. A Nothing data provider
            ' therefore still leaves the picture set while skipping all setup.
            moDP = oDP
            moPCD = oPicture

            If moDP Is Nothing Then Exit Sub

            ' An unplaced fan takes default settings. A placed one, with mbRealLine set earlier by
            ' SetSettings, converts its stored dates into bar offsets for this data provider.
            If Not mbRealLine Then
                ' default initialization
                If moPCD.GetDefaultSettings(moSettings.GraphType, oArgs) = True Then
                    abySettings = CType(oArgs, Byte())
                    SetDefaultSettings(abySettings)
                    oArgs = abySettings
                Else
                    moSettings.lColor = CInt(moPCD.Palette(enuPCDPalette.enuPalGraphLine))
                End If
                ' Records the timeframe and exchange the fan is drawn on. GetSettings and
                ' IsOutdated compare against these values.
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                ' A zero OLE Automation date in either anchor is treated as unset, and the fan
                ' falls back to unplaced so the next click places it. The non-short-circuit And
                ' evaluates both comparisons.
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                    ' user defined initialization
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                Else
                    mbRealLine = False
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------
    ' Returns whether object is empty (not initialized)
    '-----------------------------------------------------------------------------------
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sExInfo As String = String.Empty
            Try
                ' With no data provider this reports False. Otherwise an unselected fan is empty
                ' when either anchor bar offset is at or below 0, or when both anchors coincide.
                ' Example: X1 = 0, X2 = 15 is empty, while X1 = 3, X2 = 15 is not.
                IsEmpty = (Not moDP Is Nothing And Not mbSelected And _
                          (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2)))

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
            End Try
        End Get
    End Property

    '-----------------------------------------------------------------------------------
    '   Returns true if the object is outdated due to data periodicity change, etc...
    '-----------------------------------------------------------------------------------
    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, _
                               ByVal dMinX As Date, _
                               ByVal dMaxX As Date, _
                               ByVal fX1 As Single, _
                               ByVal fY1 As Single, _
                               ByVal fX2 As Single, _
                               ByVal fY2 As Single) As Boolean
        Dim sExInfo As String = String.Empty
        Dim ptNew1 As TypePoint
        Dim ptNew2 As TypePoint
        Try
            Dim bPt1Inside As Boolean
            Dim bPt2Inside As Boolean
            Dim dMinDate As Date
            Dim pt1 As TypePoint
            Dim pt2 As TypePoint
            Dim ptRectMin As TypePoint
            Dim ptRectMax As TypePoint

            ' Swaps the bounds so dMinX is the earlier date, whatever order the caller passed them
            ' in.
            If dMinX > dMaxX Then
                dMinDate = dMinX
                dMinX = dMaxX
                dMaxX = dMinDate
            End If

            ' fX1 to fY2 describe a rectangle in bar offset and price. Min and Max normalise it so
            ' any corner order works.
            ptRectMin.dX = Math.Min(fX1, fX2)
            ptRectMin.dY = Math.Min(fY1, fY2)
            ptRectMax.dX = Math.Max(fX1, fX2)
            ptRectMax.dY = Math.Max(fY1, fY2)

            With moSettings
                ' The fan is outdated outright when either stored anchor date falls outside the
                ' date range, or when the stored compression is not positive.
                If .dX1 < dMinX Or .dX1 > dMaxX Or .dX2 < dMinX Or .dX2 > dMaxX Then
                    Return True
                ElseIf .nCompression <= 0 Then
                    Return True
                End If

                ' With across-all-timeframes set, stored dates are mapped with the data provider's
                ' current timeframe; otherwise with the timeframe the fan was drawn on.
                If .bShowAcrossTimeframes Then
                    pt1.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    pt1.dY = .fY1
                    pt2.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    pt2.dY = .fY2
                Else
                    pt1.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    pt1.dY = .fY1
                    pt2.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    pt2.dY = .fY2
                End If

                ' PointInRect is called for each anchor with its last argument set to True.
                bPt1Inside = PointInRect(pt1, ptRectMin, ptRectMax, True)
                bPt2Inside = PointInRect(pt2, ptRectMin, ptRectMax, True)

                ' If either anchor lies inside the rectangle, the fan is kept unchanged.
                If bPt1Inside Or bPt2Inside Then
                    Return False
                ElseIf moSettings.GraphType = enuGraphType.enuGraphTypeFibonacciFan Then
                    If Not (bPt1Inside Or bPt2Inside) Then
                        If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                End If
            End With

            ' With both anchors outside, the anchor segment is intersected with the rectangle. No
            ' intersection means outdated on the drawn timeframe but kept on a different one.
            If Not IntersectLineRect(pt1, pt2, ptRectMin, ptRectMax, ptNew1, ptNew2) Then
                If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                    Return False
                Else
                    Return True
                End If
            End If
            ' The segment crosses the rectangle, so the stored anchors are replaced by the
            ' crossing points, converted back to dates with the same timeframe choice as above.
            ' CInt rounds the offsets to whole bars, so 4.6 and 20.2 become 5 and 20.
            With moSettings
                If .bShowAcrossTimeframes Then
                    .dX1 = oDP.ConvertTBOToDate(CInt(ptNew1.dX), oDP.Periodicity, oDP.Compression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(ptNew2.dX), oDP.Periodicity, oDP.Compression)
                Else
                    .dX1 = oDP.ConvertTBOToDate(CInt(ptNew1.dX), .nPeriod, .nCompression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(ptNew2.dX), .nPeriod, .nCompression)
                End If
                .fY1 = CSng(ptNew1.dY)
                .fY2 = CSng(ptNew2.dY)
            End With

            ' After clipping the fan is kept. Only moSettings changes; the live mfX1 to mfY2 stay
            ' as they were.
            Return False

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Handles mousedown events. Returns true if the graph object does need to handle a
    ' mousedown event in the area, false otherwise
    '-----------------------------------------------------------------------------------
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, _
                               ByVal nShift As enuKeyMasks, _
                               ByVal fX As Single, _
                               ByVal fY As Single, _
                               ByVal fOri_X As Single, _
                               ByVal fOri_Y As Single, _
                               ByVal fWidth As Single, _
                               ByVal fHeight As Single) As Boolean
        Dim sExInfo As String = String.Empty
        Try
            ' Viewport cached for the redraws in MouseMove and MouseUp.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            Dim nSelect As enuSelect
            ' A press that arrives while a drag is still open first finishes that drag through
            ' MouseUp, which erases, snaps and notifies.
            If mbMouseIn Then MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight) : mbMouseIn = False
            ' The hit test runs for every button, but only the left button starts a drag. Handle
            ' boxes are included because bBoxes defaults to True.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

            ' A bitwise test, so the left button counts even when other buttons are pressed with
            ' it.
            If nButton And enuMouseButtons.enuLeftButton Then
                ' left mouse button (selection & beginning of drag)
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mnSelect = nSelect
                mbMouseIn = mnSelect <> enuSelect.enuSelectNone
                ' Drag anchor in user units, used by MouseMove for whole-fan moves.
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)
                ' First press on an unplaced fan: DoSelection returned enuSelectPoint2, so both
                ' anchors start at the cursor and the drag moves anchor 2 away from anchor 1.
                If Not mbRealLine Then
                    ' initialize real coordinates
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If

            ' Reports a hit for any button. Selected is set the same way, so clicking away from
            ' the fan deselects it.
            MouseDown = nSelect <> enuSelect.enuSelectNone

            Selected = nSelect <> enuSelect.enuSelectNone

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Handles mousemove events beginning with the one containing the mousedown event
    ' returns true if event is handled
    '-----------------------------------------------------------------------------------
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, _
                             ByVal nShift As enuKeyMasks, _
                             ByVal fX As Single, _
                             ByVal fY As Single, _
                             ByVal fOri_X As Single, _
                             ByVal fOri_Y As Single, _
                             ByVal fWidth As Single, _
                             ByVal fHeight As Single) As Boolean
        Dim sExInfo As String = String.Empty
        Try
            Dim bDraw As Boolean

            ' Acts only during a drag started by a left press that hit the fan; otherwise it
            ' returns False.
            If mbMouseIn Then
                If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

                bDraw = True
                ' The first XOR draw erases the fan at its old position.
                Me.Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

                Dim x As Single
                Dim y As Single

                ' Converts the device point to user units. The price magnet flag is applied only
                ' when an endpoint is being dragged, so a whole-fan move is never magnet-adjusted.
                moPCD.PointDevToUser(fX, fY, x, y, moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2), mlScale)

                Select Case mnSelect
                    Case enuSelect.enuSelectPoint1
                        mfX1 = x
                        mfY1 = y
                    Case enuSelect.enuSelectPoint2
                        mfX2 = x
                        mfY2 = y
                    ' A whole-fan move keeps the fan's shape by shifting both anchors by the same
                    ' delta. Example: the mouse moving from bar 10.0, price 50 to bar 12.5, price
                    ' 52 moves each anchor by +2.5 bars and +2 in price.
                    Case enuSelect.enuSelectAll
                        mfX1 = mfX1 + (x - mfX)
                        mfY1 = mfY1 + (y - mfY)
                        mfX2 = mfX2 + (x - mfX)
                        mfY2 = mfY2 + (y - mfY)
                End Select
                ' Becomes the reference point for the next move's delta.
                mfX = x
                mfY = y
                ' The second XOR draw paints the fan at its new position.
                Me.Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            End If

            Return bDraw

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Handles mouseup events. Returns true if the graph object does need to handle a
    ' mouseup event in the area, false otherwise
    '-----------------------------------------------------------------------------------
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, _
                           ByVal nShift As enuKeyMasks, _
                           ByVal fX As Single, _
                           ByVal fY As Single, _
                           ByVal fOri_X As Single, _
                           ByVal fOri_Y As Single, _
                           ByVal fWidth As Single, _
                           ByVal fHeight As Single) As Boolean
        Dim sExInfo As String = String.Empty
        Try
            ' A release without an active drag is ignored and returns False.
            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' Erases the XOR image while mbMouseIn is still True, then clears the flag so the next
            ' Draw uses the copy pen.
            Me.Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False
            ' Snaps anchor bars to whole bar offsets. Math.Round rounds halves to even, so 7.5
            ' becomes 8 and 6.5 becomes 6. Prices stay fractional.
            mfX1 = CSng(Math.Round(mfX1))
            mfX2 = CSng(Math.Round(mfX2))
            ' Final paint with the copy pen at the snapped positions.
            Me.Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mnSelect = enuSelect.enuSelectNone

            ' GraphChange is raised only when an anchor differs from its MouseDown value. Snapping
            ' back onto the original bar counts as no change.
            If mfX1Orig <> mfX1 Or _
                mfX2Orig <> mfX2 Or _
                mfY1Orig <> mfY1 Or _
                mfY2Orig <> mfY2 Then
                moPCD.GraphChange(Me)
            End If

            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Returns the name of the graph object
    '-----------------------------------------------------------------------------------
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sExInfo As String = String.Empty
            Try
                ' We need this to be public and unique default name
                Name = "CDrawGannFan: "
                If Not moDP Is Nothing Then Name &= moDP.Symbol

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
            End Try
        End Get
    End Property

    '-----------------------------------------------------------------------------------
    ' Returns/Sets the selection status of the graph object
    '-----------------------------------------------------------------------------------
    Public Overrides Property Selected() As Boolean
        Get
            Dim sExInfo As String = String.Empty
            Try
                Selected = mbSelected

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Boxes are redrawn only on an actual change, so setting the same value again draws
            ' nothing.
            Dim bChange As Boolean = (mbSelected <> Value)
            mbSelected = Value
            If bChange Then
                DrawSelection()
            End If
        End Set
    End Property

    '-----------------------------------------------------------------------------------
    ' Assigns values to graph's properties
    '-----------------------------------------------------------------------------------
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sExInfo As String = String.Empty
        Dim bSettingsUpdated As Boolean
        Try
            ' Each value is cast to the field's type. Ids matched by no case are ignored.
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.lLineStyle = CInt(Value)
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.lLineWidth = CInt(Value)
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.lColor = CInt(Value)
                Case enuTrendlineProp.enuLinePropDate1
                    If Not moDP Is Nothing Then
                        ' Dates become bar offsets using the stored timeframe. Without a data
                        ' provider the value is dropped.
                        mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    mfY1 = CSng(Value)
                Case enuTrendlineProp.enuLinePropPrice2
                    mfY2 = CSng(Value)
                Case enuTrendlineProp.enuLinePropTag
                    moSettings.lTag = CInt(Value)
                Case enuGraphProp.enuGraphType
                    moSettings.GraphType = CType(Value, enuGraphType)
                Case enuGraphProp.enuGraphPropChartZone
                    moSettings.nChartZone = CType(Value, enuPCDChartZone)
                Case enuGraphProp.enuGraphPropDataPeriod
                    moSettings.nPeriod = CType(Value, enuPeriodicity)
                Case enuGraphProp.enuGraphPropDataCompression
                    moSettings.nCompression = CType(Value, Short)
                Case enuGraphProp.enuGraphTPExchange
                    moSettings.sTPExchange = CType(Value, String)
                ' Only this property notifies the picture through GraphChange. Other changes are
                ' stored silently and appear at the next Draw.
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    moSettings.bShowAcrossTimeframes = CType(Value, Boolean)
                    bSettingsUpdated = True
                Case Else
            End Select

            If bSettingsUpdated And Not moPCD Is Nothing Then
                moPCD.GraphChange(Me)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------
    ' Initialize graph object with settings
    '-----------------------------------------------------------------------------------
    Public Overrides Sub SetSettings(ByVal oValue As Byte())
        Dim sExInfo As String = String.Empty
        Try
            ' Loads every field first, then derives mbRealLine from nRealLine.
            moSettings.LoadFromBinary(oValue)

            mbRealLine = moSettings.nRealLine <> 0
            ' Conversion needs a data provider; when none is set yet, Initialize performs the same
            ' conversion later. Zero dates leave the anchors untouched here, whereas Initialize
            ' resets mbRealLine in that case.
            If mbRealLine And Not moDP Is Nothing Then
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                    ' user defined initialization
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------
    ' Sets the user tag
    '-----------------------------------------------------------------------------------
    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sExInfo As String = String.Empty
        Try
            ' The value is converted with CInt before being stored in moSettings.
            moSettings.lTag = CInt(oValue)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------
    ' Returns the graph type
    '-----------------------------------------------------------------------------------
    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sExInfo As String = String.Empty
            Try
                ' Always reports the Gann fan type, independent of moSettings.GraphType.
                Type = enuGraphType.enuGraphTypeGannFan

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
            End Try
        End Get
    End Property

    '-----------------------------------------------------------------------------------
    ' Handles delete events. Returns true if the graph object does need to be deleted,
    ' false otherwise
    '-----------------------------------------------------------------------------------
    Public Overrides Function Delete(ByVal fX As Single, _
                          ByVal fY As Single, _
                          ByVal fOri_X As Single, _
                          ByVal fOri_Y As Single, _
                          ByVal fWidth As Single, _
                          ByVal fHeight As Single) As Boolean
        Dim sExInfo As String = String.Empty
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' Handle boxes are skipped (bBoxes False), so only a point near a fan line inside the
            ' viewport marks the fan for deletion. An unplaced fan makes DoSelection return
            ' enuSelectPoint2, so Delete reports True for it.
            Return DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) <> enuSelect.enuSelectNone

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' display dialog interface, Returns true if settings were changed
    '-----------------------------------------------------------------------------------
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sExInfo As String = String.Empty
        Try
            Dim frm As frmTrendLineSet

            ' The dialog receives this object and the picture. SettingsChanged is read before
            ' Dispose.
            frm = New frmTrendLineSet
            frm.Initialize(Me, moPCD)
            frm.Text = TL("Gann Fan Study Settings")
            ' Modal, so SettingsChanged is read only after the dialog closes.
            frm.ShowDialog()
            DoSettings = frm.SettingsChanged
            frm.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try
    End Function

    '-----------------------------------------------------------------------------------
    ' Draws the selection points
    '-----------------------------------------------------------------------------------
    Private Sub DrawSelection()
        Dim x1 As Single, x2 As Single, y1 As Single, y2 As Single

        ' Anchors are converted to device units because the boxes are drawn with DrawScale 0.
        x1 = moPCD.XUserToDev(mfX1, mlScale)
        y1 = moPCD.YUserToDev(mfY1, mlScale)
        x2 = moPCD.XUserToDev(mfX2, mlScale)
        y2 = moPCD.YUserToDev(mfY2, mlScale)

        ' Style, width and mode are restored at the end. ForeColor and DrawScale are left as set
        ' here.
        Dim nDrawModeOrig As enuPCDDrawMode = moPCD.DrawMode
        Dim nLineStyleOrig As enuLineStyle = moPCD.LineStyle
        Dim nLineWidthOrig As Short = moPCD.LineWidth

        ' Uses the same XOR or copy choice as Draw, so handles drawn during a drag are erased
        ' together with the lines.
        moPCD.DrawMode = DirectCast(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
        moPCD.LineStyle = 0
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor

        moPCD.DrawScale = 0

        ' The box spans 3 device units on each side of anchor 1, matching DoSelection's
        ' plus-or-minus 3 hit test. Its color comes from HighLightColor of the background.
        moPCD.Line(enuLineFlags.B, _
                   x1 - 3, y1 - 3, x1 + 3, y1 + 3, _
                   HighLightColor(moPCD.BackColor))

        moPCD.Line(enuLineFlags.B, _
                   x2 - 3, y2 - 3, x2 + 3, y2 + 3, _
                   HighLightColor(moPCD.BackColor))

        moPCD.LineStyle = nLineStyleOrig
        moPCD.LineWidth = nLineWidthOrig
        moPCD.DrawMode = nDrawModeOrig
    End Sub

    '-----------------------------------------------------------------------------------
    ' Applies the default drawing settings
    '-----------------------------------------------------------------------------------
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)

        ' The defaults are parsed into a temporary object, and only four fields are copied. Tag,
        ' timeframe and anchor data in moSettings therefore stay untouched.
        Dim settings As New CDrawSettingsGannFan
        settings.LoadFromBinary(abySettings)
        With moSettings
            .lColor = settings.lColor
            .lLineStyle = settings.lLineStyle
            .lLineWidth = settings.lLineWidth
            .bShowAcrossTimeframes = settings.bShowAcrossTimeframes
        End With
    End Sub

    '-----------------------------------------------------------------------------------
    ' Checks whether x,y, is inside selection area. Return Selection type
    '-----------------------------------------------------------------------------------
    Private Function DoSelection(ByVal x As Single, _
                                  ByVal y As Single, _
                                  ByVal fOri_X As Single, _
                                  ByVal fOri_Y As Single, _
                                  ByVal fWidth As Single, _
                                  ByVal fHeight As Single, _
                                  Optional ByRef bBoxes As Boolean = True) As enuSelect
        Dim nRet As enuSelect = enuSelect.enuSelectNone
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim xa As Single
        Dim ya As Single
        Dim xb As Single
        Dim yb As Single
        Dim fYLine As Single

        Dim nCount As Integer

        ' For an unplaced fan, any point counts as anchor 2 so MouseDown can start placement. The
        ' viewport is not checked in this case.
        If Not mbRealLine Then
            Return enuSelect.enuSelectPoint2
        End If

        x1 = moPCD.XUserToDev(mfX1, mlScale)
        y1 = moPCD.YUserToDev(mfY1, mlScale)
        x2 = moPCD.XUserToDev(mfX2, mlScale)
        y2 = moPCD.YUserToDev(mfY2, mlScale)

        ' Viewport rectangle in device units. Min and Max below handle a negative width or height.
        xa = fOri_X
        ya = fOri_Y
        xb = xa + fWidth
        yb = ya + fHeight

        ' Points outside the viewport never hit.
        If x < Math.Min(xa, xb) Or x > Math.Max(xa, xb) Or _
            y < Math.Min(ya, yb) Or y > Math.Max(ya, yb) Then

            Return enuSelect.enuSelectNone
        End If

        ' The anchor 1 box is checked first, so where the two boxes overlap anchor 1 wins. With
        ' bBoxes False, both box checks are skipped.
        If bBoxes And Math.Abs(x - x1) <= 3 And Math.Abs(y - y1) <= 3 Then
            Return enuSelect.enuSelectPoint1
        ElseIf bBoxes And Math.Abs(x - x2) <= 3 And Math.Abs(y - y2) <= 3 Then
            Return enuSelect.enuSelectPoint2
        Else
            ' Each fan line is tested as a device-unit segment from anchor 1 to (anchor 2 X,
            ' mafY(n)), with tolerance 4 passed to PointOnSegment. mafY holds the prices cached at
            ' the last Draw.
            For nCount = 0 To mafY.Length - 1
                fYLine = moPCD.YUserToDev(mafY(nCount), mlScale)
                If PointOnSegment(x, y, x1, y1, x2, fYLine, 4) Then
                    Return enuSelect.enuSelectAll
                End If
            Next
        End If

        Return enuSelect.enuSelectNone
    End Function

    ''' <summary>
    ''' Fills mafY with each line's end price: anchor 1 price plus ratio times the rise to anchor 2.
    ''' Example: Y1 = 100, Y2 = 120 gives 102.5, 105, about 106.67, 110, 120, 140, 160, 180 and 260.
    ''' Index 4 equals Y2, so reassigning mfY2 keeps its value. When both bars are equal nothing is
    ''' computed, and mafY and mfLastX keep their earlier values.
    ''' </summary>
    Private Sub CalculateGannFanLines()
        Dim nCount As Integer

        If mfX1 = mfX2 Then
        Else
            For nCount = 0 To mafY.Length - 1
                mafY(nCount) = mfY1 + mafSlopes(nCount) * (mfY2 - mfY1)
            Next
            mfY2 = mafY(4)
            mfLastX = mfX2
        End If
    End Sub

    '-----------------------------------------------------------------------------------
    ' Draws the angle label next to the given point
    '-----------------------------------------------------------------------------------
    Private Sub DrawLabel(ByVal sLabel As String, _
                            ByVal fX As Single, _
                            ByVal fY As Single)
        Dim fTextX As Single
        Dim fTextY As Single
        Dim nScaleOrig As Integer
        Dim fTextHOffset As Single
        Dim fTextVOffset As Single

        ' Two device units are converted to user units, giving a gap that stays 2 pixels at any
        ' zoom.
        fTextHOffset = Math.Abs(moPCD.XDevToUser(2, mlScale) - moPCD.XDevToUser(0, mlScale))
        fTextVOffset = Math.Abs(moPCD.YDevToUser(2, mlScale) - moPCD.YDevToUser(0, mlScale))

        ' Flips the vertical offset depending on the fan's direction: X1 < X2 gives -1, otherwise
        ' +1.
        fTextVOffset = Math.Abs(fTextVOffset) * CSng(IIf(mfX1 < mfX2, -1, 1))

        ' forcing no scaling in order to maintain font size
        nScaleOrig = moPCD.DrawScale
        moPCD.DrawScale = 0

        ' Print legend
        fTextX = moPCD.XUserToDev(fX - fTextHOffset, mlScale)
        fTextY = moPCD.YUserToDev(fY + fTextVOffset, mlScale)
        moPCD.Text(sLabel, fTextX, fTextY, 0, 0, _
                   moPCD.Palette(enuPCDPalette.enuPalGraphText), Nothing, enuTextFormat.enuTextFormatRight + enuTextFormat.enuTextFormatVCenter)

        ' Restores the caller's scale, which is mlScale when called from Draw, so the remaining
        ' lines in Draw's loop are scaled again.
        moPCD.DrawScale = nScaleOrig
    End Sub
End Class
