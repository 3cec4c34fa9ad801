' Draws a user-placed vertical line on a chart and lets the user place, select and drag it with
' the mouse. The line keeps one anchor: a bar position (mfX1, in TBO units) and a price (mfY1).
' The anchor is turned into dates for persistence and back into TBO on load. The host calls
' Initialize or SetSettings first, then Draw and the mouse handlers. MouseDown captures the
' grabbed part, MouseMove redraws in XOR mode so each pair of Draw calls erases the old image and
' paints the new one, and MouseUp snaps the bar position and reports a change through GraphChange.
' Settings, style and position move through moSettings, which is serialised to and from a byte
' array.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

<ComClass("F4253329-E909-4F0D-BD9C-0A3D90FEAE0B", "159596B1-62C8-479B-A5C2-D69C3EC2EE9A")>
Public Class CDrawVLine
    Inherits CGraphBase

    ''' <summary>
    ''' Which part of the line the pointer grabbed: nothing, the square handle at the anchor point,
    ''' or the line body, which moves the whole line.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone
        enuSelectPoint1
        enuSelectAll
    End Enum

    ''' <summary>
    ''' Picture surface that does all drawing and converts coordinates between device and user
    ''' units. Every drawing or hit-test path exits early while it is Nothing.
    ''' </summary>
    Private moPCD As IOTPicture

    ''' <summary>
    ''' Part grabbed at MouseDown. MouseMove uses it to choose between absolute positioning and
    ''' relative dragging, and MouseUp resets it to None.
    ''' </summary>
    Private mnSelect As enuSelect
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the line has a position, either from a first click or from stored dates. While
    ''' False, DoSelection reports a handle hit anywhere, so the first click places the line.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True while a drag is in progress. It also switches Draw and DrawSelection to XOR pen, so
    ''' drawing the same image twice erases it.
    ''' </summary>
    Private mbMouseIn As Boolean

    ''' <summary>
    ''' Holds the persisted state (style, colour, period, tag, stored dates and prices). GetSettings
    ''' and SetSettings serialise it.
    ''' </summary>
    Private moSettings As New CDrawSettingsVLine

    Private mfX1 As Single  'Date in TBO
    Private mfY1 As Single

    ''' <summary>
    ''' Anchor position captured at MouseDown. MouseUp compares it with the final position to decide
    ''' whether to raise GraphChange.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfY1Orig As Single

    'Other vars (transient)...
    Private mfX As Single
    ''' <summary>
    ''' Last pointer position in user units. MouseMove uses it to compute drag deltas when the whole
    ''' line is moved.
    ''' </summary>
    Private mfY As Single
    ''' <summary>
    ''' Viewport from the last Draw or MouseDown, cached so that MouseMove and MouseUp can redraw
    ''' with the same geometry.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single

    ''' <summary>
    ''' Renders the line at mfX1, plus the selection box when selected, using the cached scale. It
    ''' saves and restores the surface draw mode around the drawing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sNativeInfo As String = String.Empty

        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            ' With no records there are no bars to place a TBO position on, so nothing is drawn.
            If moDP.NumRec = 0 Then Exit Sub

            Dim fRAY1 As Single
            Dim enDrawMode As enuPCDDrawMode
            Dim enLineStyle As enuLineStyle

            ' Caching the viewport here lets later mouse-driven redraws repeat exactly this call.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' The selection box is drawn before the line, in the same XOR or copy mode as the
            ' line, so during a drag it is erased and redrawn together with it.
            If mbSelected Then DrawSelection()

            enDrawMode = moPCD.DrawMode
            enLineStyle = moSettings.lLineStyle

            ' XOR pen during a drag makes the paired Draw calls in MouseMove cancel out on screen.
            ' Copy pen paints normally otherwise.
            moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)

            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = enLineStyle
            moPCD.LineWidth = moSettings.lLineWidth

            'altezza della freccia fissa
            fRAY1 = moPCD.YDevToUser(10, mlScale)
            ' The line is drawn at the anchor's X, with its vertical extent taken from 10 device
            ' units converted to user Y at the current scale.
            moPCD.Line(0, mfX1, 0, mfX1, fRAY1, moSettings.lColor)

            ' Draw scale is reset to 0 and the previous draw mode is restored so that later
            ' drawing by other objects on the shared surface is unaffected.
            moPCD.DrawScale = 0
            moPCD.DrawMode = enDrawMode

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub


    ''' <summary>
    ''' Maps a property id to the stored value. Trendline ids share the single anchor, because a
    ''' vertical line has one X and one price.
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
                    If Not moDP Is Nothing Then
                        ' Converts the bar position back to a calendar date using the stored
                        ' period and compression. Without a data provider the current time is
                        ' returned instead.
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                ' The second date returns the same anchor date as the first.
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    'non ancora abilitato
                    GetProperties = mfY1
                ' The second price mirrors the first price.
                Case enuTrendlineProp.enuLinePropPrice2
                    'non ancora abilitato
                    GetProperties = mfY1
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

                ' The code returns False for this id.
                Case 108
                    'Visible
                    GetProperties = False

                ' Unknown ids yield 0, not an error.
                Case Else
                    GetProperties = 0

            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Serialises the line for storage. It returns Nothing when IsEmpty holds.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sNativeInfo As String = String.Empty

        Try
            If IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If
            If Not moDP Is Nothing Then
                ' Dates are refreshed only while the provider's periodicity and compression still
                ' match the line's own. Converting TBO under another timeframe would give a
                ' different date, so the previously stored dates are kept in that case.
                If Not (moDP.Periodicity <> moSettings.nPeriod OrElse moDP.Compression <> moSettings.nCompression) Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    ' dX2 is set to the same date as dX1. This makes both stored dates non-zero,
                    ' which SetSettings and Initialize need before they restore the position.
                    moSettings.dX2 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY1
            End If

            ' The placed flag is persisted so that a reload knows whether the stored dates are
            ' meaningful.
            moSettings.nRealLine = mbRealLine
            GetSettings = moSettings.WriteToBinary()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Function GetTag() As Object
        Dim sNativeInfo As String = String.Empty

        Try
            GetTag = moSettings.lTag

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Binds the picture surface and the data provider. An unplaced line gets its default style and
    ''' adopts the provider's timeframe. A placed line recomputes its TBO position from the stored
    ''' date.
    ''' </summary>
    Public Overloads Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        Dim sNativeInfo As String = String.Empty
        Dim vDefaultSettings As Object

        Try
            moDP = oDP
            moPCD = oPicture

            If moDP Is Nothing Then Exit Sub

            If Not mbRealLine Then
                ' Stored defaults for this graph type supply only colour, style, width and the
                ' across-timeframes flag. Without them, the palette's graph-line colour is used.
                If moPCD.GetDefaultSettings(moSettings.GraphType, vDefaultSettings) Then
                    'settings di default
                    SetDefaultSettings(vDefaultSettings)
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If

                ' A new line takes the chart's current periodicity, compression and exchange, so
                ' its later date conversions match this chart.
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                ' A zero OLE date in either slot means no position was stored, so the line falls
                ' back to unplaced and the next click places it.
                If (moSettings.dX1 <> Date.FromOADate(0)) And (moSettings.dX2 <> Date.FromOADate(0)) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                Else
                    mbRealLine = False
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Empty when a provider is bound, the line is not selected, and the anchor sits at or before
    ''' TBO 0. With no provider bound, the line is never empty.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                IsEmpty = Not moDP Is Nothing And Not mbSelected And mfX1 <= 0

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Always reports False, so this line is not treated as out of date for any range.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            IsOutdated = False

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Starts a selection or a drag. It returns True, and marks the line selected, when the pointer
    ''' hits the handle or the body.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            Dim nSelect As enuSelect

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' If a drag is still open, for example because a mouse-up was missed, it is completed
            ' first. That erases the XOR image and commits the position before a new selection
            ' starts.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
            ' Only the left button starts a drag. Other buttons can still select through the
            ' return value below.
            If (nButton And enuMouseButtons.enuLeftButton) > 0 Then
                mfX1Orig = mfX1
                mfY1Orig = mfY1
                mnSelect = nSelect
                ' A miss leaves mbMouseIn False, so the following MouseMove and MouseUp calls do
                ' nothing.
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' First click on an unplaced line: DoSelection returned a handle hit, and the
                ' anchor is set at the click point in user units.
                If Not mbRealLine Then
                    mbRealLine = True
                    mfX1 = mfX
                    mfY1 = mfY
                End If
            End If
            MouseDown = (nSelect <> enuSelect.enuSelectNone)
            Selected = nSelect <> enuSelect.enuSelectNone

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Updates the anchor while dragging. The first Draw erases the old XOR image and the second
    ''' paints the new one at the updated position.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            Dim fx1 As Single
            Dim fy1 As Single
            Dim bPriceMagnet As Boolean

            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            MouseMove = True

            Me.Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' The price magnet is applied only when the handle is dragged. Dragging the whole body
            ' keeps pure relative motion.
            bPriceMagnet = (moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1))
            moPCD.PointDevToUser(fX, fY, fx1, fy1, bPriceMagnet, mlScale)

            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = fx1
                    mfY1 = fy1
                Case enuSelect.enuSelectAll
                    ' The body moves by the pointer delta. Example: mfX1=50, last pointer mfX=40,
                    ' new pointer 43 gives mfX1=53, then mfX becomes 43 for the next move.
                    mfX1 = mfX1 + fx1 - mfX
                    mfY1 = mfY1 + fy1 - mfY
            End Select
            mfX = fx1
            mfY = fy1

            Me.Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Ends a drag. It erases the XOR image, snaps the bar position, repaints with copy pen, and
    ''' notifies the surface if the anchor moved.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' This Draw runs while mbMouseIn is still True, so it uses XOR and removes the drag
            ' image. Clearing the flag afterwards makes the next Draw paint solidly.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False

            ' Snaps the line onto a whole bar index. Example: 52.6 becomes 53. Math.Round uses
            ' banker's rounding, so 52.5 becomes 52.
            mfX1 = Math.Round(mfX1)
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mnSelect = enuSelect.enuSelectNone

            ' The comparison is with the position captured at MouseDown, so a click without
            ' movement raises no GraphChange.
            If mfX1Orig <> mfX1 Or mfY1Orig <> mfY1 Then moPCD.GraphChange(Me)

            MouseUp = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Text is a fixed prefix followed by the provider's symbol when a provider is
                ' bound.
                Name = "CDrawVline: "
                If Not moDP Is Nothing Then
                    Name = Name & moDP.Symbol
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Setting the value redraws the selection box only when the state actually changes.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Selected = mbSelected

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Dim bNeedToUpdate As Boolean

            bNeedToUpdate = (mbSelected <> Value)

            mbSelected = Value

            If bNeedToUpdate Then DrawSelection()
        End Set
    End Property

    ''' <summary>
    ''' Writes a property by id. Values are late-bound conversions, allowed by Option Strict Off.
    ''' Ids that are not handled are ignored.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sNativeInfo As String = String.Empty

        Try
            Dim bChanged As Boolean

            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.lLineStyle = CInt(Value)
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.lLineWidth = CInt(Value)
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.lColor = CInt(Value)
                Case enuTrendlineProp.enuLinePropDate1
                    'set X 1
                    If Not moDP Is Nothing Then
                        ' The date is converted to a TBO position using the line's own stored
                        ' timeframe. Without a provider the call has no effect.
                        mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    'set X 2
                Case enuTrendlineProp.enuLinePropPrice1
                    'TBO Set Y 1
                    mfY1 = Value
                Case enuTrendlineProp.enuLinePropPrice2
                    'TBO Set Y 2
                    'not ye implemented
                Case enuTrendlineProp.enuLinePropTag
                    moSettings.lTag = CInt(Value)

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
                    ' Only this property sets bChanged, so it is the only one that makes this
                    ' method raise GraphChange.
                    moSettings.bShowAcrossTimeframes = Value
                    bChanged = True

                Case Else

            End Select

            If bChanged And Not moPCD Is Nothing Then moPCD.GraphChange(Me)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Restores state from bytes and recomputes the TBO position from the stored date. The position
    ''' is restored only when the line was placed, a provider is bound, and both stored dates are
    ''' non-zero.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        Dim sNativeInfo As String = String.Empty

        Try
            moSettings.LoadFromBinary(oValue)

            ' Unlike Initialize, this leaves mbRealLine as loaded even when the stored dates are
            ' zero.
            mbRealLine = moSettings.nRealLine

            If mbRealLine And Not moDP Is Nothing Then
                If (moSettings.dX1 <> Date.FromOADate(0)) And (moSettings.dX2 <> Date.FromOADate(0)) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sNativeInfo As String = String.Empty

        Try
            moSettings.lTag = CInt(oValue)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Constant type id used by the host to identify vertical lines.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Return enuGraphType.enuGraphTypeVLine

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Hit-test for deletion. Handle boxes are skipped, so only a hit on the line body, or any
    ''' point while the line is unplaced, counts.
    ''' </summary>
    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            Dim nSelect As enuSelect
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)

            Delete = nSelect <> enuSelect.enuSelectNone

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Shows the shared trendline settings dialog modally with a vertical-line title. It returns
    ''' whether the user changed anything and disposes the form afterwards.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            Dim oFrmSet As frmTrendLineSet
            oFrmSet = New frmTrendLineSet
            oFrmSet.Initialize(Me, moPCD)
            oFrmSet.Text = TL("Vertical Line Settings")
            oFrmSet.ShowDialog()
            DoSettings = oFrmSet.SettingsChanged
            oFrmSet.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Draws a box of 3 device units on each side of the anchor, in XOR or copy mode like the line.
    ''' It restores the draw mode, line style and width it changed.
    ''' </summary>
    Private Sub DrawSelection()
        Dim fXDev As Single
        Dim fYDev As Single
        Dim dm As enuPCDDrawMode
        Dim ls As enuLineStyle
        Dim lw As Short

        ' Converts the anchor to device units so the box keeps a fixed pixel size at any zoom.
        fXDev = moPCD.XUserToDev(mfX1, mlScale)
        fYDev = moPCD.YUserToDev(mfY1, mlScale)

        dm = moPCD.DrawMode
        ls = moPCD.LineStyle
        lw = moPCD.LineWidth

        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)

        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor

        ' Scale 0 is set so that the box coordinates below are taken as device units.
        moPCD.DrawScale = 0

        moPCD.Line(enuLineFlags.B, fXDev - 3, fYDev - 3, fXDev + 3, fYDev + 3, HighLightColor(moPCD.BackColor))
        moPCD.LineStyle = ls
        moPCD.LineWidth = lw
        moPCD.DrawMode = dm
    End Sub

    ''' <summary>
    ''' Copies only the style fields and the across-timeframes flag from the default settings.
    ''' Position, timeframe and tag of this line are left untouched.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oTempSet As CDrawSettingsVLine
        oTempSet = New CDrawSettingsVLine

        oTempSet.LoadFromBinary(abySettings)

        With moSettings
            .lColor = oTempSet.lColor
            .lLineStyle = oTempSet.lLineStyle
            .lLineWidth = oTempSet.lLineWidth
            .bShowAcrossTimeframes = oTempSet.bShowAcrossTimeframes
        End With
    End Sub

    ''' <summary>
    ''' Classifies a device-space point against the line. Points outside the viewport miss. A point
    ''' within 3 units of the anchor, when boxes are enabled, is a handle hit. Otherwise the body is
    ''' tested with PointOnLine.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        Dim fXBox1 As Single
        Dim fYBox1 As Single
        Dim fXMin As Single
        Dim fYMin As Single
        Dim fXMax As Single
        Dim fYMax As Single

        DoSelection = enuSelect.enuSelectNone

        ' An unplaced line reports a handle hit for any point, which is what lets the first click
        ' in MouseDown place it.
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPoint1
            Exit Function
        End If

        fXBox1 = moPCD.XUserToDev(mfX1, mlScale)
        fYBox1 = moPCD.YUserToDev(mfY1, mlScale)

        ' The viewport is tested with Min and Max on each axis, so a negative width or height
        ' still gives a valid range.
        fXMin = fOri_X
        fYMin = fOri_Y
        fXMax = fOri_X + fWidth
        fYMax = fOri_Y + fHeight

        'Controllo se il cursore cade nella zona della selezione...
        If x < Math.Min(fXMin, fXMax) Or x > Math.Max(fXMin, fXMax) Or y < Math.Min(fYMin, fYMax) Or y > Math.Max(fYMin, fYMax) Then Exit Function

        'Controllo se il punto 1 è zona di selezione....
        If bBoxes Then
            ' Example: anchor at device (100, 200) and pointer at (102, 197). Both offsets are at
            ' most 3, so the handle is hit.
            If Math.Abs(x - fXBox1) <= 3 And Math.Abs(y - fYBox1) <= 3 Then
                DoSelection = enuSelect.enuSelectPoint1
                Exit Function
            End If
        End If

        'Controllo se il cursore è all'interno della linea
        If PointOnLine(x, y, fXBox1, fYBox1, fXBox1, 10, 4) Then
            DoSelection = enuSelect.enuSelectAll
        End If
    End Function
End Class
