' Draws and edits a linear regression channel on a chart. The channel is a least-squares line
' fitted to closing prices between two bar positions, plus two parallel lines above and below it,
' offset by the largest distance of any bar's high or low from that line. The picture host drives
' it through the CGraphBase overrides: Initialize binds the picture and data provider, Draw
' renders, the mouse handlers create, move and resize the channel with XOR rubber-banding, and
' GetSettings/SetSettings and the property accessors save and exchange its state. Endpoints live
' in mfX1/mfX2 (TBO positions) and mfY1/mfY2 (prices), shared by drawing, hit testing and
' persistence, while moSettings holds style, timeframe and saved dates. Drawing and mouse handling
' do nothing until Initialize has supplied the picture and data provider.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

<ComClass("3AA186C0-ECD3-42B4-9B7C-56672F81976B", "0EAF7C09-0080-48C0-A0B1-036BEB26E54B")> _
Public Class CDrawRegressionChannel
    Inherits CGraphBase
#Region "Variables"
    ''' <summary>
    ''' Identifies which part of the channel a hit test found: nothing, the first end handle, the
    ''' second end handle, or the body, which is dragged as a whole.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectPoint1 = 1
        enuSelectPoint2 = 2
        enuSelectAll = 3
    End Enum
    ''' <summary>
    ''' Picture surface used for drawing, coordinate conversion and change notification; it is set
    ''' only by Initialize, and most members exit early while it is Nothing.
    ''' </summary>
    Private moPCD As IOTPicture
    ''' <summary>
    ''' Part being dragged, fixed at MouseDown and read by MouseMove to decide whether to move one
    ''' end or translate both.
    ''' </summary>
    Private mnSelect As enuSelect
    Private mbSelected As Boolean
    ''' <summary>
    ''' True once the channel has been placed by a first click or restored with valid saved dates;
    ''' while False, hit testing reports the second end so the first drag sizes a new channel.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True while a drag is in progress; drawing then uses the XOR pen so a second identical draw
    ''' erases the first.
    ''' </summary>
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Style, timeframe, tag and saved endpoint dates; this is the object written and read by
    ''' GetSettings/SetSettings.
    ''' </summary>
    Private moSettings As New CDrawSettingsRegressionChannel

    ''' <summary>
    ''' Endpoint X values are TBO positions as returned by ConvertDateToTBO, and MouseUp rounds them
    ''' to whole bars.
    ''' </summary>
    Private mfX1 As Single
    Private mfX2 As Single
    ''' <summary>
    ''' Endpoint Y values are prices; Draw replaces them with the fitted line values on every draw
    ''' that spans more than one record.
    ''' </summary>
    Private mfY1 As Single
    Private mfY2 As Single
    ''' <summary>
    ''' Channel offsets above and below the center line, kept from the last Draw so DoSelection can
    ''' hit test the outer lines.
    ''' </summary>
    Private mfDHigh As Single
    Private mfDLow As Single
    ''' <summary>
    ''' Endpoint snapshot taken at MouseDown; MouseUp compares against it to decide whether to
    ''' report a change.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    ''' <summary>
    ''' Last mouse position in user coordinates, the anchor from which MouseMove computes the
    ''' translation delta when the whole channel is dragged.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single

    ''' <summary>
    ''' Plot area geometry from the last Draw or MouseDown, reused by the mouse handlers for their
    ''' own redraws.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single
#End Region

    ''' <summary>
    ''' Renders the selection handles and the three channel lines in user coordinates, refitting the
    ''' regression each time. During a drag it draws with XOR, so calling it twice with the same
    ''' state erases what it drew.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, _
                              ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sSource As String = ""
        Dim fY1 As Single
        Dim fY2 As Single
        Dim fHighVal As Single
        Dim fLowVal As Single
        Dim nDrawMode As enuPCDDrawMode
        Dim nLineStyle As enuLineStyle

        Try
            ' Or does not short-circuit, but both operands are plain reference tests, so
            ' evaluating both is harmless.
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            If (moDP.NumRec = 0) Then Exit Sub

            ' Stored so MouseMove and MouseUp can redraw over exactly the same area.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Handles are drawn before the empty check, so a selected zero-length channel still
            ' shows its handles.
            If mbSelected Then
                Call DrawSelection()
            End If

            'Don't draw just do selection if empty
            If mfX1 = mfX2 And mfY1 = mfY2 Then
                Exit Sub
            End If

            ' The host's draw mode is saved here and restored at the end, so a copy-pen draw
            ' outside a drag leaves the picture's mode as it was.
            nDrawMode = moPCD.DrawMode
            nLineStyle = CType(moSettings.lLineStyle, enuLineStyle)
            ' XOR during a drag lets MouseMove erase the previous image by drawing it again before
            ' moving the endpoints.
            moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)

            ' A nonzero draw scale makes Line interpret the coordinates below as user units (TBO,
            ' price); it is reset to 0 afterwards for device-unit drawing elsewhere.
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = nLineStyle
            moPCD.LineWidth = CType(moSettings.lLineWidth, Short)
            ' Recomputes the channel from the data on every draw and overwrites mfY1/mfY2, so any
            ' Y set by dragging or SetProperties is replaced by the fitted value on the next draw,
            ' unless both ends map to one record.
            fY1 = mfY1
            fY2 = mfY2
            ' When both ends map to one record, the helper returns early, leaving the Y values as
            ' passed and the offsets at their zero defaults, so the three lines coincide.
            Call CalculateRegressionLines(fY1, fY2, fHighVal, fLowVal)
            mfY1 = fY1
            mfY2 = fY2
            mfDHigh = fHighVal
            mfDLow = fLowVal
            ' Center line first, then the lower and upper lines shifted by the fitted offsets; for
            ' example, with ends at 10 and 14 and an offset of 1, the outer lines run from 9 to 13
            ' and from 11 to 15.
            moPCD.Line(0, mfX1, fY1, mfX2, fY2, moSettings.lColor)
            moPCD.Line(0, mfX1, fY1 - fLowVal, mfX2, fY2 - fLowVal, moSettings.lColor)
            moPCD.Line(0, mfX1, fY1 + fHighVal, mfX2, fY2 + fHighVal, moSettings.lColor)
            ' Reset before restoring the draw mode, so later device-coordinate drawing on the
            ' picture is not scaled.
            moPCD.DrawScale = 0

            moPCD.DrawMode = nDrawMode
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a property by numeric id. Dates are converted back from TBO positions using the
    ''' channel's saved timeframe. The current time stands in when no data provider is bound, and
    ''' unknown ids yield 0.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sSource As String = ""

        Try

            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle 'GRAPH_LINESTYLE
                    GetProperties = moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth 'GRAPH_LINEWIDTH
                    GetProperties = moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor 'GRAPH_PALETTE
                    GetProperties = moSettings.lColor
                Case enuTrendlineProp.enuLinePropDate1 'GRAPH_X1
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropDate2 'GRAPH_X2
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropPrice1 'GRAPH_Y1
                    GetProperties = mfY1
                Case enuTrendlineProp.enuLinePropPrice2 'GRAPH_Y2
                    GetProperties = mfY2
                Case enuTrendlineProp.enuLinePropTag 'GRAPH_TAG
                    GetProperties = moSettings.lTag
                Case enuGraphProp.enuGraphType       'type of graph
                    Return moSettings.GraphType
                Case enuGraphProp.enuGraphPropChartZone       'chart zone
                    Return moSettings.nChartZone
                Case enuGraphProp.enuGraphPropDataPeriod       'daily, weekly, etc
                    Return moSettings.nPeriod
                Case enuGraphProp.enuGraphPropDataCompression       'number of Periodicity to skip
                    Return moSettings.nCompression
                Case enuGraphProp.enuGraphTPExchange        'exchange (for trade period points)
                    Return moSettings.sTPExchange
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    Return moSettings.bShowAcrossTimeframes
                ' Id 108 is answered with a constant False.
                Case 108 'GRAPH_CYCLIC
                    Return False
                Case Else
                    GetProperties = 0
            End Select
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    ''' <summary>
    ''' Serialises the channel for saving. It returns Nothing for an empty channel, so no blank line
    ''' is stored.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sSource As String = ""

        Try

            If IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If

            If Not moDP Is Nothing Then
                ' Dates are refreshed only when the chart shows the timeframe the channel was
                ' drawn in; otherwise converting the TBO positions would give wrong times, so the
                ' previously saved dates are kept.
                If moDP.Periodicity = moSettings.nPeriod AndAlso moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, CType(moSettings.nPeriod, enuPeriodicity), moSettings.nCompression)
                End If

                ' Y values are copied whenever a data provider exists, even if the dates were left
                ' unchanged.
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
            End If

            ' CByte(True) is 255, not 1; SetSettings tests for nonzero, so either value reads back
            ' as a real line.
            moSettings.nRealLine = CByte(mbRealLine)
            GetSettings = moSettings.WriteToBinary()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    Public Overrides Function GetTag() As Object
        Dim sSource As String = ""

        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    ''' <summary>
    ''' Binds the picture and data provider and prepares settings. A brand-new channel takes host
    ''' defaults and the chart's current timeframe. A restored one converts its saved dates to TBO
    ''' positions for this data provider.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        Dim sSource As String = ""
        Dim settings As Object = Nothing

        Try
            moDP = oDP
            moPCD = oPicture

            ' Without a data provider, neither defaults nor saved positions can be resolved, so
            ' the channel stays unplaced.
            If moDP Is Nothing Then Exit Sub

            If Not mbRealLine Then
                ' Host defaults supply only style fields through SetDefaultSettings; if the host
                ' has none, the palette's graph line color is used.
                If moPCD.GetDefaultSettings(moSettings.GraphType, settings) Then
                    Dim bySettings() As Byte = CType(settings, Byte())
                    SetDefaultSettings(bySettings)
                    settings = bySettings
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If
                ' A new channel records the chart's timeframe and exchange as its own, so later
                ' date conversions and IsOutdated compare against the timeframe it was drawn in.
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                'if this line was restored from saved workspace data, set it's X1/X2 coords
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                    ' SetSettings can run before Initialize, when no data provider exists yet, so
                    ' the saved dates are converted here instead.
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                Else
                    ' A saved channel missing either date cannot be positioned, so it is treated
                    ' as new and the next click places it.
                    mbRealLine = False
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try

    End Sub

    ''' <summary>
    ''' Reports whether the channel has no usable geometry. It is never empty without a data
    ''' provider and never empty while selected. Otherwise it is empty when either X is zero or
    ''' negative, or when both ends coincide.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sSource As String = ""

            Try

                IsEmpty = Not moDP Is Nothing And (Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2)))
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
                ' For a native exception, the log info goes in the extra info param
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Decides whether a saved channel falls outside a date range and price box. When it only
    ''' partly overlaps, it clips the saved endpoints to the box and keeps it. A False result with
    ''' rewritten moSettings dates and prices means the channel was trimmed, not discarded.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, _
                                         ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim sSource As String = ""
        Dim ptP1new, ptP2new As TypePoint

        Try
            Dim bIn1 As Boolean
            Dim bIn2 As Boolean
            Dim dTmp As Date
            Dim ptP1orig, ptP2orig As TypePoint
            Dim ptMin As TypePoint
            Dim ptMax As TypePoint

            ' The date range may be given in either order; swapping makes the containment tests
            ' below valid.
            If dMinX > dMaxX Then
                dTmp = dMinX
                dMinX = dMaxX
                dMaxX = dTmp
            End If

            ' The two given points may be any opposite corners; min and max normalise them into a
            ' rectangle in TBO and price units.
            ptMin.dX = Math.Min(fX1, fX2)
            ptMin.dY = Math.Min(fY1, fY2)

            ptMax.dX = Math.Max(fX1, fX2)
            ptMax.dY = Math.Max(fY1, fY2)

            With moSettings
                ' Any saved end outside the date range marks the channel outdated outright, before
                ' any geometric test.
                If .dX1 < dMinX Or .dX1 > dMaxX Or _
                    .dX2 < dMinX Or .dX2 > dMaxX Then
                    IsOutdated = True
                    Exit Function
                End If

                ' A zero or negative compression cannot be used to convert dates, so such a
                ' channel is discarded.
                If .nCompression <= 0 Then
                    IsOutdated = True
                    Exit Function
                End If

                ' Across timeframes, the saved dates are mapped with the chart's current
                ' timeframe; otherwise they use the timeframe the channel was drawn in.
                If .bShowAcrossTimeframes = True Then
                    ptP1orig.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    ptP1orig.dY = .fY1
                    ptP2orig.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    ptP2orig.dY = .fY2
                Else
                    ptP1orig.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    ptP1orig.dY = .fY1
                    ptP2orig.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    ptP2orig.dY = .fY2
                End If

                bIn1 = PointInRect(ptP1orig, ptMin, ptMax, True)
                bIn2 = PointInRect(ptP2orig, ptMin, ptMax, True)
                ' With both ends outside the box, a channel from another timeframe is kept,
                ' because positions computed in a foreign timeframe cannot be trusted for removal.
                ' A channel from this timeframe is reported outdated.
                If Not (bIn1 Or bIn2) Then
                    If Not (moSettings.nPeriod = oDP.Periodicity _
                            AndAlso moSettings.nCompression = oDP.Compression) Then
                        IsOutdated = False
                        Exit Function
                    Else
                        IsOutdated = True
                        Exit Function
                    End If
                End If
            End With

            ' note that we call inside the above to do a containment test 
            ' even if one of the ends is outside of the bounds.   This means we do need to be clever though
            ' in that we find the corners of the rect and the line and then intersect them to get a valid new start and end points

            If Not IntersectLineRect(ptP1orig, ptP2orig, ptMin, ptMax, ptP1new, ptP2new) Then
                ' shouldn't happen but if it doesn't we go with what the containment said
                If Not (moSettings.nPeriod = oDP.Periodicity _
                    AndAlso moSettings.nCompression = oDP.Compression) Then
                    IsOutdated = False
                    Exit Function
                Else
                    IsOutdated = True
                    Exit Function
                End If

            End If
            With moSettings
                If .bShowAcrossTimeframes = True Then
                    ' The clipped endpoints are written back as dates and prices, so the kept
                    ' channel is shortened to the part inside the box.
                    .dX1 = oDP.ConvertTBOToDate(CInt(ptP1new.dX), oDP.Periodicity, oDP.Compression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(ptP2new.dX), oDP.Periodicity, oDP.Compression)
                Else
                    .dX1 = oDP.ConvertTBOToDate(CInt(ptP1new.dX), .nPeriod, .nCompression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(ptP2new.dX), .nPeriod, .nCompression)
                End If
                .fY1 = CSng(ptP1new.dY)
                .fY2 = CSng(ptP2new.dY)
            End With

            ' Reaching here means the channel was clipped and kept; any exception caught below
            ' also leaves the default False.
            Return False
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    ''' <summary>
    ''' Starts a drag or the creation of a new channel. It returns and sets Selected according to
    ''' whether any part of the channel was hit.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, _
                              ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                              ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sSource As String = ""

        Try

            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight


            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag still marked active, for instance after a missed mouse-up, is finished first,
            ' so its XOR image is erased and any change reported.
            If mbMouseIn Then
                Call MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            ' Hit testing runs for every button, but only the left button starts a drag; other
            ' buttons just update the selection.
            Dim nSelect As enuSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
            If (nButton And enuMouseButtons.enuLeftButton) <> 0 Then

                ' The endpoint snapshot lets MouseUp tell a real edit from a click that moved
                ' nothing.
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mnSelect = nSelect
                mbMouseIn = mnSelect <> enuSelect.enuSelectNone

                'get UserCoords
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' The first left click places a zero-length channel at the click point; because
                ' DoSelection reported the second end, the following drag stretches it out.
                If Not mbRealLine Then
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If

            ' Setting Selected redraws the handles only when the state actually changes.
            MouseDown = nSelect <> enuSelect.enuSelectNone
            Selected = nSelect <> enuSelect.enuSelectNone
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    ''' <summary>
    ''' Updates the dragged part while a drag is active. It erases the old XOR image, moves the
    ''' endpoints, then draws the new image.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, _
                              ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                              ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sSource As String = ""

        Try
            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            MouseMove = True
            ' This first draw repeats the last XOR image and so erases it before the endpoints
            ' change.
            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Magnet snapping to prices applies only when dragging a single end; translating the
            ' whole channel keeps its shape.
            Dim bMagnet As Boolean = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2)
            Dim fusrx, fUSRY As Single

            moPCD.PointDevToUser(fX, fY, fusrx, fUSRY, bMagnet, mlScale)

            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = fusrx
                    mfY1 = fUSRY
                Case enuSelect.enuSelectPoint2
                    mfX2 = fusrx
                    mfY2 = fUSRY
                Case enuSelect.enuSelectAll
                    ' Translation adds the mouse movement since the last event to both ends; for
                    ' example, moving from (50, 100) to (52, 101) shifts both ends by 2 bars and 1
                    ' price unit.
                    mfX1 = mfX1 + (fusrx - mfX)
                    mfY1 = mfY1 + (fUSRY - mfY)
                    mfX2 = mfX2 + (fusrx - mfX)
                    mfY2 = mfY2 + (fUSRY - mfY)
            End Select

            'save current mouse coordinates
            mfX = fusrx
            mfY = fUSRY

            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    ''' <summary>
    ''' Ends a drag by erasing the XOR image, snapping X to whole bars and drawing the final
    ''' channel. The host is notified only if the endpoints changed.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, _
                            ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                            ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sSource As String = ""

        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' This draw still uses XOR because mbMouseIn is True, so it removes the last
            ' rubber-band image.
            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False

            'round X1 and X2 into TradeBars
            mfX1 = CSng(Math.Round(mfX1))
            ' Rounding snaps each end to a bar; for example, 41.6 becomes 42.
            mfX2 = CSng(Math.Round(mfX2))
            'Draw the line in its final dimensions
            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mnSelect = enuSelect.enuSelectNone

            ' The comparison uses the rounded values, so a drag that snaps back to the starting
            ' bars and prices reports no change.
            If (mfX1Orig <> mfX1) Or (mfX2Orig <> mfX2) _
                        Or (mfY1Orig <> mfY1) Or (mfY2Orig <> mfY2) Then
                moPCD.GraphChange(Me)
            End If
            MouseUp = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    ''' <summary>
    ''' The label combines a fixed class prefix with the symbol of the bound data provider, if any.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sSource As String = ""
            Dim sKey As String = ""

            Try
                sKey = "CDrawRegressionChannel: "

                If Not moDP Is Nothing Then sKey = sKey & moDP.Symbol
                Name = sKey
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
                ' For a native exception, the log info goes in the extra info param
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Selection state, whose setter toggles the handle marks.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sSource As String = ""

            Try
                ' Get reports the flag written by Set.
                Selected = mbSelected
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
                ' For a native exception, the log info goes in the extra info param
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' don't redraw selection if nothing changed
            Dim bChanged As Boolean = mbSelected <> Value
            ' The handle marks are drawn only on a change, which avoids drawing the same marks
            ' twice.
            mbSelected = Value
            If bChanged Then Call DrawSelection()
        End Set
    End Property

    ''' <summary>
    ''' Sets a property by numeric id. Date ids are converted to TBO positions using the channel's
    ''' saved timeframe and are ignored without a data provider. Unknown ids are ignored.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sSource As String = ""
        Dim bSettingsChanged As Boolean

        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle 'GRAPH_LINESTYLE
                    moSettings.lLineStyle = CInt(Value)
                Case enuTrendlineProp.enuLinePropWidth 'GRAPH_LINEWIDTH
                    moSettings.lLineWidth = CInt(Value)
                Case enuTrendlineProp.enuLinePropColor 'GRAPH_PALETTE
                    moSettings.lColor = CInt(Value)
                Case enuTrendlineProp.enuLinePropDate1 'GRAPH_X1
                    If Not moDP Is Nothing Then mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                Case enuTrendlineProp.enuLinePropDate2 'GRAPH_X2
                    If Not moDP Is Nothing Then mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                Case enuTrendlineProp.enuLinePropPrice1 'GRAPH_Y1
                    mfY1 = CSng(Value)
                Case enuTrendlineProp.enuLinePropPrice2 'GRAPH_Y2
                    mfY2 = CSng(Value)
                Case enuTrendlineProp.enuLinePropTag 'GRAPH_TAG
                    moSettings.lTag = CInt(Value)
                Case enuGraphProp.enuGraphType       'type of graph
                    moSettings.GraphType = CType(Value, enuGraphType)
                Case enuGraphProp.enuGraphPropChartZone       'chart zone
                    moSettings.nChartZone = CType(Value, enuPCDChartZone)
                Case enuGraphProp.enuGraphPropDataPeriod       'daily, weekly, etc
                    moSettings.nPeriod = CType(Value, enuPeriodicity)
                Case enuGraphProp.enuGraphPropDataCompression       'number of Periodicity to skip
                    moSettings.nCompression = CShort(Value)
                Case enuGraphProp.enuGraphTPExchange        'exchange (for trade period points)
                    moSettings.sTPExchange = CStr(Value)
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    ' Only this property notifies the host, because it changes how every date of
                    ' the channel maps onto the chart.
                    moSettings.bShowAcrossTimeframes = CBool(Value)
                    bSettingsChanged = True
                Case Else
            End Select

            If bSettingsChanged And Not moPCD Is Nothing Then
                moPCD.GraphChange(Me)
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads saved settings and, when a data provider is already bound and both dates are set,
    ''' positions the channel immediately; otherwise Initialize does it later.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        Dim sSource As String = ""

        Try
            moSettings.LoadFromBinary(oValue)
            ' Any nonzero stored flag counts as a real line, which covers the 255 written by
            ' GetSettings.
            mbRealLine = moSettings.nRealLine <> 0
            ' case 2291
            If mbRealLine And Not moDP Is Nothing And moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Sub

    ''' <summary>
    ''' The tag is stored as an integer, so a value that cannot convert raises an error that is
    ''' handled below.
    ''' </summary>
    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sSource As String = ""

        Try
            moSettings.lTag = CInt(oValue)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sSource As String = ""

            Try
                Type = enuGraphType.enuGraphTypeRegressionChannel
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
                ' For a native exception, the log info goes in the extra info param
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reports whether a point hits the channel's lines, without removing anything. Handles are
    ''' excluded, so a click near an end counts only if it also lies on a line.
    ''' </summary>
    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, _
            ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sSource As String = ""

        Try

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            Dim nSelect As enuSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
            Delete = (nSelect <> enuSelect.enuSelectNone)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

    ''' <summary>
    ''' Opens the shared trend line settings dialog modally for this channel, with a translated
    ''' title, and returns the dialog's changed flag.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sSource As String = ""
        Try
            Dim frm As New frmTrendLineSet
            frm.Initialize(Me, moPCD)
            frm.Text = TL("Regression Channel Study Settings")
            frm.ShowDialog()

            'always return SettingsChanged, because the settings have been potentially changed
            DoSettings = frm.SettingsChanged
            ' The dialog is disposed after its flag is read, since it is no longer needed.
            frm.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
            ' For a native exception, the log info goes in the extra info param
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try
    End Function

