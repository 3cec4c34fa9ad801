' Draws and edits a chart annotation that is either a full ellipse or a half arc, defined by two
' points whose x values convert to and from dates and whose y values are stored as prices. The
' host calls Initialize first to attach the picture and data source, then Draw on every repaint,
' and the mouse handlers while the user places or drags the shape. MouseDown picks a handle or the
' whole curve, MouseMove erases and redraws in XOR mode, and MouseUp snaps x to whole values,
' redraws solidly and reports any change through GraphChange. Persistence goes through moSettings:
' GetSettings writes the points into a binary blob as dates and prices, and SetSettings and
' Initialize turn them back into chart positions. IsOutdated decides whether a saved shape lying
' outside a visible range should be discarded, and clips the shapes it keeps.
Option Strict On
Option Explicit On

' Class       : CDrawEllipse
' Description : Annotation graph displaying an ellipse or an arc.
'
Imports System.Runtime.InteropServices.Marshal
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Exposed to COM under fixed class and interface identifiers; the overrides below are the hooks
''' the graph base expects for drawing, mouse editing, persistence and property access.
''' </summary>
<ComClass("95CE5F9E-D1BF-48C3-897F-BD1547A79FB5", "D945EE51-C628-4638-8088-E038830D2319")>
Public Class CDrawEllipse
    Inherits DrasaDex.CGraphBase


    ' CDrawEllipse private members
    Private moPCD As DrasaDex.IOTPicture

    ''' <summary>
    ''' Part being dragged. MouseDown sets it, MouseMove uses it to decide which coordinates move,
    ''' and MouseUp resets it to none.
    ''' </summary>
    Private mnSelect As enuSelect
    ''' <summary>
    ''' When true, Draw adds the two handle boxes and a dashed line between the points. It is
    ''' written only through the Selected setter, which also repaints the handles.
    ''' </summary>
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the shape has been placed by a first left click, or loaded with both dates set.
    ''' While false, DoSelection treats any click as grabbing point 2, and Initialize applies the
    ''' default style.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True only during a drag. It switches Draw and DrawSelection to the XOR pen, so drawing the
    ''' same figure twice restores the pixels underneath.
    ''' </summary>
    Private mbMouseIn As Boolean

    ''' <summary>
    ''' Holds the persisted style, timeframe and date/price copy of the points. The live geometry
    ''' lives in the fields below and is copied into these settings only by GetSettings.
    ''' </summary>
    Private moSettings As New CDrawSettingsEllipse

    ''' <summary>
    ''' Selects a half arc instead of a full ellipse. Set through the Arc property, which keeps
    ''' moSettings.Arc in step.
    ''' </summary>
    Private mbArc As Boolean
    ''' <summary>
    ''' Points in the picture's user units. For an ellipse, (mfX1,mfY1) and (mfX2,mfY2) are opposite
    ''' corners of the bounding box. For an arc, mfY1 is the centre line and |mfY2-mfY1| is the
    ''' half-height.
    ''' </summary>
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfY1 As Single
    Private mfY2 As Single

    ' CDrawEllipse private members
    Private mfX1Orig As Single
    ''' <summary>
    ''' Snapshot of the points taken at left MouseDown; MouseUp compares against it to decide
    ''' whether to raise GraphChange.
    ''' </summary>
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    ''' <summary>
    ''' Last pointer position in user units. MouseMove applies the difference from it when the whole
    ''' shape is dragged.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single
    ''' <summary>
    ''' Plot geometry cached from the last Draw or MouseDown, so the mouse handlers can call Draw
    ''' without being given it again.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single


    ' Public CDrawEllipse methods
    Public Overrides Sub Draw(fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, nStartRec As Integer, nEndRec As Integer)
        Dim sFn As String = String.Empty
        Dim nPCDDrawMode As DrasaDex.enuPCDDrawMode
        Dim nLineStyle As DrasaDex.enuLineStyle

        Try
            ' Nothing is drawn without a picture or with an empty data source. The geometry is
            ' cached before anything else so later mouse-driven redraws use the same area.
            If moPCD Is Nothing Or moDP Is Nothing OrElse moDP.NumRec = 0 Then Exit Sub

            ' Save the geometry
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Draw the selection overlay if the line is selected
            If mbSelected Then DrawSelection()

            ' Don't draw the ellipse unless we've actually drawn it to the screen
            If (mfX1 = mfX2) And (mfY1 = mfY2) Then Exit Sub

            ' The current draw mode is saved so it can be restored at the end. In XOR mode each
            ' call toggles pixels, so MouseMove and MouseUp rely on a matching pair of Draw calls.
            nPCDDrawMode = moPCD.DrawMode
            nLineStyle = CType(moSettings.lLineStyle, DrasaDex.enuLineStyle)

            ' Draw in XOR mode if drawing the temp ellipse, and set everything
            moPCD.DrawMode = DirectCast(IIf(mbMouseIn, DrasaDex.enuPCDDrawMode.enuDrawXorPen, DrasaDex.enuPCDDrawMode.enuDrawCopyPen), DrasaDex.enuPCDDrawMode)
            ' Scale mlScale lets the Arc and Line calls below take user coordinates directly; it
            ' is reset to 0 before leaving.
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = nLineStyle
            moPCD.LineWidth = CShort(moSettings.lLineWidth)

            ' An arc uses a box from mfX1 to mfX2 horizontally and mfY1±|mfY2-mfY1| vertically, so
            ' mfY1 is the box's middle and point 2 sets the height. For example, Y1=100 and Y2=110
            ' give a box from 90 to 110.
            If mbArc Then

                ' The sign of mfY2-mfY1 picks which half is swept. Angles 0 to π are used when
                ' point 2 is above mfY1 in value, and π to 0 otherwise, so dragging point 2 across
                ' mfY1 flips the arc.
                If mfY2 > mfY1 Then

                    moPCD.Arc(mfX1, mfY1 - Math.Abs(mfY2 - mfY1), mfX2, mfY1 + Math.Abs(mfY2 - mfY1), 0, CSng(Math.PI), moSettings.lColor, 0, 0, 0)

                Else

                    moPCD.Arc(mfX1, mfY1 - Math.Abs(mfY2 - mfY1), mfX2, mfY1 + Math.Abs(mfY2 - mfY1), CSng(Math.PI), 0, moSettings.lColor, 0, 0, 0)

                End If

            Else

                ' A full ellipse uses the two points as the bounding box corners, with start and
                ' end angles both 0.
                moPCD.Arc(mfX1, mfY1, mfX2, mfY2, 0, 0, moSettings.lColor, 0, 0, 0)

            End If

            ' Draw the selection overlay if the line is selected
            If mbSelected Then
                ' While selected, a dashed line joins the two points, showing the bounding
                ' diagonal the handles control.
                moPCD.LineStyle = DrasaDex.enuLineStyle.enuLineStyleDash
                moPCD.Line(0, mfX1, mfY1, mfX2, mfY2, moSettings.lColor)
            End If

            ' Restore everything
            moPCD.DrawScale = 0
            ' Only scale and draw mode are put back; the colour, style and width set above remain
            ' on the picture.
            moPCD.DrawMode = nPCDDrawMode

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            ' The When filter runs FilterNativeException before the stack unwinds. Exceptions it
            ' accepts are logged here and swallowed, so the member returns its default value;
            ' others propagate to the caller. Every member below uses the same pattern.
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try

    End Sub

    Public Overrides Function GetProperties(nPropId As Short) As Object
        Dim sFn As String = String.Empty

        Try
            ' Maps the host's property ids to settings or live geometry. Dates come from the live
            ' x positions, or the current time when no data source is attached. Unknown ids return
            ' 0.
            Select Case nPropId

                Case enuTrendlineProp.enuLinePropStyle
                    GetProperties = moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth
                    GetProperties = moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor
                    GetProperties = moSettings.lColor
                Case enuTrendlineProp.enuLinePropDate1
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If moDP IsNot Nothing Then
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

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try

    End Function

    Public Overrides Function GetSettings() As Byte()
        Dim sFn As String = String.Empty

        Try
            ' An empty shape returns Nothing, so an unplaced or degenerate ellipse is never
            ' persisted.
            If IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If

            If moDP IsNot Nothing Then
                ' Dates are refreshed only when the data's periodicity and compression match the
                ' saved ones. Otherwise the dates already in moSettings are left unchanged.
                If moDP.Periodicity = moSettings.nPeriod AndAlso moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If

                ' Always save values regardless of timeframe collision.
                moSettings.fY1 = mfY1
                ' Prices do not depend on the timeframe, so they are copied whenever a data source
                ' exists.
                moSettings.fY2 = mfY2
            End If

            ' Stored as a nonzero byte for True; SetSettings reads it back as "<> 0".
            moSettings.nRealLine = CByte(mbRealLine)

            ' Serialization itself is delegated to the settings object.
            GetSettings = moSettings.WriteToBinary

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try

    End Function

    Public Overrides Function GetTag() As Object
        Dim sFn As String = String.Empty

        Try
            GetTag = moSettings.lTag

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try

    End Function

    Public Overrides Sub Initialize(oPicture As DrasaDex.IOTPicture, oGraphManager As DrasaDex.IOTGraphManager, oDP As DrasaDex.COTDPBase)
        Dim sFn As String = String.Empty
        Dim vDefSettings As Object = Nothing
        Dim abyDefSettings As Byte()

        Try
            ' References are stored before the null check, so the picture is attached even when no
            ' data source is given.
            moDP = oDP
            moPCD = oPicture

            If moDP Is Nothing Then Exit Sub

            ' An unplaced shape takes the saved default style if the picture has one, otherwise
            ' only the palette's graph-line colour.
            If Not mbRealLine Then

                If moPCD.GetDefaultSettings(moSettings.GraphType, vDefSettings) Then
                    abyDefSettings = DirectCast(vDefSettings, Byte())
                    SetDefaultSettings(abyDefSettings)
                    vDefSettings = abyDefSettings
                Else
                    moSettings.lColor = moPCD.Palette(DrasaDex.enuPCDPalette.enuPalGraphLine)
                End If

                ' Stamping the current timeframe lets GetSettings later see a matching timeframe
                ' and convert the points to dates.
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange

            Else

                ' The OLE Automation zero value marks an unset date. Both dates must be set for
                ' the stored points to be restored into chart positions.
                If moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then

                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2

                Else

                    ' A loaded shape missing either date is treated as unplaced, so the next left
                    ' click starts it afresh.
                    mbRealLine = False

                End If

            End If

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sFn As String = String.Empty

            Try
                ' Empty only when a data source exists, the shape is not selected, and either x is
                ' at or below 0 or both points coincide. For example, X1=X2=5 with Y1=Y2=100 is
                ' empty. A selected shape, or one without a data source, is never empty.
                IsEmpty = ((moDP IsNot Nothing) And (Not mbSelected) And _
                           ((mfX1 <= 0) Or (mfX2 <= 0) Or ((mfX1 = mfX2) And (mfY1 = mfY2))))

            Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
                LogError(ex, Err.Number, Err.Description, _
                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Works only on the saved copy in moSettings. It returns True to discard the shape, and False
    ''' to keep it, possibly after clipping the stored points to the rectangle given by fX1..fY2.
    ''' </summary>
    Public Overrides Function IsOutdated(oDP As DrasaDex.COTDPBase, dMinX As Date, dMaxX As Date, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single) As Boolean
        Dim sFn As String = String.Empty
        Dim bInRect1 As Boolean
        Dim bInRect2 As Boolean
        Dim dP1 As TypePoint
        Dim dP2 As TypePoint
        Dim dRectP1 As TypePoint
        Dim dRectP2 As TypePoint
        Dim dIntersect1 As TypePoint
        Dim dIntersect2 As TypePoint
        Dim dTemp As Date

        Try
            ' The parameters are passed by value, so this swap only orders the local bounds.
            If dMinX > dMaxX Then
                dTemp = dMinX
                dMinX = dMaxX
                dMaxX = dTemp
            End If

            ' Normalises the rectangle so dRectP1 is the minimum corner and dRectP2 the maximum,
            ' whatever order the caller passes.
            dRectP1.dX = Math.Min(fX1, fX2)
            dRectP1.dY = Math.Min(fY1, fY2)
            dRectP2.dX = Math.Max(fX1, fX2)
            dRectP2.dY = Math.Max(fY1, fY2)

            With moSettings

                ' Within date bounds?
                If (.dX1 < dMinX) Or (.dX1 > dMaxX) Or (.dX2 < dMinX) Or (.dX2 > dMaxX) Then
                    ' Either stored date outside [dMinX, dMaxX] discards the shape at once.
                    Return True
                End If

                ' A non-positive saved compression also counts as outdated.
                If .nCompression <= 0 Then
                    Return True
                End If

                ' Shapes shown across timeframes are placed with the data's own timeframe; others
                ' use the timeframe they were drawn in.
                If (.bShowAcrossTimeframes) Then
                    dP1.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    dP1.dY = .fY1
                    dP2.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    dP2.dY = .fY2
                Else
                    dP1.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    dP1.dY = .fY1
                    dP2.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    dP2.dY = .fY2
                End If

                ' The final True argument is passed through to PointInRect.
                bInRect1 = PointInRect(dP1, dRectP1, dRectP2, True)
                bInRect2 = PointInRect(dP2, dRectP1, dRectP2, True)

                ' Keep anything with a point inside the rectangle
                If (bInRect1 Or bInRect2) Then
                    ' If either stored point lies within the rectangle, the shape is kept
                    ' unchanged.
                    Return False
                End If

            End With

            ' Always discard ellipses that do not intersect with the rectangle
            If Not IntersectLineRect(dP1, dP2, dRectP1, dRectP2, dIntersect1, dIntersect2) Then

                ' if the tf collides, the line must be deleted or made real
                If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                    ' With both points outside and no crossing, a shape from a different timeframe
                    ' is still kept rather than discarded.
                    Return False
                End If

                ' Same timeframe, no point inside and no crossing: the shape is outdated.
                Return True

            End If

            With moSettings

                ' The segment between the points crosses the rectangle, so the stored dates are
                ' replaced by the intersection points, converted back with the same timeframe
                ' choice as above.
                If (.bShowAcrossTimeframes) Then
                    .dX1 = oDP.ConvertTBOToDate(CInt(dIntersect1.dX), _
                                                oDP.Periodicity, _
                                                oDP.Compression)

                    .dX2 = oDP.ConvertTBOToDate(CInt(dIntersect2.dX), _
                                                oDP.Periodicity, _
                                                oDP.Compression)
                Else
                    .dX1 = oDP.ConvertTBOToDate(CInt(dIntersect1.dX), _
                                                .nPeriod, _
                                                .nCompression)

                    .dX2 = oDP.ConvertTBOToDate(CInt(dIntersect2.dX), _
                                                .nPeriod, _
                                                .nCompression)
                End If

                ' Prices are replaced by the intersection y values, narrowed from double to
                ' Single.
                .fY1 = CSng(dIntersect1.dY)
                .fY2 = CSng(dIntersect2.dY)

            End With

            ' A clipped shape is kept.
            Return False

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the click hit a handle or the curve, and sets Selected to the same value.
    ''' Only a left button starts a drag.
    ''' </summary>
    Public Overrides Function MouseDown(nButton As DrasaDex.enuMouseButtons, nShift As DrasaDex.enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sFn As String = String.Empty
        Dim nSelectionType As enuSelect

        Try
            ' Save the geometry
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' The geometry is cached before this check, so it is updated even when nothing else
            ' happens.
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' First, terminate any possible previous activity
            If mbMouseIn Then
                ' A drag still open from a missed MouseUp is finished first, so the XOR image is
                ' erased and the change is reported.
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            ' Decide what is to be done (which handle you picked, if any)
            nSelectionType = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, True)

            ' DoSelection runs before mbRealLine changes. For an unplaced shape it therefore
            ' returns point 2, and the drag that follows stretches point 2 away from the click.
            If ((nButton And DrasaDex.enuMouseButtons.enuLeftButton) <> 0) Then

                ' Save current settings
                mfX1Orig = mfX1
                ' Snapshot for the change test in MouseUp.
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2

                ' Initialize for move
                mnSelect = nSelectionType
                ' Only a hit starts drag mode; a miss leaves mbMouseIn false, so MouseMove and
                ' MouseUp do nothing.
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
                ' The click is kept in user units as the reference for whole-shape moves.
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' Fix the line if it was not before and mouse is clicked down
                If Not mbRealLine Then
                    ' First placement puts both points on the click position. Draw skips a
                    ' degenerate shape, so nothing appears until the pointer moves.
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = mfX

                    mfY1 = mfY
                    mfY2 = mfY
                End If

            End If

            ' The hit result is returned to the host.
            MouseDown = (nSelectionType <> enuSelect.enuSelectNone)

            ' Set the select state for this graph
            Me.Selected = (nSelectionType <> enuSelect.enuSelectNone)

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Function

    Public Overrides Function MouseMove(nButton As DrasaDex.enuMouseButtons, nShift As DrasaDex.enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sFn As String = String.Empty
        Dim bCalcMagnet As Boolean
        Dim fNewX As Single
        Dim fNewY As Single

        Try
            ' Only active during a drag started by MouseDown.
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            MouseMove = True

            ' Erase the last ellipse
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Snapping to a price (the picture's price magnet) applies only when moving a single
            ' handle, never when dragging the whole shape.
            bCalcMagnet = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2)

            ' Get the new measurements
            moPCD.PointDevToUser(fX, fY, fNewX, fNewY, bCalcMagnet, mlScale)

            ' Handle drags replace one point. A whole drag shifts both points by the pointer's
            ' travel: with mfX=10 and fNewX=12, both X values grow by 2.
            Select Case mnSelect
                Case enuSelect.enuSelectPoint1  ' Point1 of (fX1, fY1)
                    mfX1 = fNewX : mfY1 = fNewY
                Case enuSelect.enuSelectPoint2  ' Point2 of (fX2, fY2)
                    mfX2 = fNewX : mfY2 = fNewY
                Case enuSelect.enuSelectAll  ' Whole line
                    mfX1 += (fNewX - mfX)
                    mfY1 += (fNewY - mfY)

                    mfX2 += (fNewX - mfX)
                    mfY2 += (fNewY - mfY)
            End Select

            ' The new position becomes the reference for the next move, so deltas do not
            ' accumulate twice.
            mfX = fNewX
            mfY = fNewY

            ' Draw the ellipse
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Function

    Public Overrides Function MouseUp(nButton As DrasaDex.enuMouseButtons, nShift As DrasaDex.enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sFn As String = String.Empty
        Dim oGr As DrasaDex.IOTGraph

        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' Erase the last ellipse
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            ' The XOR erase above must happen while mbMouseIn is still true. Clearing it
            ' afterwards makes the redraw below use the copy pen, leaving the shape solid.
            mbMouseIn = False

            ' Make sure the start x and end x are ints
            mfX1 = CSng(Math.Round(mfX1))
            ' x positions are rounded to whole values; for example, 12.6 becomes 13. Math.Round
            ' rounds halves to even, so 2.5 becomes 2.
            mfX2 = CSng(Math.Round(mfX2))

            ' Redraw the ellipse
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Exit MouseMove mode, set select type to nothing
            mnSelect = OTGraphs2016.CDrawEllipse.enuSelect.enuSelectNone

            ' If the ellipse has changed, call the GraphChange() method of the
            ' associated oPCD in order to force a ChartChange event.
            If ((mfX1Orig <> mfX1) Or (mfX2Orig <> mfX2) Or (mfY1Orig <> mfY1) Or (mfY2Orig <> mfY2)) Then
                ' Any difference from the MouseDown snapshot, including one caused only by
                ' rounding, notifies the picture through GraphChange.
                oGr = Me
                moPCD.GraphChange(oGr)
            End If

            ' Returns True whenever a drag was actually ended.
            MouseUp = True

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Function

    ' Public CDrawEllipse properties
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sFn As String = String.Empty
            ' The data source's symbol is appended when one is attached.
            Dim sName As String = "CDrawEllipse: "

            Try
                If moDP Is Nothing Then
                    Name = sName
                Else
                    Name = sName & moDP.Symbol
                End If

            Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
                LogError(ex, Err.Number, Err.Description, _
                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
            End Try

        End Get
    End Property

    Public Overrides Property Selected As Boolean
        Get
            Dim sFn As String = String.Empty

            Try
                ' The getter reads mbSelected, which the setter writes.
                Selected = mbSelected

            Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
                LogError(ex, Err.Number, Err.Description, _
                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
            End Try
        End Get
        Set(value As Boolean)
            Dim bRedraw As Boolean

            ' The handles are drawn only on a real change of state. In copy mode they are painted
            ' rather than toggled, so repeated sets with the same value do not draw them twice.
            bRedraw = (mbSelected <> value)

            mbSelected = value
            If bRedraw Then DrawSelection()

        End Set
    End Property

    Public Overrides Sub SetProperties(nPropId As Short, Value As Object)
        Dim sFn As String = String.Empty
        Dim bUpdate As Boolean
        Dim oGr As DrasaDex.IOTGraph

        Try
            ' Mirrors GetProperties. Date ids convert to x positions only when a data source is
            ' attached, and are otherwise ignored. Unknown ids are ignored.
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.lLineStyle = CType(Value, Integer)
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.lLineWidth = CType(Value, Integer)
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.lColor = CType(Value, Integer)
                Case enuTrendlineProp.enuLinePropDate1
                    If moDP IsNot Nothing Then
                        mfX1 = ConvertDateToTBO(CType(Value, Date), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If moDP IsNot Nothing Then
                        mfX2 = ConvertDateToTBO(CType(Value, Date), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    mfY1 = CType(Value, Single)
                Case enuTrendlineProp.enuLinePropPrice2
                    mfY2 = CType(Value, Single)
                Case enuTrendlineProp.enuLinePropTag
                    moSettings.lTag = CType(Value, Integer)
                Case CDrawSettingsBase.enuGraphPropID.enuType
                    moSettings.GraphType = CType(Value, enuGraphType)
                Case CDrawSettingsBase.enuGraphPropID.enuChartZone
                    moSettings.nChartZone = CType(Value, DrasaDex.enuPCDChartZone)
                Case CDrawSettingsBase.enuGraphPropID.enuPeriod
                    moSettings.nPeriod = CType(Value, DrasaDex.enuPeriodicity)
                Case CDrawSettingsBase.enuGraphPropID.enuCompression
                    moSettings.nCompression = CType(Value, Short)
                Case CDrawSettingsBase.enuGraphPropID.enuTPExchange
                    moSettings.sTPExchange = CType(Value, String)
                Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeframes
                    moSettings.bShowAcrossTimeframes = CType(Value, Boolean)
                    ' Only the across-timeframes switch notifies the picture, since it changes how
                    ' the points are placed.
                    bUpdate = True
            End Select

            If bUpdate And moPCD IsNot Nothing Then
                oGr = Me
                moPCD.GraphChange(oGr)
            End If

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Sub

    Public Overrides Sub SetSettings(oValue() As Byte)
        Dim sFn As String = String.Empty

        Try
            ' The whole blob is loaded first; then the placed flag decides whether the geometry is
            ' restored from it.
            moSettings.LoadFromBinary(oValue)

            ' Any nonzero byte counts as placed.
            mbRealLine = (moSettings.nRealLine <> 0)
            ' Both dates must be set and a data source attached; otherwise the live points stay as
            ' they were.
            If mbRealLine And (moDP IsNot Nothing) And _
                moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then

                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2

            End If

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Sub

    Public Overrides Sub SetTag(oValue As Object)
        Dim sFn As String = String.Empty

        Try
            moSettings.lTag = CType(oValue, Integer)

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sFn As String = String.Empty

            Try
                ' The arc flag alone decides the reported type.
                If mbArc Then
                    Type = enuGraphType.enuGraphTypeArc
                    Exit Property
                Else
                    Type = enuGraphType.enuGraphTypeEllipse
                End If

            Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
                LogError(ex, Err.Number, Err.Description, _
                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
            End Try
        End Get
    End Property

    Public Overrides Function Delete(fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sFn As String = String.Empty

        Try
            ' Used by the host to test whether a delete click hits this shape. Handles are
            ' skipped, so only the curve counts. An unplaced shape always reports a hit, because
            ' DoSelection returns point 2 for it.
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' If mouse over this line, yes - select it
            Delete = (DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) _
                        <> enuSelect.enuSelectNone)

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Function

    Public Overrides Function DoSettings(oParent As Object) As Boolean
        Dim sFn As String = String.Empty
        Dim frmTLS As frmTrendLineSet

        Try
            ' Intialize the dialog
            frmTLS = New frmTrendLineSet
            ' The dialog is given this graph and the picture, so it can read and apply properties
            ' itself.
            frmTLS.Initialize(Me, moPCD)

            If mbArc Then
                frmTLS.Text = TL("Arc Line Settings")
            Else
                frmTLS.Text = TL("Ellipse Line Settings")
            End If

            ' Execute it modally
            frmTLS.ShowDialog()

            ' Return if it has been chosen to save current settings as defaults for all ellipse/arcs
            DoSettings = frmTLS.SettingsChanged
            ' The dialog is disposed once its SettingsChanged answer has been read.
            frmTLS.Dispose()

        Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
            LogError(ex, Err.Number, Err.Description, _
                     ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
        End Try
    End Function

    ' Private CDrawEllipse methods
    Private Sub DrawSelection()
        Dim fGrX1 As Single
        Dim fGrY1 As Single
        Dim fGrX2 As Single
        Dim fGrY2 As Single
        Dim nDrawMode As DrasaDex.enuPCDDrawMode
        Dim nLineStyle As DrasaDex.enuLineStyle
        Dim nLineWidth As Short

        ' Convert the ellipse to device coords
        fGrX1 = moPCD.XUserToDev(mfX1, mlScale)
        ' Handles are placed in device units, so DrawScale is set to 0 below and the coordinates
        ' are used as given.
        fGrY1 = moPCD.YUserToDev(mfY1, mlScale)
        fGrX2 = moPCD.XUserToDev(mfX2, mlScale)
        fGrY2 = moPCD.YUserToDev(mfY2, mlScale)

        ' Save pcd settings
        nDrawMode = moPCD.DrawMode
        ' Style and width are restored afterwards, along with the draw mode. The colour set here
        ' stays on the picture.
        nLineStyle = moPCD.LineStyle
        nLineWidth = moPCD.LineWidth

        ' Draw the selectors in solid line, width 1
        moPCD.DrawMode = DirectCast(IIf(mbMouseIn, DrasaDex.enuPCDDrawMode.enuDrawXorPen, DrasaDex.enuPCDDrawMode.enuDrawCopyPen), DrasaDex.enuPCDDrawMode)
        ' Handles use the XOR pen during a drag, so the same pair of calls that erases the shape
        ' also erases the handles.
        moPCD.LineStyle = DrasaDex.enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        moPCD.DrawScale = 0

        ' Each handle is a 6-pixel box (±3) around a point, matching the ±3 hit zone in
        ' DoSelection; the colour is a highlight derived from the background.
        moPCD.Line(CType(enuLineFlags.B, Short), fGrX1 - 3, fGrY1 - 3, fGrX1 + 3, fGrY1 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(CType(enuLineFlags.B, Short), fGrX2 - 3, fGrY2 - 3, fGrX2 + 3, fGrY2 + 3, HighLightColor(moPCD.BackColor))

        ' Restore old settings
        moPCD.LineStyle = nLineStyle
        ' Line style and width go back to the values read before drawing.
        moPCD.LineWidth = nLineWidth
        moPCD.DrawMode = nDrawMode
    End Sub

    ''' <summary>
    ''' Copies only colour, line style, line width and the across-timeframes switch from the
    ''' defaults blob; dates, prices and timeframe are left alone.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oDS As New CDrawSettingsEllipse

        ' Set arc/ellipse
        If mbArc Then oDS.Arc = True

        ' The arc flag is set on the temporary object before loading, as the Arc setter does for
        ' moSettings.
        oDS.LoadFromBinary(abySettings)

        With moSettings

            ' Only these style fields are taken from the loaded defaults.
            .lColor = oDS.lColor
            .lLineStyle = oDS.lLineStyle
            .lLineWidth = oDS.lLineWidth
            .bShowAcrossTimeframes = oDS.bShowAcrossTimeframes

        End With

    End Sub

    ''' <summary>
    ''' Hit-tests a device-space point. It returns point 1 or point 2 when within 3 pixels of a
    ''' handle (if bBoxes), the whole shape when PointOnArc accepts it, and none otherwise.
    ''' </summary>
    Private Function DoSelection(c_fX As Single, _
            c_fY As Single, _
            c_fOri_X As Single, _
            c_fOri_Y As Single, _
            c_fWidth As Single, _
            c_fHeight As Single, _
            Optional ByRef bBoxes As Boolean = True) As enuSelect

        Dim fxDev1 As Single
        Dim fyDev1 As Single
        Dim fyCDev1 As Single
        Dim fxDev2 As Single
        Dim fyDev2 As Single
        Dim fyCDev2 As Single
        Dim bRet As Boolean

        ' A miss, including a click outside the plot area, falls through to none.
        DoSelection = enuSelect.enuSelectNone

        ' An unplaced shape always reports point 2, with no geometry check, so the first click
        ' places it.
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPoint2
            Exit Function
        Else

            ' For an arc, fyDev1/fyDev2 are the box edges at mfY1±|mfY2-mfY1| used for the curve
            ' test, while fyCDev1/fyCDev2 are the actual points used for the handles. An ellipse
            ' leaves fyDev1/fyDev2 at 0 and uses the actual points for both tests.
            If mbArc Then
                fxDev1 = moPCD.XUserToDev(mfX1, mlScale)
                fyDev1 = moPCD.YUserToDev(mfY1 - Math.Abs(mfY2 - mfY1), mlScale)
                fyCDev1 = moPCD.YUserToDev(mfY1, mlScale)
                fxDev2 = moPCD.XUserToDev(mfX2, mlScale)
                fyDev2 = moPCD.YUserToDev(mfY1 + Math.Abs(mfY2 - mfY1), mlScale)
                fyCDev2 = moPCD.YUserToDev(mfY2, mlScale)
            Else
                fxDev1 = moPCD.XUserToDev(mfX1, mlScale)
                fyCDev1 = moPCD.YUserToDev(mfY1, mlScale)
                fxDev2 = moPCD.XUserToDev(mfX2, mlScale)
                fyCDev2 = moPCD.YUserToDev(mfY2, mlScale)
            End If

            ' Don't accept clicks outside of image area.
            If (Not ((c_fX >= Math.Min(c_fOri_X, (c_fOri_X + c_fWidth))) And _
                     (c_fX <= Math.Max(c_fOri_X, (c_fOri_X + c_fWidth))) And _
                     (c_fY >= Math.Min(c_fOri_Y, (c_fOri_Y + c_fHeight))) And _
                     (c_fY <= Math.Max(c_fOri_Y, (c_fOri_Y + c_fHeight))))) Then

                ' Clicks outside the rectangle from the origin spanning width and height are
                ' rejected; Min and Max allow negative width or height.
                Exit Function

            End If

            ' Point 1 is tested first, so where both handles overlap, point 1 wins.
            If bBoxes And (Math.Abs(c_fX - fxDev1) <= 3) And _
               (Math.Abs(c_fY - fyCDev1) <= 3) Then

                DoSelection = enuSelect.enuSelectPoint1
                Exit Function

            ElseIf bBoxes And (Math.Abs(c_fX - fxDev2) <= 3) And _
               (Math.Abs(c_fY - fyCDev2) <= 3) Then

                DoSelection = enuSelect.enuSelectPoint2
                Exit Function

            End If

            ' Find out if the mouse coord is close to the line drawn between the points

            If mbArc Then
                ' Both the arc and the ellipse are tested against their bounding box with a
                ' tolerance of 4.
                bRet = PointOnArc(c_fX, c_fY, fxDev1, fyDev1, fxDev2, fyDev2, 4)
            Else
                bRet = PointOnArc(c_fX, c_fY, fxDev1, fyCDev1, fxDev2, fyCDev2, 4)
            End If

            If bRet Then DoSelection = enuSelect.enuSelectAll

        End If

    End Function

    Public Property Arc As Boolean
        Get
            Dim sFn As String = String.Empty

            Try
                Arc = mbArc

            Catch ex As Exception When FilterNativeException(GetExceptionPointers, sFn)
                LogError(ex, Err.Number, Err.Description, _
                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFn, False)
            End Try

        End Get
        Set(value As Boolean)
            ' The settings copy is kept in step, so defaults and persistence use the same
            ' arc/ellipse kind.
            mbArc = value
            moSettings.Arc = mbArc
        End Set
    End Property

    ''' <summary>
    ''' Result of DoSelection, which also drives MouseMove through mnSelect.
    ''' </summary>
    Private Enum enuSelect As Integer
        enuSelectNone = 0  ' We didn't select anything
        enuSelectPoint1    ' We picked handle 1
        enuSelectPoint2    ' We picked handle 2
        enuSelectAll       ' We picked all (enuSelectMove) by dragging the line
    End Enum



End Class
