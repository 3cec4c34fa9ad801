' Draws and edits a pair of parallel chart line segments: a base segment between two points, and a
' copy of it shifted vertically by a distance, all in the chart's user coordinates. The hosting
' chart passes mouse events in device coordinates. MouseDown hit-tests through DoSelection and
' snapshots the geometry; MouseMove erases the old shape by redrawing it with an XOR pen, applies
' the drag and draws again; MouseUp ends the drag and raises GraphChange when anything moved.
' Positions persist through a settings object that stores X values as dates and converts them back
' against the current data provider, so Initialize or SetSettings must see a provider before the
' points can be restored. Most public members wrap their body in a filtered Catch that logs native
' exception details.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' The two GUIDs are the COM class and interface identifiers, so they must stay fixed for existing
''' COM clients to keep binding to this class.
''' </summary>
<ComClass("68A9E43B-7EDA-4362-A9ED-07F411A28B34", "43AFD6EB-347E-4D1A-8FA0-8B2FB11DB032")>
Public Class CDrawParallelLines
    Inherits CGraphBase


    ''' <summary>
    ''' Drawing surface and coordinate converter; Draw, the mouse handlers and Delete exit early
    ''' when it or the data provider is Nothing.
    ''' </summary>
    Private moPCD As IOTPicture
    ''' <summary>
    ''' Which part of the shape the current drag acts on; MouseUp resets it to enuSelectNone and the
    ''' Selected getter reads it.
    ''' </summary>
    Private mnSelect As enuSelect
    ''' <summary>
    ''' Whether selection boxes are shown; Draw repaints them while it is True.
    ''' </summary>
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the first left click places the line or loaded settings supply both dates; while
    ''' False, DoSelection treats any click as a grab of point 2, so the first drag stretches a new
    ''' line out from the click.
    ''' </summary>
    Private mbRealLine As Boolean
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Persisted settings; GetSettings copies the live geometry into it before serializing.
    ''' </summary>
    Private moSettings As New CDrawSettingsParallelLines
    ''' <summary>
    ''' Endpoint coordinates in chart user units: X as produced by ConvertDateToTBO, Y as price.
    ''' </summary>
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfY1 As Single
    Private mfY2 As Single
    ''' <summary>
    ''' Vertical offset of the second line in user units; zero means not yet set, and Draw then
    ''' substitutes a default.
    ''' </summary>
    Private mfDistance As Single
    Private mfSlope As Single
    ''' <summary>
    ''' Geometry snapshot taken on left MouseDown and compared in MouseUp to decide whether to raise
    ''' GraphChange.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    Private mfDistanceOrig As Single
    ''' <summary>
    ''' Last mouse position in user units, used as the reference point for drag deltas.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single
    ''' <summary>
    ''' Plot rectangle from the last Draw or MouseDown, cached so MouseMove and MouseUp can redraw
    ''' with the same bounds.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single

    ''' <summary>
    ''' Ignores nStartRec and nEndRec; draws the selection boxes when selected, then both lines with
    ''' the configured color, style and width.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim nDrawMode As enuPCDDrawMode
        Dim nLineStyle As enuLineStyle
        Const cstrProcName As String = "Draw"
        Dim sNativeExceptionInfo As String = String.Empty

        ' The Catch filter runs FilterNativeException before unwinding, so sNativeExceptionInfo
        ' holds native details for LogError; exceptions the filter rejects propagate to the
        ' caller.
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            If moDP.NumRec = 0 Then Exit Sub

            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Selection boxes are drawn before the degenerate-line check, so they still appear
            ' when both endpoints coincide, as right after the first click.
            If mbSelected Then
                DrawSelection()
            End If
            ' Both endpoints on the same spot means there is no line yet; returning here avoids
            ' drawing two zero-length segments.
            If mfX1 = mfX2 And mfY1 = mfY2 Then
                Exit Sub
            End If

            mfSlope = (mfY2 - mfY1) / (mfX2 - mfX1)

            nDrawMode = moPCD.DrawMode
            nLineStyle = CType(moSettings.lLineStyle, enuLineStyle)
            ' During a drag the XOR pen makes a second identical Draw erase the first, which
            ' MouseMove and MouseUp rely on; otherwise a normal copy pen paints the lines.
            moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
            ' Line coordinates are taken as user units under mlScale here; DrawScale goes back to
            ' 0 at the end, the device-unit mode that DrawSelection also uses.
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = nLineStyle
            moPCD.LineWidth = CShort(moSettings.lLineWidth)
            ' The default offset is the user-unit height of 50 device units at the current scale,
            ' so a fresh pair starts a fixed on-screen gap apart whatever the price range; the
            ' value is kept and later saved.
            If mfDistance = 0 Then
                mfDistance = moPCD.YDevToUser(50, mlScale) - moPCD.YDevToUser(0, mlScale)
            End If

            moPCD.Line(0, mfX1, mfY1, mfX2, mfY2, moSettings.lColor)
            ' The second line is the first shifted only in Y, so both share the same slope and X
            ' span.
            moPCD.Line(0, mfX1, mfY1 + mfDistance, mfX2, mfY2 + mfDistance, moSettings.lColor)

            ' Only the caller's draw mode is restored; style, width and color stay as set here.
            moPCD.DrawScale = 0
            moPCD.DrawMode = nDrawMode
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a property id to a value; ids not handled return 0.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Const cstrProcName As String = "GetProperties"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    GetProperties = moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth
                    GetProperties = moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor
                    GetProperties = moSettings.lColor
                ' The date comes from converting the stored X position with the saved period and
                ' compression; without a data provider the current time is returned instead.
                Case enuTrendlineProp.enuLinePropDate1
                    If Not (moDP Is Nothing) Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now()
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not (moDP Is Nothing) Then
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
                ' Id 108 is answered with False rather than falling through to 0.
                Case 108
                    GetProperties = False                  'Not used for Parallel Lines
                Case Else
                    GetProperties = 0
            End Select
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty line; otherwise refreshes moSettings from the live geometry and
    ''' serializes it.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Const cstrProcName As String = "GetSettings"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If IsEmpty Then
                GetSettings = Nothing
            Else
                If Not moDP Is Nothing Then
                    ' X dates are refreshed only when the provider's periodicity and compression
                    ' match those saved with the line, so a line viewed in another timeframe keeps
                    ' its saved dates.
                    If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then
                        moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                        moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                    moSettings.fY1 = mfY1
                    moSettings.fY2 = mfY2
                    moSettings.fDistance = mfDistance
                End If

                ' CByte(True) is 255 and CByte(False) is 0; SetSettings reads the byte back with
                ' CBool, where any nonzero byte is True.
                moSettings.nRealLine = CByte(mbRealLine)
                GetSettings = moSettings.WriteToBinary()
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides Function GetTag() As Object
        Const cstrProcName As String = "GetTag"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Binds the picture and data provider, then either seeds a new line's style from host defaults
    ''' or, for a line already loaded by SetSettings, converts its saved dates to X positions.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        Dim abySettings() As Byte
        Const cstrProcName As String = "Initialize"
        Dim sNativeExceptionInfo As String = String.Empty
        Dim oPropertyBag As Object
        Const cstrSetting As String = "Settings"

        Try
            moDP = oDP
            moPCD = oPicture

            If moDP Is Nothing Then Exit Sub
            ' New line: color, style, width and the across-timeframes flag come from the host's
            ' defaults for this graph type, or only the palette line color if there are none, and
            ' the current timeframe and exchange are recorded as the line's own.
            If Not mbRealLine Then
                If moPCD.GetDefaultSettings(moSettings.GraphType, oPropertyBag) Then
                    abySettings = CType(oPropertyBag, Byte())
                    SetDefaultSettings(abySettings)
                    oPropertyBag = abySettings
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                ' A zero OLE date on either end means the saved line has no valid points, so it is
                ' demoted to not placed and the next left click places it anew.
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                    mfDistance = moSettings.fDistance
                Else
                    mbRealLine = False
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Const cstrProcName As String = "IsEmpty"
            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' True only with a data provider bound, no selection, and either X at or below 0
                ' or both endpoints equal; without a provider this yields False. Example:
                ' unselected with X1 = 0 and X2 = 15 counts as empty.
                IsEmpty = (Not (moDP Is Nothing)) And Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2))
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Always reports False, whatever range or points are passed.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Const cstrProcName As String = "IsOutdated"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            IsOutdated = False
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns True and marks the object selected when the click hits it; only the left button
    ''' starts a drag.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim nSelect As enuSelect
        Const cstrProcName As String = "MouseDown"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag still in progress is finished through MouseUp first, so its XOR image is
            ' erased and any change is reported before the new hit test.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
            ' Bitmask test, so a left click combined with other buttons still counts.
            If nButton And enuMouseButtons.enuLeftButton Then
                ' Snapshot for MouseUp's change check.
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfDistanceOrig = mfDistance

                mnSelect = nSelect
                ' Only a hit starts a drag, which switches Draw and DrawSelection to the XOR pen.
                mbMouseIn = Not (mnSelect = enuSelect.enuSelectNone)

                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)
                ' First click on a new line: both endpoints go to the click point, and because
                ' DoSelection returned point 2, the drag that follows pulls point 2 away to form
                ' the line.
                If Not mbRealLine Then
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If

            ' Non-left clicks still select on a hit, without starting a drag.
            MouseDown = Not (nSelect = enuSelect.enuSelectNone)
            Selected = Not (nSelect = enuSelect.enuSelectNone)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only while a drag is active; otherwise nothing is drawn and the function
    ''' returns False.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Const cstrProcName As String = "MouseMove"
        Dim sNativeExceptionInfo As String = String.Empty
        Dim fX_User As Single
        Dim fY_User As Single

        Try
            If mbMouseIn And Not moPCD Is Nothing And Not moDP Is Nothing Then
                MouseMove = True

                ' Redrawing the current shape with the XOR pen erases it before the geometry
                ' changes.
                Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

                ' Price magnet snapping applies only when an endpoint is dragged, not when moving
                ' the whole shape or the offset.
                Dim bPriceMagnet As Boolean = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or _
                        mnSelect = enuSelect.enuSelectPoint2)
                moPCD.PointDevToUser(fX, fY, fX_User, fY_User, bPriceMagnet, mlScale)

                Select Case mnSelect
                    Case enuSelect.enuSelectPoint1
                        mfX1 = fX_User
                        mfY1 = fY_User
                    Case enuSelect.enuSelectPoint2
                        mfX2 = fX_User
                        mfY2 = fY_User
                    ' Only vertical motion changes the offset: with mfDistance 5, last Y 100 and
                    ' the pointer now at Y 102, the offset becomes 7.
                    Case enuSelect.enuSelectDistance
                        mfDistance = mfDistance + (fY_User - mfY)
                    ' The whole shape moves by the pointer delta: with last position (10, 100) and
                    ' the pointer at (12, 103), both endpoints shift by +2 in X and +3 in Y, and
                    ' the offset is unchanged.
                    Case enuSelect.enuSelectAll
                        mfX1 = mfX1 + (fX_User - mfX)
                        mfY1 = mfY1 + (fY_User - mfY)
                        mfX2 = mfX2 + (fX_User - mfX)
                        mfY2 = mfY2 + (fY_User - mfY)
                End Select

                ' The new position becomes the reference for the next delta.
                mfX = fX_User
                mfY = fY_User

                ' Draws the shape at its new place, still in XOR, so the next move can erase it.
                Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Ends a drag: erases the XOR image, snaps X to whole values, repaints normally and raises
    ''' GraphChange if the geometry differs from the MouseDown snapshot.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Const cstrProcName As String = "MouseUp"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' mbMouseIn is cleared between the two draws, so the erase uses XOR and the final
            ' paint uses the copy pen.
            mbMouseIn = False
            ' Math.Round rounds halves to even, so 12.6 becomes 13, 12.5 becomes 12 and 13.5
            ' becomes 14.
            mfX1 = Math.Round(mfX1)
            mfX2 = Math.Round(mfX2)

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Clearing the drag target makes the Selected getter report False and makes
            ' DrawSelection box the endpoints rather than the offset line.
            mnSelect = enuSelect.enuSelectNone

            ' The four end coordinates and the distance are compared, so any of them changing
            ' raises GraphChange.
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Or mfDistanceOrig <> mfDistance Then
                moPCD.GraphChange(Me)
            End If

            MouseUp = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Const cstrProcName As String = "Name"
            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' Type label, followed by the data provider's symbol when one is bound.
                Name = "CDrawParallelLines: "
                If Not moDP Is Nothing Then
                    Name = Name & moDP.Symbol
                End If
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter reports whether a drag target is set, not the mbSelected flag the setter writes,
    ''' so the two can differ after MouseUp.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Const cstrProcName As String = "Selected"
            Dim sNativeExceptionInfo As String = String.Empty

            Try
                Selected = (Not mnSelect = enuSelect.enuSelectNone)
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Dim bNeedDrawSelection As Boolean

            ' DrawSelection runs only when the flag changes, so assigning the same value again
            ' draws nothing.
            bNeedDrawSelection = (mbSelected <> Value)
            mbSelected = Value
            If bNeedDrawSelection Then
                DrawSelection()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Counterpart of GetProperties for the same ids; unknown ids are ignored.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim bGraphChange As Boolean
        Const cstrProcName As String = "SetProperties"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.lLineStyle = CInt(Value)
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.lLineWidth = CInt(Value)
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.lColor = CInt(Value)
                ' Date ids are converted to X positions with the line's saved period and
                ' compression, and they are dropped when no data provider is bound.
                Case enuTrendlineProp.enuLinePropDate1
                    If Not (moDP Is Nothing) Then
                        mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not (moDP Is Nothing) Then
                        mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    mfY1 = CSng(Value)
                Case enuTrendlineProp.enuLinePropPrice2
                    mfY2 = CSng(Value)
                Case enuTrendlineProp.enuLinePropTag
                    moSettings.lTag = CInt(Value)
                Case enuGraphProp.enuGraphType
                    moSettings.GraphType = CInt(Value)
                Case enuGraphProp.enuGraphPropChartZone
                    moSettings.nChartZone = CInt(Value)
                Case enuGraphProp.enuGraphPropDataPeriod
                    moSettings.nPeriod = CInt(Value)
                Case enuGraphProp.enuGraphPropDataCompression
                    moSettings.nCompression = CShort(Value)
                Case enuGraphProp.enuGraphTPExchange
                    moSettings.sTPExchange = CStr(Value)
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    moSettings.bShowAcrossTimeframes = CBool(Value)
                    ' Only this property raises GraphChange; other changes are not reported from
                    ' here.
                    bGraphChange = True
                Case Else
            End Select

            If bGraphChange And Not moPCD Is Nothing Then
                moPCD.GraphChange(Me)
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads serialized settings and, when they describe a placed line and a data provider is
    ''' bound, restores the points; otherwise Initialize does the conversion once a provider
    ''' arrives.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        Const cstrProcName As String = "SetSettings"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            moSettings.LoadFromBinary(oValue)

            mbRealLine = CBool(moSettings.nRealLine)
            If mbRealLine And Not moDP Is Nothing Then
                ' Unlike Initialize, zero dates here leave the current points and the placed flag
                ' untouched.
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                    mfDistance = moSettings.fDistance
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Overrides Sub SetTag(ByVal oValue As Object)
        Const cstrProcName As String = "SetTag"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            moSettings.lTag = CInt(oValue)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Const cstrProcName As String = "Type"
            Dim sNativeExceptionInfo As String = String.Empty

            Try
                Type = enuGraphType.enuGraphTypeParallelLines
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Const cstrProcName As String = "Delete"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            Delete = Not (DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) = enuSelect.enuSelectNone)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Shows the trend-line settings dialog modally for this object and returns whether it changed
    ''' anything; the form is disposed after it closes.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim frmT As frmTrendLineSet
        Const cstrProcName As String = "DoSettings"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            frmT = New frmTrendLineSet
            frmT.Initialize(Me, moPCD)
            frmT.Text = TL("Parallel Lines Settings")

            frmT.ShowDialog()
            DoSettings = frmT.SettingsChanged
            frmT.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Draws 7-by-7 device-unit boxes centred on the two endpoints, or on the ends of the offset
    ''' line while the offset is dragged, in a highlight color derived from the background.
    ''' </summary>
    Private Sub DrawSelection()
        Dim fX1 As Single
        Dim fX2 As Single
        Dim fY1 As Single
        Dim fY2 As Single
        Dim fDistance As Single
        Dim nDrawMode As enuPCDDrawMode
        Dim nLineStyle As enuLineStyle
        Dim lLineWidth As Short

        fX1 = moPCD.XUserToDev(mfX1, mlScale)
        fY1 = moPCD.YUserToDev(mfY1, mlScale)
        fX2 = moPCD.XUserToDev(mfX2, mlScale)
        fY2 = moPCD.YUserToDev(mfY2, mlScale)

        ' Converts the user-unit offset to a device offset by subtracting two converted points,
        ' which also carries the sign of the Y axis direction.
        fDistance = moPCD.YUserToDev(mfDistance, mlScale) - moPCD.YUserToDev(0, mlScale)

        nDrawMode = moPCD.DrawMode
        ' The caller's style and width are saved and restored, so the boxes' solid one-unit pen
        ' does not leak into later drawing.
        nLineStyle = moPCD.LineStyle
        lLineWidth = moPCD.LineWidth

        moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor

        ' Scale 0, so the box corners are taken as device units.
        moPCD.DrawScale = 0
        If mnSelect = enuSelect.enuSelectDistance Then
            moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 + fDistance - 3, fX1 + 3, fY1 + fDistance + 3, HighLightColor(moPCD.BackColor))
            moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 + fDistance - 3, fX2 + 3, fY2 + fDistance + 3, HighLightColor(moPCD.BackColor))
        Else
            moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, HighLightColor(moPCD.BackColor))
            moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, HighLightColor(moPCD.BackColor))
        End If

        moPCD.LineStyle = nLineStyle
        moPCD.LineWidth = lLineWidth
        moPCD.DrawMode = nDrawMode
    End Sub

    ''' <summary>
    ''' Copies only color, style, width and the across-timeframes flag from the default blob;
    ''' points, timeframe and tag are left alone.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oSet As CDrawSettingsParallelLines

        oSet = New CDrawSettingsParallelLines
        oSet.LoadFromBinary(abySettings)

        With moSettings
            .lColor = oSet.lColor
            .lLineStyle = oSet.lLineStyle
            .lLineWidth = oSet.lLineWidth
            .bShowAcrossTimeframes = oSet.bShowAcrossTimeframes
        End With
    End Sub

    ''' <summary>
    ''' Hit-tests a device-coordinate point against the shape in a fixed priority; with bBoxes False
    ''' the endpoint boxes are skipped and only the two segments count, as Delete uses.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        Dim fX1 As Single
        Dim fX2 As Single
        Dim fY1 As Single
        Dim fY2 As Single
        Dim fDistance As Single
        Dim fLeft As Single
        Dim fRight As Single
        Dim fTop As Single
        Dim fBottom As Single

        DoSelection = enuSelect.enuSelectNone

        ' Before a line is placed every click reports point 2 without any bounds check, so Delete
        ' also reports a hit then.
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPoint2
        Else
            fX1 = moPCD.XUserToDev(mfX1, mlScale)
            fY1 = moPCD.YUserToDev(mfY1, mlScale)
            fX2 = moPCD.XUserToDev(mfX2, mlScale)
            fY2 = moPCD.YUserToDev(mfY2, mlScale)

            fDistance = moPCD.YUserToDev(mfDistance, mlScale) - moPCD.YUserToDev(0, mlScale)
            fLeft = fOri_X
            fTop = fOri_Y
            fRight = fOri_X + fWidth
            fBottom = fOri_Y + fHeight

            ' Min and Max make the bounds test work whichever way the plot rectangle's width or
            ' height runs; a point outside it hits nothing.
            If x < Math.Min(fLeft, fRight) Or x > Math.Max(fLeft, fRight) Or _
                        y < Math.Min(fTop, fBottom) Or y > Math.Max(fTop, fBottom) Then
                Exit Function
            End If

            ' Endpoint boxes are tested first because the endpoints also lie on the segment; with
            ' the 3-unit tolerance, a click at (103, 52) grabs point 1 at (100, 50).
            If bBoxes And Math.Abs(x - fX1) <= 3 And Math.Abs(y - fY1) <= 3 Then
                DoSelection = enuSelect.enuSelectPoint1
            ElseIf bBoxes And Math.Abs(x - fX2) <= 3 And Math.Abs(y - fY2) <= 3 Then
                DoSelection = enuSelect.enuSelectPoint2
            ElseIf PointOnSegment(x, y, fX1, fY1 + fDistance, fX2, fY2 + fDistance, 4) Then
                DoSelection = enuSelect.enuSelectDistance
            ElseIf PointOnSegment(x, y, fX1, fY1, fX2, fY2, 4) Then
                DoSelection = enuSelect.enuSelectAll
            End If
        End If
    End Function

    ''' <summary>
    ''' Drag targets: none, either endpoint, the offset of the second line, or the whole shape.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectPoint1 = 1
        enuSelectPoint2 = 2
        enuSelectDistance = 3
        enuSelectAll = 4
    End Enum
End Class