#Region "Helpers"
    ''' <summary>
    ''' Draws a 7 by 7 pixel box at each end in device coordinates, using the highlight of the
    ''' background color. It restores the line style, width and draw mode it changed.
    ''' </summary>
    Private Sub DrawSelection()
        ' --------------------------------------------------------
        ' Purpose: Draws the selection marks
        ' --------------------------------------------------------
        Dim fX1u As Single
        Dim fX2u As Single
        Dim fY1u As Single
        Dim fY2u As Single
        Dim nDrawMode As enuPCDDrawMode
        Dim nLineStyle As enuLineStyle
        Dim nLineWidth As Short

        fX1u = moPCD.XUserToDev(mfX1, mlScale)
        fY1u = moPCD.YUserToDev(mfY1, mlScale)
        fX2u = moPCD.XUserToDev(mfX2, mlScale)
        fY2u = moPCD.YUserToDev(mfY2, mlScale)

        nDrawMode = moPCD.DrawMode
        nLineStyle = moPCD.LineStyle
        nLineWidth = moPCD.LineWidth

        'Get requested Color
        moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)

        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        ' Scale 0 makes Line take device pixels, matching the converted handle positions.
        moPCD.DrawScale = 0

        moPCD.Line(enuLineFlags.B, fX1u - 3, fY1u - 3, fX1u + 3, _
                    fY1u + 3, HighLightColor(moPCD.BackColor))

        ' For the horizontal-line type, only one handle is drawn.
        If moSettings.GraphType <> enuGraphType.enuGraphTypeHLine Then
            moPCD.Line(enuLineFlags.B, fX2u - 3, fY2u - 3, fX2u + 3, _
                        fY2u + 3, HighLightColor(moPCD.BackColor))
        End If
        moPCD.LineStyle = nLineStyle
        moPCD.LineWidth = nLineWidth
        moPCD.DrawMode = nDrawMode
    End Sub

    ''' <summary>
    ''' Takes only the color, style, width and across-timeframes flag from a default settings blob,
    ''' leaving positions and timeframe to be set by the caller.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim objTemp As New CDrawSettingsRegressionChannel
        objTemp.LoadFromBinary(abySettings)
        With moSettings
            .lColor = objTemp.lColor
            .lLineStyle = objTemp.lLineStyle
            .lLineWidth = objTemp.lLineWidth
            .bShowAcrossTimeframes = objTemp.bShowAcrossTimeframes
        End With
    End Sub

    ''' <summary>
    ''' Classifies a device-space point against the channel. It returns None outside the plot area,
    ''' then checks the end handles, then any of the three lines. An unplaced channel always reports
    ''' the second end, so a new click starts sizing it.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, _
                                 ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, _
                                 Optional ByRef bBoxes As Boolean = True) As enuSelect
        ' --------------------------------------------------------
        ' Purpose: Decides if the object was selected and which part
        ' Inputs:  x
        '          y
        ' --------------------------------------------------------
        Dim nSelect As enuSelect = enuSelect.enuSelectNone
        Dim fx1u, fy1u, fx2u, fy2u As Single
        Dim fY1dev As Single
        Dim fY2dev As Single
        Dim fY3dev As Single
        Dim fY4dev As Single
        Dim fOriX As Single
        Dim fOriY As Single
        Dim fEndX As Single
        Dim fEndY As Single

        If Not mbRealLine Then
            nSelect = enuSelect.enuSelectPoint2
            Return nSelect
        End If

        fx1u = moPCD.XUserToDev(mfX1, mlScale)
        fy1u = moPCD.YUserToDev(mfY1, mlScale)
        fx2u = moPCD.XUserToDev(mfX2, mlScale)
        fy2u = moPCD.YUserToDev(mfY2, mlScale)
        ' The outer line positions come from the offsets saved by the last Draw, so hit testing
        ' matches what is on screen.
        fY3dev = moPCD.YUserToDev(mfDHigh + mfY1, mlScale)
        fY4dev = moPCD.YUserToDev(mfDHigh + mfY2, mlScale)
        fY1dev = moPCD.YUserToDev(mfY1 - mfDLow, mlScale)
        fY2dev = moPCD.YUserToDev(mfY2 - mfDLow, mlScale)

        fOriX = fOri_X
        fOriY = fOri_Y
        fEndX = fOri_X + fWidth
        fEndY = fOri_Y + fHeight

        ' Point inside Rectangle ?
        If Not ((x >= Math.Min(fOriX, fEndX)) And (x <= Math.Max(fOriX, fEndX)) _
                And (y >= Math.Min(fOriY, fEndY)) And (y <= Math.Max(fOriY, fEndY))) Then
            Return nSelect
        End If

        ' A handle is hit within 3 pixels on each axis, matching the drawn box; for example, a
        ' handle at (100, 50) catches a click at (102, 47). The first end wins if both ends
        ' overlap.
        If bBoxes And Math.Abs(x - fx1u) <= 3 And Math.Abs(y - fy1u) <= 3 Then
            nSelect = enuSelect.enuSelectPoint1
        ElseIf bBoxes And Math.Abs(x - fx2u) <= 3 And Math.Abs(y - fy2u) <= 3 Then
            nSelect = enuSelect.enuSelectPoint2
        ElseIf PointOnSegment(x, y, fx1u, fy1u, fx2u, fy2u, 4) _
                    OrElse PointOnSegment(x, y, fx1u, fY3dev, fx2u, fY4dev, 4) _
                    OrElse PointOnSegment(x, y, fx1u, fY1dev, fx2u, fY2dev, 4) Then
            nSelect = enuSelect.enuSelectAll
        End If
        Return nSelect
    End Function

    ''' <summary>
    ''' Fits a least-squares line to closing prices between the records at the two ends, numbering
    ''' them 1..n. It returns the fitted values at the first and last record and the channel offset,
    ''' which is the largest absolute distance of any high or low from the fitted line.
    ''' </summary>
    Private Sub CalculateRegressionLines(ByRef fY1 As Single, ByRef fY2 As Single, ByRef fHighVal As Single, ByRef fLowVal As Single)
        Dim lrecIdx As Integer
        Dim iX1, iX2 As Integer
        Dim Ay, By As Single
        Dim Ax2, Axy As Double
        Dim fAx2, fAxy As Single
        Dim Sx, Sy As Double
        Dim fAverage As Single
        Dim fRange As Single
        Dim iTemp As Integer

        ' Positions before the first record are clamped to 0; if both ends then share a record,
        ' nothing is fitted and the outputs are left unchanged.
        iX1 = moDP.FindRecordByTBO(CInt(mfX1))
        iX2 = moDP.FindRecordByTBO(CInt(mfX2))
        If iX1 < 0 Then iX1 = 0
        If iX2 < 0 Then iX2 = 0
        If iX1 = iX2 Then Exit Sub
        ' Positions past the data are clamped to the last record.
        If iX1 >= moDP.NumRec Then iX1 = moDP.NumRec - 1
        If iX2 >= moDP.NumRec Then iX2 = moDP.NumRec - 1
        ' Ends given right to left are put in order here; the outputs are swapped back at the end.
        Dim bSwapped As Boolean = iX1 > iX2
        If bSwapped Then
            iTemp = iX1
            iX1 = iX2
            iX2 = iTemp
        End If

        ' n counts both ends inclusively; the loop gathers the sums of x, close, x squared and
        ' close times x.
        iTemp = iX2 - iX1 + 1
        For lrecIdx = 1 To iTemp
            Dim currRec As Integer = iX1 + lrecIdx - 1
            Sx += lrecIdx
            Sy += moDP.Close(currRec)
            Ax2 += lrecIdx * lrecIdx
            Axy += moDP.Close(currRec) * lrecIdx
        Next

        ' Slope is (sum xy - sum x sum y / n) / (sum x² - (sum x)² / n), and intercept is (sum y -
        ' slope sum x) / n. For closes 10, 12 and 14, the sums are 6, 36, 14 and 76, giving a
        ' slope of 4 / 2 = 2 and an intercept of (36 - 12) / 3 = 8.
        fAxy = IIf(iTemp <> 0, Axy - Sx * Sy / iTemp, 0)
        fAx2 = IIf(iTemp <> 0, Ax2 - Sx * Sx / iTemp, 0)
        Ay = TIIf(fAx2 <> 0, fAxy / fAx2, 0)
        By = IIf(iTemp <> 0, (Sy - Ay * Sx) / iTemp, 0)

        ' The line is evaluated at x = 1 and x = n; in the example above, that gives 10 and 14.
        fY1 = 1 * Ay + By
        fY2 = iTemp * Ay + By
        fRange = iTemp - 1
        fAverage = 0
        ' The per-bar step along the fitted line is the slope again; in the example above, (14 -
        ' 10) / 2 = 2.
        If fRange <> 0 Then fAverage = (fY2 - fY1) / fRange

        Dim fCurr As Single
        Dim fMax As Single = 0

        lrecIdx = 0

        ' With highs 11, 13, 15 and lows 9, 11, 13 against line values 10, 12, 14, every distance
        ' is 1, so the offset is 1.
        For iTemp = iX1 To iX2
            lrecIdx = lrecIdx + 1
            fCurr = fY1 + fAverage * (lrecIdx - 1)
            If Math.Abs(moDP.High(iTemp) - fCurr) > fMax Then fMax = Math.Abs(moDP.High(iTemp) - fCurr)
            If Math.Abs(fCurr - moDP.Low(iTemp)) > fMax Then fMax = Math.Abs(fCurr - moDP.Low(iTemp))
        Next

        If bSwapped Then
            fCurr = fY1
            fY1 = fY2
            fY2 = fCurr
        End If

        ' The channel is symmetric: one maximum deviation serves as both the upper and the lower
        ' offset.
        fHighVal = fMax
        fLowVal = fMax
    End Sub

#End Region

End Class
