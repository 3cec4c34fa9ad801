' Draws and edits a Tirone levels study: three horizontal lines between two bar positions, placed
' at the top third, the midpoint and the bottom third of the range from the highest high to the
' lowest low of the bars between them. The host calls Initialize with a picture and a data
' provider, then calls Draw to paint and the mouse handlers to create, select and drag the study.
' The endpoints are held in mfX1/mfX2 as bar offsets and in mfY1/mfY2 as prices, and the three
' computed level prices are kept for hit testing. During a drag, drawing uses an XOR pen, so each
' move draws once to erase the old image and once to show the new one. Settings persist as a
' binary blob through GetSettings and SetSettings, which store the endpoints as dates, and
' IsOutdated checks the saved endpoints against a date range and a rectangle and clips them to it.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' The class is exposed to COM with fixed class and interface identifiers, and existing COM clients
''' locate it by these identifiers.
''' </summary>
<ComClass("696E5054-1968-44A9-8859-73909A3AB360", "3BC5D974-9B5A-4682-A345-16DAD695C924")> _
Public Class CDrawTironeLevels
    Inherits DrasaDex.CGraphBase

    ''' <summary>
    ''' Which part of the study a mouse point hit: an endpoint handle, the whole study (any of the
    ''' three lines) or nothing. DoSelection produces it, and MouseMove uses the stored value to
    ''' decide what to move.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectPoint1
        enuSelectPoint2
        enuSelectAll
    End Enum

    ''' <summary>
    ''' Drawing surface given to Initialize; it also converts between device and user coordinates
    ''' and receives GraphChange notifications.
    ''' </summary>
    Private moPCD As DrasaDex.IOTPicture
    ''' <summary>
    ''' Part being dragged. It is set on left button down and reset to none in MouseUp.
    ''' </summary>
    Private mnSelect As enuSelect
    ''' <summary>
    ''' Whether the selection handles are shown; changing it through Selected redraws them.
    ''' </summary>
    Private mbSelected As Boolean
    ''' <summary>
    ''' True once the study has been placed, either by the first left click or by loading settings
    ''' with a nonzero nRealLine. Until then DoSelection treats any click as a grab of endpoint 2.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True while a left-button drag is active. It also switches Draw and DrawSelection to the XOR
    ''' pen, so drawing twice erases.
    ''' </summary>
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Persisted settings; its dates, prices, timeframe and style are written to and read from a
    ''' binary blob.
    ''' </summary>
    Private moSettings As New CDrawSettingsTironeLevels
    ''' <summary>
    ''' Endpoint coordinates in user units: X values are bar offsets as used by ConvertDateToTBO and
    ''' FindRecordByTBO, and Y values are prices. Draw overwrites both Y values with the middle
    ''' level.
    ''' </summary>
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfY1 As Single
    Private mfY2 As Single
    ''' <summary>
    ''' Snapshot taken on left button down; MouseUp compares against it to decide whether to report
    ''' a change.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    ''' <summary>
    ''' Mouse position in user units at the last down or move event; MouseMove uses it as the base
    ''' for shifting the whole study.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single
    ' Placeholders for active window parameters.
    Private mfOri_X As Single
    ''' <summary>
    ''' Draw and MouseDown write these four. MouseMove and MouseUp redraw with the stored values
    ''' rather than with their own window arguments.
    ''' </summary>
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single
    ''' <summary>
    ''' Level prices from the last full Draw, kept for hit testing in DoSelection; they stay zero
    ''' until Draw has run on a study with nonzero length.
    ''' </summary>
    Private mfYTop As Single
    Private mfYCenter As Single
    Private mfYLow As Single

    ''' <summary>
    ''' Paints the three levels between mfX1 and mfX2 and, when the study is selected, the handles
    ''' on top of them.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sNativeStack As String = String.Empty
        Dim fTop As Single
        Dim fMiddle As Single
        Dim fLow As Single
        Try
            ' Nothing can be drawn without a surface and a provider, and CalculateTironeLines
            ' needs at least one record to clamp to.
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            If moDP.NumRec = 0 Then Exit Sub

            ' Stored for the redraws issued from MouseMove and MouseUp.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' A zero-length study (both endpoints equal, as right after the first click) has no
            ' bar range to measure, so only the handles are drawn.
            If mfX1 = mfX2 And mfY1 = mfY2 Then
                If mbSelected Then
                    DrawSelection()
                End If
                Exit Sub
            End If

            Dim nDrawMode As enuPCDDrawMode
            Dim nLineStyle As enuLineStyle

            ' The current mode is saved so it can be restored after the three lines are drawn.
            nDrawMode = moPCD.DrawMode
            nLineStyle = CType(moSettings.lLineStyle, enuLineStyle)

            ' XOR while dragging, so calling Draw again with the same coordinates erases the
            ' lines; copy pen otherwise for a lasting image.
            moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
            ' The lines below are in user units at the inherited scale. DrawSelection switches to
            ' device units by resetting DrawScale.
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = nLineStyle
            moPCD.LineWidth = CType(moSettings.lLineWidth, Short)

            ' Returns the top, middle and low prices for the bars spanned by the endpoints.
            CalculateTironeLines(fTop, fMiddle, fLow)

            mfYTop = fTop
            mfYCenter = fMiddle
            mfYLow = fLow

            ' Both handles are pinned to the middle level, so any vertical position set by the
            ' mouse or by SetProperties is replaced here on every draw, and GetSettings saves the
            ' middle price.
            mfY2 = mfYCenter
            mfY1 = mfYCenter

            moPCD.Line(0, mfX1, fTop, mfX2, fTop, moSettings.lColor)
            ' The middle line uses a fixed color value instead of the settings color.
            moPCD.Line(0, mfX1, fMiddle, mfX2, fMiddle, 255)
            moPCD.Line(0, mfX1, fLow, mfX2, fLow, moSettings.lColor)

            ' Reset to device scale before the surface is handed back.
            moPCD.DrawScale = 0
            moPCD.DrawMode = nDrawMode

            ' The handles are drawn last so they sit on top of the lines.
            If mbSelected Then
                DrawSelection()
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            ' Reached only when FilterNativeException returns True; otherwise the exception passes
            ' to the caller. The text in sNativeStack is appended to the managed stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns one property by id for the host and the settings form. X values go out as dates
    ''' converted from the bar offsets with the saved timeframe and the across-timeframes flag.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sNativeStack As String = String.Empty
        Try
            Select Case nPropId
                Case CDrawSettingsBase.enuGraphPropID.enuLineStyle
                    Return moSettings.lLineStyle
                Case CDrawSettingsBase.enuGraphPropID.enuLineWidth
                    Return moSettings.lLineWidth
                Case CDrawSettingsBase.enuGraphPropID.enuColor
                    Return moSettings.lColor
                Case CDrawSettingsBase.enuGraphPropID.enuX1
                    If Not moDP Is Nothing Then
                        Return ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                    ' Without a provider there is no mapping from bars to dates, so the current
                    ' time is returned.
                    Return DateAndTime.Now
                Case CDrawSettingsBase.enuGraphPropID.enuX2
                    If Not moDP Is Nothing Then
                        Return ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                    Return DateAndTime.Now
                Case CDrawSettingsBase.enuGraphPropID.enuY1
                    Return mfY1
                Case CDrawSettingsBase.enuGraphPropID.enuY2
                    Return mfY2
                Case CDrawSettingsBase.enuGraphPropID.enuTag
                    Return moSettings.lTag
                Case CDrawSettingsBase.enuGraphPropID.enuType
                    Return moSettings.GraphType
                Case CDrawSettingsBase.enuGraphPropID.enuChartZone
                    Return moSettings.nChartZone
                Case CDrawSettingsBase.enuGraphPropID.enuPeriod
                    Return moSettings.nPeriod
                Case CDrawSettingsBase.enuGraphPropID.enuCompression
                    Return moSettings.nCompression
                Case CDrawSettingsBase.enuGraphPropID.enuExchange
                    Return moSettings.sTPExchange
                Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeFrames
                    Return moSettings.bShowAcrossTimeframes
                Case CDrawSettingsBase.enuGraphPropID.enuIsLinked
                    ' This study never reports itself as linked.
                    Return False
                Case Else
                    ' Unknown ids yield 0 rather than an error.
                    Return 0
            End Select
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Builds the persisted blob. For an empty study it returns Nothing, so nothing is saved for
    ''' it.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sNativeStack As String = String.Empty
        Try
            If IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If

            If Not moDP Is Nothing Then
                ' Bar offsets only have meaning in the timeframe they were drawn in, so the dates
                ' are refreshed only when the provider matches the saved periodicity and
                ' compression. Otherwise the dates saved earlier are kept, for example when a
                ' study drawn on one compression is viewed on another.
                If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
                ' Prices do not depend on the timeframe and are always refreshed; Draw has set
                ' both of them to the middle level.
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
            End If

            ' Marks the blob as holding a placed study; SetSettings treats any nonzero byte as
            ' true.
            moSettings.nRealLine = CByte(mbRealLine)

            GetSettings = moSettings.WriteToBinary()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns the tag the host assigned, which is stored in the settings.
    ''' </summary>
    Public Overrides Function GetTag() As Object
        Dim sNativeStack As String = String.Empty
        Try
            GetTag = moSettings.lTag

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Binds the study to a picture and a data provider. A new study takes its default style from
    ''' the picture and records the provider's timeframe and exchange. A study already loaded by
    ''' SetSettings without a provider gets its bar offsets computed here.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As DrasaDex.IOTPicture, ByVal oGraphManager As DrasaDex.IOTGraphManager, ByVal oDP As DrasaDex.COTDPBase)
        Dim sNativeStack As String = String.Empty
        Dim vbySettings As Object = Nothing
        Try
            Dim abySettings() As Byte

            moDP = oDP
            moPCD = oPicture

            ' Without a provider nothing can be converted, but the picture reference is still
            ' kept.
            If moDP Is Nothing Then
                Exit Sub
            End If

            If Not mbRealLine Then
                ' Only the appearance and the across-timeframes flag come from the defaults blob;
                ' position and timeframe come from the provider below.
                If moPCD.GetDefaultSettings(moSettings.GraphType, vbySettings) Then
                    abySettings = CType(vbySettings, Byte())
                    SetDefaultSettings(abySettings)
                    vbySettings = abySettings
                Else
                    ' With no stored defaults, the picture's palette color for graph lines is
                    ' used, and style and width stay as they are.
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If

                ' A new study belongs to the timeframe it is drawn on; GetSettings and IsOutdated
                ' compare against these values.
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                ' An endpoint date equal to OLE Automation date zero counts as never saved. In
                ' that case the study is treated as not placed, so the next click starts a new
                ' one.
                If moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                Else
                    mbRealLine = False
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' A study with no provider is never empty.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                IsEmpty = False

                If moDP Is Nothing Then
                    Exit Property
                End If

                ' Empty means unselected and either endpoint at or left of bar offset 0, or zero
                ' length. Example: after Draw, Y1 equals Y2, so an unselected study with X1 = X2 =
                ' 12 is empty, while one with X1 = 5 and X2 = 12 is not.
                IsEmpty = Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2))
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Decides whether the saved study falls outside the given date range and rectangle, whose X
    ''' values are bar offsets of oDP and whose Y values are prices. When part of the study is
    ''' inside, the saved endpoints in moSettings are clipped to the rectangle and False is
    ''' returned; mfX1, mfX2, mfY1 and mfY2 are left unchanged.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As DrasaDex.COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim sNativeStack As String = String.Empty
        Dim tIntersect1 As TypePoint
        Dim tIntersect2 As TypePoint
        Try
            Dim bX1In As Boolean
            Dim bX2In As Boolean
            Dim dTmpDate As Date
            Dim tZoneP1 As TypePoint
            Dim tZoneP2 As TypePoint
            Dim tP1 As TypePoint
            Dim tP2 As TypePoint

            ' Accepts the date bounds in either order.
            If dMinX > dMaxX Then
                dTmpDate = dMinX
                dMinX = dMaxX
                dMaxX = dTmpDate
            End If

            ' Normalises the rectangle to its min and max corners.
            tZoneP1.dX = Math.Min(fX1, fX2)
            tZoneP1.dY = Math.Min(fY1, fY2)
            tZoneP2.dX = Math.Max(fX1, fX2)
            tZoneP2.dY = Math.Max(fY1, fY2)

            With moSettings

                ' Any saved date outside the range makes the study outdated, even when the other
                ' end is inside.
                If .dX1 < dMinX Or .dX1 > dMaxX Or .dX2 < dMinX Or .dX2 > dMaxX Then
                    ' Data out of trendline range... 
                    IsOutdated = True
                    Exit Function
                End If

                ' Such studies are rejected before any date conversion.
                If .nCompression <= 0 Then
                    ' Old GR1 file.
                    IsOutdated = True
                    Exit Function
                End If

                ' Across timeframes, the saved dates are mapped in the provider's own timeframe;
                ' otherwise they are mapped in the timeframe the study was saved in.
                If .bShowAcrossTimeframes Then
                    tP1.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    tP1.dY = .fY1
                    tP2.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    tP2.dY = .fY2
                Else
                    tP1.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    tP1.dY = .fY1
                    tP2.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    tP2.dY = .fY2
                End If

                bX1In = PointInRect(tP1, tZoneP1, tZoneP2, True)
                bX2In = PointInRect(tP2, tZoneP1, tZoneP2, True)

                ' With both endpoints outside, the study is outdated only when it belongs to the
                ' provider's current timeframe; a study from another timeframe is kept.
                If Not (bX1In Or bX2In) Then
                    If (moSettings.nPeriod = oDP.Periodicity) And (moSettings.nCompression = oDP.Compression) Then
                        IsOutdated = True
                        Exit Function
                    Else
                        IsOutdated = False
                        Exit Function
                    End If
                End If

                ' Even with an endpoint inside, the segment must cross the rectangle; when it does
                ' not, the same timeframe rule decides.
                If Not IntersectLineRect(tP1, tP2, tZoneP1, tZoneP2, tIntersect1, tIntersect2) Then

                    If (moSettings.nPeriod = oDP.Periodicity) And (moSettings.nCompression = oDP.Compression) Then
                        IsOutdated = True
                        Exit Function
                    Else
                        IsOutdated = False
                        Exit Function
                    End If

                Else
                    ' Clips the study: the saved endpoints become the segment's intersection
                    ' points with the rectangle, converted back to dates with the same timeframe
                    ' choice as above. CInt rounds X to a whole bar.
                    If .bShowAcrossTimeframes Then
                        .dX1 = oDP.ConvertTBOToDate(CInt(tIntersect1.dX), oDP.Periodicity, oDP.Compression)
                        .fY1 = CSng(tIntersect1.dY)
                        .dX2 = oDP.ConvertTBOToDate(CInt(tIntersect2.dX), oDP.Periodicity, oDP.Compression)
                        .fY2 = CSng(tIntersect2.dY)
                    Else
                        .dX1 = oDP.ConvertTBOToDate(CInt(tIntersect1.dX), .nPeriod, .nCompression)
                        .fY1 = CSng(tIntersect1.dY)
                        .dX2 = oDP.ConvertTBOToDate(CInt(tIntersect2.dX), .nPeriod, .nCompression)
                        .fY2 = CSng(tIntersect2.dY)
                    End If
                End If

            End With
            IsOutdated = False
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Starts a drag or creates the study. It returns True and selects the study when the point
    ''' hits it; otherwise it deselects it.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim nSelect As enuSelect

            ' Saved before the null check so that later redraws use this window.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag left open without a MouseUp is finished first, so its XOR image is erased and
            ' its change is reported.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            ' The hit test runs before the creation below. For a study not yet placed it returns
            ' endpoint 2, so the first drag stretches the new study from the click point.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

            ' Only the left button starts a drag; other buttons only change the selection.
            If (nButton And DrasaDex.enuMouseButtons.enuLeftButton) <> 0 Then
                ' Snapshot for the change test in MouseUp.
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mnSelect = nSelect
                mbMouseIn = mnSelect <> enuSelect.enuSelectNone
                ' Anchor for the drag, in user units.
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)
                ' On the first click both endpoints start at the click point. This gives a
                ' zero-length study that Draw shows only as handles until the mouse moves.
                If Not mbRealLine Then
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If

            MouseDown = nSelect <> enuSelect.enuSelectNone
            Me.Selected = nSelect <> enuSelect.enuSelectNone
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Drags the selected part. Each call erases the previous XOR image, updates the endpoints and
    ''' draws the new image.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeStack As String = String.Empty
        Dim ufX As Single
        Dim ufY As Single
        Dim bPriceMagnet As Boolean
        Try
            ' Acts only during a left-button drag started in MouseDown.
            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            MouseMove = True
            ' Uses the same coordinates as the last draw, so the XOR pen removes it.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Price magnet snapping applies only when one endpoint is moved, not when the whole
            ' study is moved.
            bPriceMagnet = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2)
            moPCD.PointDevToUser(fX, fY, ufX, ufY, bPriceMagnet, mlScale)

            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = ufX
                    mfY1 = ufY
                Case enuSelect.enuSelectPoint2
                    mfX2 = ufX
                    mfY2 = ufY
                ' The whole study moves by the pointer's change since the last event. Example:
                ' with the anchor at bar 40 and the pointer now at 43, X1 = 10 and X2 = 20 become
                ' 13 and 23.
                Case enuSelect.enuSelectAll
                    mfX1 = mfX1 + (ufX - mfX)
                    mfY1 = mfY1 + (ufY - mfY)
                    mfX2 = mfX2 + (ufX - mfX)
                    mfY2 = mfY2 + (ufY - mfY)
            End Select

            ' New anchor, so the next move uses only the change since this one.
            mfX = ufX
            mfY = ufY

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Ends the drag: it erases the XOR image, snaps X to whole bars, redraws with the copy pen and
    ''' notifies the picture if anything moved.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' Still in XOR mode here, so this call erases the drag image.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Cleared before the next draw so that it uses the copy pen.
            mbMouseIn = False
            ' Endpoints snap to whole bars. Math.Round rounds halves to even, so 12.5 becomes 12
            ' and 13.5 becomes 14.
            mfX1 = CSng(Math.Round(mfX1))
            mfX2 = CSng(Math.Round(mfX2))

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mnSelect = enuSelect.enuSelectNone
            ' GraphChange is called only when a coordinate differs from the snapshot taken at
            ' button down, so a click without movement reports nothing.
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Then
                moPCD.GraphChange(Me)
            End If
            MouseUp = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Label made of a fixed prefix plus the provider's symbol, or only the prefix when there is no
    ''' provider.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Dim sName As String = "CDrawSettingsTironeLevels: "

                If Not moDP Is Nothing Then
                    sName = sName & moDP.Symbol
                End If

                Name = sName
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try

        End Get
    End Property

    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Selected = mbSelected
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try

        End Get
        Set(ByVal Value As Boolean)
            Dim bChanged As Boolean

            ' Handles are redrawn only when the state flips; setting the same value again does
            ' nothing.
            bChanged = mbSelected <> Value
            mbSelected = Value
            If bChanged Then
                DrawSelection()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies one property from the host or the settings form; unknown ids are ignored.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sNativeStack As String = String.Empty
        Dim bChanged As Boolean
        Try
            Select Case nPropId
                Case CDrawSettingsBase.enuGraphPropID.enuLineStyle
                    moSettings.lLineStyle = CInt(Value)
                Case CDrawSettingsBase.enuGraphPropID.enuLineWidth
                    moSettings.lLineWidth = CInt(Value)
                Case CDrawSettingsBase.enuGraphPropID.enuColor
                    moSettings.lColor = CInt(Value)
                Case CDrawSettingsBase.enuGraphPropID.enuX1
                    ' X values arrive as dates and need a provider to map them to bar offsets;
                    ' without one they are dropped.
                    If Not moDP Is Nothing Then
                        mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case CDrawSettingsBase.enuGraphPropID.enuX2
                    If Not moDP Is Nothing Then
                        mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                ' Y values set here are replaced by the middle level on the next Draw.
                Case CDrawSettingsBase.enuGraphPropID.enuY1
                    mfY1 = CSng(Value)
                Case CDrawSettingsBase.enuGraphPropID.enuY2
                    mfY2 = CSng(Value)
                Case CDrawSettingsBase.enuGraphPropID.enuTag
                    moSettings.lTag = CInt(Value)
                Case CDrawSettingsBase.enuGraphPropID.enuType
                    moSettings.GraphType = CType(Value, enuGraphType)
                Case CDrawSettingsBase.enuGraphPropID.enuChartZone
                    moSettings.nChartZone = CType(Value, enuPCDChartZone)
                Case CDrawSettingsBase.enuGraphPropID.enuPeriod
                    moSettings.nPeriod = CType(Value, enuPeriodicity)
                Case CDrawSettingsBase.enuGraphPropID.enuCompression
                    moSettings.nCompression = CShort(Value)
                Case CDrawSettingsBase.enuGraphPropID.enuExchange
                    moSettings.sTPExchange = CStr(Value)
                ' This is the only property that triggers GraphChange below.
                Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeFrames
                    moSettings.bShowAcrossTimeframes = CBool(Value)
                    bChanged = True
                Case Else
            End Select

            If bChanged And Not moPCD Is Nothing Then
                moPCD.GraphChange(Me)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Restores the study from a blob written by GetSettings.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        Dim sNativeStack As String = String.Empty
        Try
            moSettings.LoadFromBinary(oValue)

            ' Any nonzero byte marks a placed study.
            mbRealLine = (moSettings.nRealLine <> 0)
            ' Without a provider, the conversion to bar offsets waits for Initialize, which
            ' repeats the same date check.
            If mbRealLine And Not moDP Is Nothing Then
                If moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the host's tag in the settings, where GetTag and GetSettings read it.
    ''' </summary>
    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sNativeStack As String = String.Empty
        Try
            moSettings.lTag = CInt(oValue)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Always reports the Tirone levels type, whatever GraphType the settings hold.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As DrasaDex.enuGraphType
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Type = enuGraphType.enuGraphTypeTironeLevels
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Reports whether a point lies on one of the three level lines. Endpoint handles are ignored
    ''' (bBoxes is False) and no state changes. A study not yet placed always reports a hit, because
    ''' DoSelection returns endpoint 2 for it.
    ''' </summary>
    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim nSelect As enuSelect

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)

            Return nSelect <> enuSelect.enuSelectNone
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Shows the settings dialog modally and returns whether it changed anything; the form is
    ''' disposed once it closes.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim thisForm As frmTrendLineSet

            thisForm = New frmTrendLineSet
            thisForm.Initialize(Me, moPCD)
            thisForm.Text = TL("Tirone Levels Study Settings")
            thisForm.ShowDialog()
            DoSettings = thisForm.SettingsChanged
            thisForm.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Draws square handles at the endpoints in device pixels, saving and restoring line style,
    ''' line width and draw mode around them.
    ''' </summary>
    Private Sub DrawSelection()
        Dim fDevX1 As Single
        Dim fDevY1 As Single
        Dim fDevX2 As Single
        Dim fDevY2 As Single
        Dim nDrawMode As enuPCDDrawMode
        Dim nLineStyle As enuLineStyle
        Dim nLineWidth As Short

        ' Converted to device units because the boxes are sized in pixels.
        fDevX1 = moPCD.XUserToDev(mfX1, mlScale)
        fDevY1 = moPCD.YUserToDev(mfY1, mlScale)
        fDevX2 = moPCD.XUserToDev(mfX2, mlScale)
        fDevY2 = moPCD.YUserToDev(mfY2, mlScale)

        nDrawMode = moPCD.DrawMode
        nLineStyle = moPCD.LineStyle
        nLineWidth = moPCD.LineWidth
        ' Same pen rule as Draw: XOR during a drag, so the handles are erased together with the
        ' lines.
        moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
        moPCD.LineStyle = CType(0, enuLineStyle)
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor

        moPCD.DrawScale = 0
        ' The box runs from 3 pixels left and above the endpoint to 3 right and below, matching
        ' the 3-pixel handle test in DoSelection. Its color comes from HighLightColor applied to
        ' the background color.
        moPCD.Line(CType(enuLineFlags.B, Short), fDevX1 - 3, fDevY1 - 3, fDevX1 + 3, fDevY1 + 3, HighLightColor(moPCD.BackColor))
        ' When the settings hold the envelope graph type, only the first handle is drawn.
        If moSettings.GraphType <> enuGraphType.enuGraphTypeEnvelope Then
            moPCD.Line(CType(enuLineFlags.B, Short), fDevX2 - 3, fDevY2 - 3, fDevX2 + 3, fDevY2 + 3, HighLightColor(moPCD.BackColor))
        End If
        moPCD.LineStyle = nLineStyle
        moPCD.LineWidth = nLineWidth
        moPCD.DrawMode = nDrawMode
    End Sub

    ''' <summary>
    ''' Copies only the appearance and the across-timeframes flag from a defaults blob into
    ''' moSettings. A separate settings object is loaded, so position, tag and timeframe in
    ''' moSettings are not overwritten.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oTmpSettings As CDrawSettingsTironeLevels

        oTmpSettings = New CDrawSettingsTironeLevels
        oTmpSettings.LoadFromBinary(abySettings)

        With moSettings

            .lColor = oTmpSettings.lColor
            .lLineStyle = oTmpSettings.lLineStyle
            .lLineWidth = oTmpSettings.lLineWidth
            .bShowAcrossTimeframes = oTmpSettings.bShowAcrossTimeframes

        End With

    End Sub

    ''' <summary>
    ''' Hit test in device pixels. It returns endpoint 1 or 2 for a point within 3 pixels of a
    ''' handle on both axes, and the whole study for a point within 4 pixels of any of the three
    ''' level segments. It returns none for a point outside the chart zone or away from the study,
    ''' and bBoxes False skips the handle test.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        DoSelection = enuSelect.enuSelectNone
        Dim fDevX1 As Single, fDevY1 As Single, fDevX2 As Single, fDevY2 As Single
        Dim fDevYTop As Single, fDevYCenter As Single, fDevYLow As Single
        Dim fDevLeft As Single, fDevTop As Single, fDevRight As Single, fDevBottom As Single


        ' Before placement every click counts as endpoint 2, matching MouseDown's creation of a
        ' zero-length study.
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPoint2
            Exit Function
        End If

        fDevX1 = moPCD.XUserToDev(mfX1, mlScale)
        fDevY1 = moPCD.YUserToDev(mfY1, mlScale)
        fDevX2 = moPCD.XUserToDev(mfX2, mlScale)
        fDevY2 = moPCD.YUserToDev(mfY2, mlScale)

        ' Level heights come from the last Draw and are zero before any full draw.
        fDevYTop = moPCD.YUserToDev(mfYTop, mlScale)
        fDevYCenter = moPCD.YUserToDev(mfYCenter, mlScale)
        fDevYLow = moPCD.YUserToDev(mfYLow, mlScale)

        ' Defines chart zone extents.
        fDevLeft = fOri_X
        fDevTop = fOri_Y
        fDevRight = fOri_X + fWidth
        fDevBottom = fOri_Y + fHeight

        ' Points outside the chart zone never hit; Min and Max allow a negative width or height.
        If Not (x >= Math.Min(fDevLeft, fDevRight) And x <= Math.Max(fDevLeft, fDevRight) And (y >= Math.Min(fDevTop, fDevBottom) And y <= Math.Max(fDevTop, fDevBottom))) Then
            Exit Function
        End If

        ' Endpoint 1 is tested first, so it wins when the handles overlap. Example: with the
        ' handle at (100, 50), a click at (102, 53) is within 3 on both axes and selects endpoint
        ' 1.
        If bBoxes And Math.Abs(x - fDevX1) <= 3 And Math.Abs(y - fDevY1) <= 3 Then
            DoSelection = enuSelect.enuSelectPoint1
        ElseIf bBoxes And Math.Abs(x - fDevX2) <= 3 And Math.Abs(y - fDevY2) <= 3 Then
            DoSelection = enuSelect.enuSelectPoint2
        ElseIf PointOnSegment(x, y, fDevX1, fDevYTop, fDevX2, fDevYTop, 4) OrElse _
               PointOnSegment(x, y, fDevX1, fDevYCenter, fDevX2, fDevYCenter, 4) OrElse _
               PointOnSegment(x, y, fDevX1, fDevYLow, fDevX2, fDevYLow, 4) Then
            DoSelection = enuSelect.enuSelectAll
        End If

    End Function

    ''' <summary>
    ''' Finds the highest high and the lowest low of the bars spanned by mfX1 and mfX2. It returns
    ''' the top level a third of the range below the high, the middle level halfway, and the low
    ''' level a third above the low. Example: high 120 and low 90 give a range of 30, so the levels
    ''' are 110, 105 and 100.
    ''' </summary>
    Private Sub CalculateTironeLines(ByRef fY1 As Single, ByRef fY2 As Single, ByRef fY3 As Single)
        Dim fMinPrice As Single
        Dim fMaxPrice As Single
        Dim lStartRec As Integer
        Dim lEndRec As Integer
        Dim lRec As Integer
        Dim lFirstRec As Integer

        lFirstRec = moDP.FindRecordByTBO(CInt(mfX1))
        lEndRec = moDP.FindRecordByTBO(CInt(mfX2))
        ' Offsets outside the data are clamped to the first or last record. Draw has already
        ' ensured NumRec is at least 1, so NumRec - 1 is a valid index.
        If lFirstRec < 0 Then lFirstRec = 0
        If lEndRec < 0 Then lEndRec = 0
        If lFirstRec >= moDP.NumRec Then lFirstRec = moDP.NumRec - 1
        If lEndRec >= moDP.NumRec Then lEndRec = moDP.NumRec - 1

        ' When both ends land on the same bar the levels come from that bar alone.
        If lFirstRec = lEndRec Then
            fMaxPrice = moDP.High(lFirstRec)
            fMinPrice = moDP.Low(lFirstRec)
            fY1 = fMaxPrice - ((fMaxPrice - fMinPrice) / 3)
            fY2 = fMinPrice + ((fMaxPrice - fMinPrice) / 2)
            fY3 = fMinPrice + ((fMaxPrice - fMinPrice) / 3)
            Exit Sub
        End If

        ' The extremes are seeded from one bar inside the range, and the loop includes that bar
        ' again.
        fMaxPrice = moDP.High(lFirstRec)
        fMinPrice = moDP.Low(lFirstRec)
        ' The endpoints may be in either order; the loop always runs from the lower record to the
        ' higher.
        lStartRec = Math.Min(lFirstRec, lEndRec)
        lEndRec = Math.Max(lEndRec, lFirstRec)

        For lRec = lStartRec To lEndRec
            If fMaxPrice < moDP.High(lRec) Then
                fMaxPrice = moDP.High(lRec)
            End If
            If fMinPrice > moDP.Low(lRec) Then
                fMinPrice = moDP.Low(lRec)
            End If
        Next lRec

        fY1 = fMaxPrice - ((fMaxPrice - fMinPrice) / 3)
        fY2 = fMinPrice + ((fMaxPrice - fMinPrice) / 2)
        fY3 = fMinPrice + ((fMaxPrice - fMinPrice) / 3)

    End Sub


End Class
