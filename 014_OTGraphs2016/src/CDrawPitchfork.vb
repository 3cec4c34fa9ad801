' Draws an interactive three-point pitchfork on a chart picture and keeps it in step with a data
' provider. A median line runs from point 1 through the midpoint of points 2 and 3, and two
' parallel lines run from points 2 and 3, all extended to one edge of the window. The first left
' click places point 1 and drags a provisional midpoint. After the first release the figure is in
' editing mode: points 2 and 3 are real, and the midpoint is derived from them. Draw calls
' CalculateLines and caches the edge values it produces, and DoSelection hit-tests against those
' cached values, so hit testing follows the most recent Draw. Settings store dates and prices.
' These are converted to X positions in SetSettings or Initialize, and back to dates in
' GetSettings.
Option Explicit On
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016


''' <summary>
''' Exposed to COM under the class and interface identifiers declared just below.
''' </summary>
<ComClass(CDrawPitchfork.ClassId, CDrawPitchfork.InterfaceId)> _
Public Class CDrawPitchfork
    Inherits DrasaDex.CGraphBase

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "073BD372-4A17-4B61-8BD9-E8BFBCF8CDC8"
    Public Const InterfaceId As String = "538FFDE1-4752-4404-B532-0579C09D0D29"
#End Region

    'Standard graph control variables
    Private moPCD As DrasaDex.IOTPicture
    ''' <summary>
    ''' Part of the figure that a click landed on. enuSelectNone is the first member, so it is the
    ''' zero value that DoSelection returns when nothing matches.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone
        enuSelectPoint1
        enuSelectPoint2
        enuSelectPoint3
        enuSelectPointMid
        enuSelectAll
    End Enum
    ''' <summary>
    ''' Part being dragged. It is set on a left-button MouseDown, read by MouseMove and reset to
    ''' None in MouseUp.
    ''' </summary>
    Private mnSelect As enuSelect
    ''' <summary>
    ''' Whether the handles are shown. Draw redraws them on every call while this is True.
    ''' </summary>
    Private mbSelected As Boolean
    ''' <summary>
    ''' True once point 1 exists, either from the first left click or from loaded settings. It is
    ''' persisted as nRealLine. While it is False, DoSelection reports every click as a midpoint
    ''' hit.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True while a drag is in progress. Draw and DrawSelection then use the XOR pen, so drawing
    ''' the same figure twice erases it.
    ''' </summary>
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' False until the first mouse release or a successful restore. It switches CalculateLines from
    ''' a provisional figure to one built from points 2 and 3. It also switches DrawSelection from
    ''' the midpoint handle to the point 2 and point 3 handles.
    ''' </summary>
    Private mbEditing As Boolean

    ''' <summary>
    ''' Persisted state: style, color, width, tag, period, compression, exchange, and the dates and
    ''' prices of the three points. The fields below are the live working copies.
    ''' </summary>
    Private moSettings As New CDrawSettingsPitchfork
    'Step values in TBOs can be real numbers if itemization occur
    'during calmer periods
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfX3 As Single
    ''' <summary>
    ''' Prices of points 1, 2 and 3, in user units.
    ''' </summary>
    Private mfY1 As Single
    Private mfY2 As Single
    Private mfY3 As Single
    ''' <summary>
    ''' In editing mode, CalculateLines overwrites this on each call with the average of points 2
    ''' and 3. Before that, it is the dragged point around which provisional points 2 and 3 are
    ''' placed.
    ''' </summary>
    Private mfMidX As Single
    Private mfMidY As Single
    ' wantable values for Line Intersection

    Private mfYH As Single
    ''' <summary>
    ''' With mfYH, holds the Y values of the two parallel lines at mfLastX. Draw copies them here
    ''' for DoSelection.
    ''' </summary>
    Private mfYL As Single
    'keep return values for blimp


    Private mfLastX As Single
    ''' <summary>
    ''' With mfLastX, holds the window-edge X that the lines reach and the median line's Y there.
    ''' Both are set by CalculateLines.
    ''' </summary>
    Private mfLastY As Single
    ''' <summary>
    ''' The *Orig fields are a snapshot of the points taken at MouseDown. MouseUp compares against
    ''' them to decide whether to report a change.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    Private mfX3Orig As Single
    Private mfY3Orig As Single
    ''' <summary>
    ''' Last pointer position in user units. A whole-figure drag shifts every point by the
    ''' difference from this position.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single
    ''' <summary>
    ''' Viewport from the last Draw or MouseDown. MouseMove, MouseUp and CalculateLines reuse it
    ''' because they are not given one.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single


    'PUBLIC COMMON METHODS
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sNSErrText As String = String.Empty

        Dim fYH As Single
        Dim fYL As Single
        Dim fY As Single
        Dim fXH As Single
        Dim fXL As Single
        Dim fX As Single

        Dim nDrawMode As DrasaDex.enuPCDDrawMode
        Dim nOldStyle As DrasaDex.enuLineStyle


        Try
            'Validate that everything is in place
            If moPCD Is Nothing Or moDP Is Nothing OrElse moDP.NumRec = 0 Then Exit Sub

            ' The viewport is stored before anything is drawn, so that CalculateLines and later
            ' mouse-driven redraws use the same window edges.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Handles are drawn together with the lines. Under the XOR pen, the erase call removes
            ' them as well.
            If mbSelected Then
                DrawSelection()
            End If

            If mbEditing Then
                ' For example, if point 2 and point 3 are both at (5, 10), the figure is
                ' degenerate and nothing is drawn. IsEmpty applies the same coincidence tests.
                If mfX1 = mfX2 And mfY1 = mfY2 Or _
                    mfX2 = mfX3 And mfY2 = mfY3 Or _
                    mfX1 = mfX3 And mfY1 = mfY3 Then
                    'tests for divide by zero cases
                    Exit Sub
                End If
            Else
                ' Right after the first click, point 1 and the midpoint are both the click point.
                ' Nothing is drawn until the midpoint is dragged away from it.
                If mfX1 = mfMidX And mfY1 = mfMidY Then Exit Sub
            End If

            ' The picture's draw mode is saved here and restored after the lines are drawn.
            nDrawMode = moPCD.DrawMode
            nOldStyle = moSettings.nStyle

            ' The XOR pen is used during a drag so that MouseMove's paired calls erase and then
            ' repaint. The copy pen is used otherwise, leaving a lasting image.
            moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.nColor

            moPCD.LineStyle = nOldStyle

            moPCD.LineWidth = moSettings.nWidth



            'Find intersection of lines and extend scaled beyond end points
            CalculateLines(fYH, fYL, fY, fXH, fXL, fX, nStartRec, nEndRec)
            ' The Y values at the window edge are cached for DoSelection's hit tests on the
            ' parallel lines.
            mfYH = fYH
            mfYL = fYL

            'Draws all lines to the end of the window
            moPCD.Line(0, mfX1, mfY1, fX, fY, moSettings.nColor)
            ' CalculateLines returns fXH and fXL both equal to mfLastX. So point 2 runs to
            ' (mfLastX, fYH) and point 3 to (mfLastX, fYL), while the line above runs from point 1
            ' to the midpoint of those two ends.
            moPCD.Line(0, mfX2, mfY2, fXH, fYH, moSettings.nColor)
            moPCD.Line(0, mfX3, mfY3, fXL, fYL, moSettings.nColor)
            ' This base segment between points 3 and 2 is also one of the segments DoSelection
            ' tests.
            moPCD.Line(0, mfX3, mfY3, mfX2, mfY2, moSettings.nColor)
            ' DrawScale is reset to 0. DrawSelection draws with this setting using coordinates it
            ' has already converted itself.
            moPCD.DrawScale = 0
            moPCD.DrawMode = nDrawMode

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Sub

    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sNSErrText As String = String.Empty

        Try
            ' Maps a property id to a live value. Date ids convert the X positions back to dates,
            ' or return Now when there is no data provider. An unknown id returns 0.
            Select Case nPropId
                Case DrasaDex.enuPitchforkProp.enuLinePropLinetyle : GetProperties = moSettings.nStyle
                Case DrasaDex.enuPitchforkProp.enuLinePropLineWidth : GetProperties = moSettings.nWidth
                Case DrasaDex.enuPitchforkProp.enuLinePropLineColor : GetProperties = moSettings.nColor
                Case DrasaDex.enuPitchforkProp.enuLinePropDate1 : If Not moDP Is Nothing Then GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression) Else GetProperties = Now
                Case DrasaDex.enuPitchforkProp.enuLinePropDate2 : If Not moDP Is Nothing Then GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression) Else GetProperties = Now
                Case DrasaDex.enuPitchforkProp.enuLinePropDate3 : If Not moDP Is Nothing Then GetProperties = ConvertTBOToDate(mfX3, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression) Else GetProperties = Now
                Case DrasaDex.enuPitchforkProp.enuLinePropPrice1 : GetProperties = mfY1
                Case DrasaDex.enuPitchforkProp.enuLinePropPrice2 : GetProperties = mfY2
                Case DrasaDex.enuPitchforkProp.enuLinePropPrice3 : GetProperties = mfY3
                Case DrasaDex.enuPitchforkProp.enuLinePropTag : GetProperties = moSettings.lTag
                Case DrasaDex.enuGraphProp.enuGraphType : GetProperties = moSettings.GraphType
                Case DrasaDex.enuGraphProp.enuGraphPropChartZone : GetProperties = moSettings.nChartZone
                Case DrasaDex.enuGraphProp.enuGraphPropDataPeriod : GetProperties = moSettings.nPeriod
                Case DrasaDex.enuGraphProp.enuGraphPropDataCompression : GetProperties = moSettings.nCompression
                Case DrasaDex.enuGraphProp.enuGraphTPExchange : GetProperties = moSettings.sTPExchange
                Case DrasaDex.enuGraphProp.enuGraphPropShowAcrossAllTimeframes : GetProperties = moSettings.bShowAcrossTimeframes
                Case Else : GetProperties = 0
            End Select

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function

    Public Overrides Function GetSettings() As Byte()
        Dim sNSErrText As String = String.Empty

        Try
            ' An empty figure serializes to Nothing.
            If Me.IsEmpty Then Return Nothing
            If Not moDP Is Nothing Then
                ' X positions only map back to dates when the provider shows the same period and
                ' compression the figure was saved with. Otherwise the stored dates are left
                ' unchanged.
                If moDP.Periodicity = moSettings.nPeriod AndAlso moDP.Compression = moSettings.nCompression Then
                    ' Need to convert points back to dates...
                    moSettings.dCenterX = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dHighX = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dLowX = ConvertTBOToDate(mfX3, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
                ' Prices are copied whenever a provider exists, whatever its period.
                moSettings.fCenterY = mfY1
                moSettings.fHighY = mfY2
                moSettings.fLowY = mfY3
            End If

            ' Persisting this flag lets SetSettings tell a placed figure from a new one.
            moSettings.nRealLine = mbRealLine

            Return moSettings.WriteToBinary()

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function

    Public Overrides Function GetTag() As Object
        Dim sNSErrText As String = String.Empty

        Try
            ' Returns the tag kept in settings. SetTag stores it as an Integer.
            GetTag = moSettings.lTag

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function

    Public Overrides Sub Initialize(ByVal oPicture As DrasaDex.IOTPicture, ByVal oGraphManager As DrasaDex.IOTGraphManager, ByVal oDP As DrasaDex.COTDPBase)
        Dim sNSErrText As String = String.Empty

        Dim objDefaultSettingsVar As Object

        Try
            ' The picture and provider are stored before the provider check, so they are kept even
            ' when the method exits early.
            moDP = oDP
            moPCD = oPicture

            ' Validate that everything is in place
            If moDP Is Nothing Then Exit Sub

            'Assume a virgin settings structure here
            If Not mbRealLine Then
                'Set the default settings
                If moPCD.GetDefaultSettings(moSettings.GraphType, objDefaultSettingsVar) Then
                    ' SetDefaultSettings copies only color, style, width and the
                    ' show-across-timeframes flag from the saved defaults.
                    SetDefaultSettings(CType(objDefaultSettingsVar, Byte()))
                    objDefaultSettingsVar = CType(objDefaultSettingsVar, Byte())
                Else
                    ' When no defaults are saved, the picture palette's graph-line color is used
                    ' instead.
                    moSettings.nColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If
                ' A new figure adopts the provider's period, compression and exchange. GetSettings
                ' and IsOutdated later compare against these values.
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                ' The figure was restored through SetSettings, possibly before a provider existed,
                ' in which case that conversion was skipped. Positions are recomputed here from
                ' the stored dates. A date equal to OLE date 0 counts as unset.
                If moSettings.dCenterX <> Date.FromOADate(0) And moSettings.dHighX <> Date.FromOADate(0) And moSettings.dLowX <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dCenterX, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dHighX, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX3 = ConvertDateToTBO(moSettings.dLowX, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fCenterY
                    mfY2 = moSettings.fHighY
                    mfY3 = moSettings.fLowY
                    ' Restored points 2 and 3 are real, so the midpoint is derived from them.
                    mbEditing = True
                Else
                    ' With any date unset, the figure is treated as new, and the next left click
                    ' starts placing it.
                    mbRealLine = False
                End If

            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Sub

    Public Overrides Function MouseDown(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNSErrText As String = String.Empty

        Dim nSelect As enuSelect

        Try
            ' The viewport is saved so that MouseMove and MouseUp redraw in the same window.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            'Validate that everything is in place
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' If a previous drag is still open, it is first closed through MouseUp, so its
            ' rounding and change notification still run.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            ' The hit test runs before mbRealLine can change. For a new figure it therefore
            ' returns PointMid, and the drag moves the midpoint.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
            ' Only the left button (tested as a bit mask) starts a drag. Other buttons only report
            ' the hit and update the selection.
            If nButton And DrasaDex.enuMouseButtons.enuLeftButton Then
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfX3Orig = mfX3
                mfY3Orig = mfY3
                mnSelect = nSelect
                ' A drag starts only when something was hit.
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)

                ' The pointer position in user units is the starting reference for whole-figure
                ' moves in MouseMove.
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)
                ' On the first click of a new figure, point 1 and the midpoint are both set to the
                ' click, so Draw skips the figure until the pointer moves.
                If Not mbRealLine Then
                    'Not realtime so we write starting coordinates to settings
                    mbRealLine = True
                    mfX1 = mfX
                    mfMidX = mfX 'to avoid divide by zero
                    mfMidY = mfY
                    mfY1 = mfY
                End If
                ' Until editing starts, every left click restarts the midpoint at the click point.
                If Not mbEditing Then
                    mfMidX = mfX
                    mfMidY = mfY
                End If
            End If
            ' The result reports a hit. The Selected setter redraws handles only if the selection
            ' state actually changes.
            MouseDown = (nSelect <> enuSelect.enuSelectNone)
            Me.Selected = (nSelect <> enuSelect.enuSelectNone)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function


    Public Overrides Function MouseMove(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNSErrText As String = String.Empty

        Dim bMagnet As Boolean
        Dim fDevX As Single
        Dim fDevY As Single


        Try
            ' Validate that everything is in place
            If Not mbMouseIn OrElse moPCD Is Nothing OrElse moDP Is Nothing Then Exit Function

            ' Returns True whenever a drag is active. The Draw just below uses the XOR pen to
            ' erase the figure at its old coordinates, and the Draw at the end paints it at the
            ' new ones.
            MouseMove = True
            'Redraw figure.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Price-magnet snapping applies only when dragging a single point, not the midpoint or
            ' the whole figure.
            bMagnet = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2 Or mnSelect = enuSelect.enuSelectPoint3)
            ' Converts the pointer position to user units, snapped or not, into fDevX and fDevY.
            moPCD.PointDevToUser(fX, fY, fDevX, fDevY, bMagnet, mlScale)

            Select Case mnSelect
            Case enuSelect.enuSelectPoint1
                mfX1 = fDevX
                mfY1 = fDevY
            Case enuSelect.enuSelectPoint2
                mfX2 = fDevX
                mfY2 = fDevY
            Case enuSelect.enuSelectPoint3
                mfX3 = fDevX
                mfY3 = fDevY
            Case enuSelect.enuSelectPointMid
                mfMidX = fDevX
                mfMidY = fDevY
            ' Each point moves by the pointer's movement since the last event. For example, mfX
            ' 100 and fDevX 103 add 3 to every X. The midpoint is not shifted because
            ' CalculateLines recomputes it from points 2 and 3.
            Case enuSelect.enuSelectAll
                mfX1 = mfX1 + (fDevX - mfX)
                mfY1 = mfY1 + (fDevY - mfY)
                mfX2 = mfX2 + (fDevX - mfX)
                mfY2 = mfY2 + (fDevY - mfY)
                mfX3 = mfX3 + (fDevX - mfX)
                mfY3 = mfY3 + (fDevY - mfY)
            End Select

            ' The new position becomes the reference for the next move.
            mfX = fDevX
            mfY = fDevY


            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function

    Public Overrides Function MouseUp(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNSErrText As String = String.Empty

        Try
            ' Validate that everything is in place
            If Not mbMouseIn OrElse moPCD Is Nothing OrElse moDP Is Nothing Then Exit Function

            'Erase graph
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            ' mbMouseIn is cleared only after the XOR erase. The next Draw then uses the copy pen
            ' and leaves a lasting image.
            mbMouseIn = False

            ' Math.Round rounds halves to even, so 12.5 becomes 12 and 13.5 becomes 14. Only the X
            ' values of points 1 and 2 are rounded here.
            mfX1 = System.Math.Round(mfX1)
            mfX2 = System.Math.Round(mfX2)

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mnSelect = enuSelect.enuSelectNone

            ' From this point, points 2 and 3 are real. On a new figure, this keeps the
            ' provisional points CalculateLines placed 20 device units above and below the
            ' midpoint.
            mbEditing = True

            ' GraphChange fires only when a coordinate differs from the MouseDown snapshot. A
            ' click with no movement, and no change from rounding, reports nothing.
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or _
                mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Or _
                mfX3Orig <> mfX3 Or mfY3Orig <> mfY3 Then
                moPCD.GraphChange(Me)
            End If
            MouseUp = True

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function


    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNSErrText As String = String.Empty

            Try
                ' The label gets the provider's symbol appended, or nothing when there is no
                ' provider.
                Name = "CDrawPitchfork: " & If(moDP Is Nothing, "", moDP.Symbol)

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
                ' Handle all graceful errors here
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
            End Try
        End Get
    End Property


    Public Overrides Property Selected() As Boolean
        Get
            Dim sNSErrText As String = String.Empty

            Try
                Selected = mbSelected

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
                ' Handle all graceful errors here
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Handles are redrawn only when the value actually changes. Outside a drag, this uses
            ' the copy pen.
            If mbSelected <> Value Then
                mbSelected = Value
                DrawSelection()
            Else
                mbSelected = Value
            End If
        End Set
    End Property

    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sNSErrText As String = String.Empty
        Dim bChanged As Boolean

        Try
            ' Date ids go through ConvertDateToTBO and are ignored without a provider. Price ids
            ' are stored directly as user-unit Y values.
            Select Case nPropId
            Case DrasaDex.enuPitchforkProp.enuLinePropLinetyle : moSettings.nStyle = Value
            Case DrasaDex.enuPitchforkProp.enuLinePropLineWidth : moSettings.nWidth = Value
            Case DrasaDex.enuPitchforkProp.enuLinePropLineColor : moSettings.nColor = Value
            Case DrasaDex.enuPitchforkProp.enuLinePropDate1 : If Not moDP Is Nothing Then mfX1 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
            Case DrasaDex.enuPitchforkProp.enuLinePropDate2 : If Not moDP Is Nothing Then mfX2 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
            Case DrasaDex.enuPitchforkProp.enuLinePropDate3 : If Not moDP Is Nothing Then mfX3 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
            Case DrasaDex.enuPitchforkProp.enuLinePropPrice1 : mfY1 = Value
            Case DrasaDex.enuPitchforkProp.enuLinePropPrice2 : mfY2 = Value
            Case DrasaDex.enuPitchforkProp.enuLinePropPrice3 : mfY3 = Value
            Case DrasaDex.enuPitchforkProp.enuLinePropTag : moSettings.lTag = Value
            Case DrasaDex.enuGraphProp.enuGraphType : moSettings.GraphType = CType(Value, DrasaDex.enuGraphType)
            Case DrasaDex.enuGraphProp.enuGraphPropChartZone : moSettings.nChartZone = CType(Value, DrasaDex.enuPCDChartZone)
            Case DrasaDex.enuGraphProp.enuGraphPropDataPeriod : moSettings.nPeriod = CType(Value, DrasaDex.enuPeriodicity)
            Case DrasaDex.enuGraphProp.enuGraphPropDataCompression : moSettings.nCompression = CType(Value, Short)
            Case DrasaDex.enuGraphProp.enuGraphTPExchange : moSettings.sTPExchange = CType(Value, String)
            ' Only this id marks the figure changed, and the picture is notified just below.
            Case DrasaDex.enuGraphProp.enuGraphPropShowAcrossAllTimeframes : moSettings.bShowAcrossTimeframes = Value : bChanged = True

            End Select

            If bChanged And Not moPCD Is Nothing Then moPCD.GraphChange(Me)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Sub

    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        Dim sNSErrText As String = String.Empty

        Try
            ' Loads every persisted field, including whether point 1 had been placed.
            moSettings.LoadFromBinary(oValue)
            mbRealLine = moSettings.nRealLine

            ' Positions are rebuilt only when a provider is already set. Otherwise Initialize
            ' performs the same conversion later.
            If mbRealLine And Not moDP Is Nothing Then
                If moSettings.dCenterX <> Date.FromOADate(0) And moSettings.dHighX <> Date.FromOADate(0) And moSettings.dLowX <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dCenterX, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dHighX, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX3 = ConvertDateToTBO(moSettings.dLowX, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fCenterY
                    mfY2 = moSettings.fHighY
                    mfY3 = moSettings.fLowY
                    ' Restored points 2 and 3 are treated as real, so CalculateLines derives the
                    ' midpoint from them.
                    mbEditing = True
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Sub

    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sNSErrText As String = String.Empty

        Try
            moSettings.lTag = CType(oValue, Integer)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Type() As DrasaDex.enuGraphType
        Get
            Dim sNSErrText As String = String.Empty

            Try
                ' Always reports the pitchfork graph type, whatever the stored GraphType setting.
                Type = enuGraphType.enuGraphTypePitchfork

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
                ' Handle all graceful errors here
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
            End Try
        End Get
    End Property

    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNSErrText As String = String.Empty

        Try
            ' Validate that everything is in place
            If moPCD Is Nothing OrElse moDP Is Nothing Then Exit Function

            ' With bBoxes False, handles are ignored. The result is True only when one of the four
            ' line segments lies under the point.
            Delete = (DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, bBoxes:=False) <> enuSelect.enuSelectNone)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function

    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sNSErrText As String = String.Empty

        Dim fset As OTGraphs2016.frmTrendLineSet

        Try
            ' Opens the settings dialog modally. The result is whether the dialog reports changed
            ' settings, and the form is disposed afterwards.
            fset = New OTGraphs2016.frmTrendLineSet
            fset.Initialize(Me, moPCD)
            fset.Text = TL("Andrew's Pitchfork Study Settings")
            fset.ShowDialog()
            DoSettings = fset.SettingsChanged
            fset.Dispose()

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function

    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNSErrText As String = String.Empty

            Try
                'If critical part of struct is empty and not selected, then object should eliminate itself
                IsEmpty = (Not moDP Is Nothing And Not mbSelected) And ((mfX1 <= 0 Or mfX2 <= 0 Or mfX3 < 0) Or _
                    (mfX1 = mfX2 And mfY1 = mfY2) Or _
                    (mfX2 = mfX3 And mfY2 = mfY3) Or _
                    (mfX1 = mfX3 And mfY1 = mfY3))

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
                ' Handle all graceful errors here
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Decides from the stored dates and prices whether the figure still fits a date range and a
    ''' user-unit rectangle. It may rewrite the stored points 2 and 3 to where their connecting
    ''' segment crosses the rectangle.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim sNSErrText As String = String.Empty

        Dim bC As Boolean
        Dim bH As Boolean
        Dim bL As Boolean

        Dim dTemp As Date
        Dim tptC As TypePoint
        Dim tptH As TypePoint
        Dim tptL As TypePoint
        Dim tptCLIP1 As TypePoint
        Dim tptCLIP2 As TypePoint
        Dim tptRectMin As TypePoint
        Dim tptRectMax As TypePoint

        Try
            ' Make sure that dMinX is smaller than dMaxX
            If dMinX > dMaxX Then
                ' For example, if dMinX is later than dMaxX, the two are swapped, so callers may
                ' pass the bounds in either order.
                dTemp = dMinX
                dMinX = dMaxX
                dMaxX = dTemp
            End If

            ' Corners are normalized so that fX1/fX2 and fY1/fY2 may be given in either order.
            tptRectMin.dX = Math.Min(fX1, fX2)
            tptRectMin.dY = Math.Min(fY1, fY2)
            tptRectMax.dX = Math.Max(fX1, fX2)
            tptRectMax.dY = Math.Max(fY1, fY2)

            ' Works on the settings rather than the live fields, so it reflects whatever was last
            ' loaded or saved.
            With moSettings
                ' If the start of the trendline is not even visible anymore, return TRUE
                If .dCenterX < dMinX Or _
                    .dCenterX > dMaxX Or _
                    .dHighX < dMinX Or _
                    .dHighX > dMaxX Or _
                    .dLowX < dMinX Or _
                    .dLowX > dMaxX Then
                    IsOutdated = True
                    Exit Function
                End If
                ' A compression of zero or less marks the figure outdated before any conversion is
                ' attempted.
                If .nCompression <= 0 Then
                    IsOutdated = True
                    Exit Function
                End If
                ' When shown across timeframes, dates convert with the provider's own period and
                ' compression. Otherwise they convert with the stored ones.
                If .bShowAcrossTimeframes Then
                    tptC.dX = oDP.ConvertDateToTBO(.dCenterX, oDP.Periodicity, oDP.Compression)
                    tptC.dY = .fCenterY
                    tptH.dX = oDP.ConvertDateToTBO(.dHighX, oDP.Periodicity, oDP.Compression)
                    tptH.dY = .fHighY
                    tptL.dX = oDP.ConvertDateToTBO(.dLowX, oDP.Periodicity, oDP.Compression)
                    tptL.dY = .fLowY
                Else
                    tptC.dX = oDP.ConvertDateToTBO(.dCenterX, .nPeriod, .nCompression)
                    tptC.dY = .fCenterY
                    tptH.dX = oDP.ConvertDateToTBO(.dHighX, .nPeriod, .nCompression)
                    tptH.dY = .fHighY
                    tptL.dX = oDP.ConvertDateToTBO(.dLowX, .nPeriod, .nCompression)
                    tptL.dY = .fLowY
                End If

                ' The True argument is passed to each point-in-rectangle test. If any of the three
                ' points tests inside, the figure is kept.
                bC = PointInRect(tptC, tptRectMin, tptRectMax, True)
                bH = PointInRect(tptH, tptRectMin, tptRectMax, True)
                bL = PointInRect(tptL, tptRectMin, tptRectMax, True)
                If bC Or bH Or bL Then
                    ' If any point is visible - trendline is fine!!!
                    IsOutdated = False
                    Exit Function
                End If


            End With

            ' None of the points is inside, so the segment from point 2 to point 3 is clipped to
            ' the rectangle. The clip ends come back in tptCLIP1 and tptCLIP2.
            If Not IntersectLineRect(tptH, tptL, tptRectMin, tptRectMax, tptCLIP1, tptCLIP2) Then
                ' If the line does not go through the box anywhere - it must be outdated
                If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                    IsOutdated = False
                    Exit Function
                End If
                IsOutdated = True
                Exit Function
            End If
            With moSettings
                If moSettings.bShowAcrossTimeframes Then
                    ' Stored points 2 and 3 become the clip ends. CInt rounds their X to the
                    ' nearest integer, halves to even, before converting to a date.
                    .dHighX = oDP.ConvertTBOToDate(CInt(tptCLIP1.dX), oDP.Periodicity, oDP.Compression)
                    .dLowX = oDP.ConvertTBOToDate(CInt(tptCLIP2.dX), oDP.Periodicity, oDP.Compression)
                Else
                    .dHighX = oDP.ConvertTBOToDate(CInt(tptCLIP1.dX), .nPeriod, .nCompression)
                    .dLowX = oDP.ConvertTBOToDate(CInt(tptCLIP2.dX), .nPeriod, .nCompression)
                End If

                ' The prices of points 2 and 3 take the clip ends' Y values.
                .fHighY = CSng(tptCLIP1.dY)
                .fLowY = CSng(tptCLIP2.dY)
            End With

            IsOutdated = False

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNSErrText)
            ' Handle all graceful errors here
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNSErrText, False)
        End Try
    End Function

    'PRIVATE METHODS
    Private Sub DrawSelection()
        Dim fX1 As Single
        Dim fX2 As Single
        Dim fY1 As Single
        Dim fY2 As Single
        Dim fX As Single
        Dim fY As Single
        Dim fX3 As Single
        Dim fY3 As Single
        Dim nDrawMode As DrasaDex.enuPCDDrawMode
        Dim nOldStyle As DrasaDex.enuLineStyle
        Dim nOldWidth As Short

        ' Handles are positioned in device units, so they keep a fixed pixel size at any scale.
        fX1 = moPCD.XUserToDev(mfX1, mlScale)
        fY1 = moPCD.YUserToDev(mfY1, mlScale)
        fX2 = moPCD.XUserToDev(mfX2, mlScale)
        fY2 = moPCD.YUserToDev(mfY2, mlScale)
        fX3 = moPCD.XUserToDev(mfX3, mlScale)
        fY3 = moPCD.YUserToDev(mfY3, mlScale)

        fX = moPCD.XUserToDev(mfMidX, mlScale)
        fY = moPCD.YUserToDev(mfMidY, mlScale)

        ' The draw mode, line style and line width are saved and restored after the handles are
        ' drawn.
        nDrawMode = moPCD.DrawMode
        nOldStyle = moPCD.LineStyle
        nOldWidth = moPCD.LineWidth
        ' Same pen rule as Draw, so that a drag's erase call also removes the handles.
        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = 0
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.nColor
        ' DrawScale 0 is used because the coordinates above are already in device units.
        moPCD.DrawScale = 0

        'draw boxes at the endpoints
        moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, HighLightColor(moPCD.BackColor))
        ' Each handle spans 3 device units either side of its point, matching the 3-unit tolerance
        ' DoSelection uses for handle hits.
        If Not mbEditing Then
            'only draw center point if user has not yet defined line -- ie. not in edit mode
            moPCD.Line(enuLineFlags.B, fX - 3, fY - 3, fX + 3, fY + 3, HighLightColor(moPCD.BackColor))
        Else
            moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, HighLightColor(moPCD.BackColor))
            moPCD.Line(enuLineFlags.B, fX3 - 3, fY3 - 3, fX3 + 3, fY3 + 3, HighLightColor(moPCD.BackColor))
        End If
        moPCD.LineStyle = nOldStyle
        moPCD.LineWidth = nOldWidth
        moPCD.DrawMode = nDrawMode
    End Sub

    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim tmpSettings As CDrawSettingsPitchfork

        ' Defaults are parsed into a scratch object. Only appearance and the timeframe flag are
        ' copied, so positions, period and tag stay untouched.
        tmpSettings = New CDrawSettingsPitchfork
        tmpSettings.LoadFromBinary(abySettings)

        With moSettings
            .nColor = tmpSettings.nColor
            .nStyle = tmpSettings.nStyle
            .nWidth = tmpSettings.nWidth
            .bShowAcrossTimeframes = tmpSettings.bShowAcrossTimeframes
        End With
    End Sub

    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        'bBoxes tells routine to check the "editing boxes" as well as all lines


        Dim fX1 As Single
        Dim fX2 As Single
        Dim fY1 As Single
        Dim fY2 As Single

        Dim fX3 As Single
        Dim fY3 As Single

        Dim fX As Single
        Dim fY As Single
        Dim fX0 As Single
        Dim fY0 As Single
        Dim fX4 As Single
        Dim fY4 As Single
        Dim fYH As Single
        Dim fXL As Single
        Dim fYL As Single
        Dim fYL2H As Single

        ' A new figure reports a midpoint hit anywhere, so the first drag moves the provisional
        ' midpoint.
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPointMid
        Else
            ' Hit testing happens in device units, where the tolerances below are fixed pixel
            ' distances.
            fX1 = moPCD.XUserToDev(mfX1, mlScale)
            fY1 = moPCD.YUserToDev(mfY1, mlScale)
            fX2 = moPCD.XUserToDev(mfX2, mlScale)
            fY2 = moPCD.YUserToDev(mfY2, mlScale)

            fX3 = moPCD.XUserToDev(mfX3, mlScale)
            fY3 = moPCD.YUserToDev(mfY3, mlScale)

            fX = moPCD.XUserToDev(mfMidX, mlScale)
            fY = moPCD.YUserToDev(mfMidY, mlScale)

            ' These use the edge values cached by the last Draw and CalculateLines. A figure not
            ' yet drawn tests against stale or zero values.
            fYH = moPCD.YUserToDev(mfYH, mlScale)
            fYL = moPCD.YUserToDev(mfYL, mlScale)
            fXL = moPCD.XUserToDev(mfLastX, mlScale)
            fYL2H = moPCD.YUserToDev(mfLastY, mlScale)

            ' Corners of the viewport, normalized by Min and Max in the test below.
            fX0 = fOri_X
            fY0 = fOri_Y
            fX4 = fOri_X + fWidth
            fY4 = fOri_Y + fHeight

            ' Tests run in order: viewport, then handles for points 1, 2 and 3 within 3 device
            ' units on both axes, then lines with a tolerance argument of 4; the first match wins.
            ' The segments tested are base 3–2, median 1 to edge, and the two parallels from
            ' points 2 and 3 to the edge. A click outside the viewport returns the None default.
            If x < Math.Min(fX0, fX4) Or x > Math.Max(fX0, fX4) Or _
                (y < Math.Min(fY0, fY4) Or y > Math.Max(fY0, fY4)) Then
                Exit Function
            ElseIf bBoxes And Math.Abs(x - fX1) <= 3 And Math.Abs(y - fY1) <= 3 Then
                'hit in 1st editing box
                DoSelection = enuSelect.enuSelectPoint1
            ElseIf bBoxes And Math.Abs(x - fX2) <= 3 And Math.Abs(y - fY2) <= 3 Then
                ' hit in 2nd editing box
                DoSelection = enuSelect.enuSelectPoint2
            ElseIf bBoxes And Math.Abs(x - fX3) <= 3 And Math.Abs(y - fY3) <= 3 Then
                ' hit in 3rd editing box
                DoSelection = enuSelect.enuSelectPoint3
            ElseIf PointOnSegment(x, y, fX3, fY3, fX2, fY2, 4!) Or PointOnSegment(x, y, fX1, fY1, fXL, fYL2H, 4!) Then
                'hit on top side of pitchfork
                DoSelection = enuSelect.enuSelectAll
            ElseIf PointOnSegment(x, y, fX2, fY2, fXL, fYH, 4!) Or PointOnSegment(x, y, fX3, fY3, fXL, fYL, 4!) Then
                'hit on one of two lower sides of pitchfork
                DoSelection = enuSelect.enuSelectAll
            End If
        End If
    End Function

    ''' <summary>
    ''' Computes where the three lines end at one window edge. Their shared slope is that of the
    ''' median from point 1 to the midpoint of points 2 and 3. Example: point 1 (0, 100), point 2
    ''' (10, 120), point 3 (10, 100) give a midpoint of (10, 110) and slope 1. With the right edge
    ''' at X 50, fYH is 160, fYL is 140, and the median ends at (50, 150).
    ''' </summary>
    Private Sub CalculateLines(ByRef fYH As Single, ByRef fYL As Single, ByRef fY As Single, ByRef fXH As Single, ByRef fXL As Single, ByRef fX As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim lRight As Single
        Dim lLeft As Single
        Dim fMedianX As Single
        Dim fMedianY As Single
        Dim fALPHA As Single
        Dim fBETA As Single
        Dim fA As Single

        ' Window edges in device units are converted to user-unit X values for the far ends of the
        ' lines.
        lRight = mfOri_X + mfWidth
        lLeft = mfOri_X

        fXH = moPCD.XDevToUser(lRight, mlScale)
        fXL = moPCD.XDevToUser(lLeft, mlScale)
        ' In editing mode, the midpoint follows points 2 and 3. Otherwise, points 2 and 3 are
        ' rebuilt around the dragged midpoint.
        If mbEditing Then
            fMedianX = (mfX2 + mfX3) / 2
            fMedianY = (mfY2 + mfY3) / 2
            mfMidX = fMedianX
            mfMidY = fMedianY
        Else
            fMedianX = mfMidX
            fMedianY = mfMidY
            mfX2 = mfMidX
            mfX3 = mfMidX
            ' fA is the user-unit height of 20 device units. Provisional points 2 and 3 sit that
            ' far above and below the midpoint, at the same X.
            fA = System.Math.Abs((moPCD.YDevToUser(20, mlScale) - moPCD.YDevToUser(0, mlScale)))
            mfY2 = mfMidY + fA
            mfY3 = mfMidY - fA
        End If

        'fBETA is slope of medianline 
        fBETA = TIIf((fMedianX - mfX1) = 0, 0!, (fMedianY - mfY1) / (fMedianX - mfX1))
        ' The slope is 0 when the midpoint shares point 1's X. Lines extend away from point 1: to
        ' the right edge when point 1 is at or left of the midpoint, otherwise to the left edge.
        If mfX1 <= fMedianX Then
            mfLastX = fXH
        Else
            mfLastX = fXL
        End If
        ' Each parallel uses the shared slope with its own intercept: fALPHA = Y − slope × X for
        ' point 2, then for point 3.
        fALPHA = mfY2 - (fBETA * mfX2)
        fXH = mfLastX
        fYH = fBETA * fXH + fALPHA
        fALPHA = mfY3 - fBETA * mfX3
        fXL = mfLastX
        fYL = fBETA * fXL + fALPHA
        ' The median's intercept comes from point 1, and mfLastY is its value at the chosen edge.
        fALPHA = mfY1 - (fBETA * mfX1)
        mfLastY = (fBETA * mfLastX + fALPHA)
        ' fXH and fXL both equal mfLastX, so fX is mfLastX. fY, the average of the two parallels,
        ' equals the median's value there whenever the slope is defined; in the example, (160 +
        ' 140) / 2 = 150.
        fX = (fXH + fXL) / 2 'solve for intersection here
        fY = (fYH + fYL) / 2

    End Sub

End Class
