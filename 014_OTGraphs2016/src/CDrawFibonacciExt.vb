' Draws and edits a Fibonacci extension study on a chart from three anchor points, each held as a
' bar offset (X) and a price (Y). CalculateLines measures the move from point 1 to point 2 and
' projects it from point 3 at four ratios. Draw renders those levels and the dashed 1–2 line. The
' mouse handlers move the anchors, drawing in XOR mode while a drag is in progress so that a
' second Draw erases the first. The anchors are stored in moSettings as dates and prices by
' GetSettings and turned back into bar offsets by Initialize and SetSettings, and IsOutdated
' checks those stored values against a visible range.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports OTUtility2016
Imports DrasaDex

''' <summary>
''' Chart study object exposed to COM. It keeps its anchors in user coordinates and converts them to
''' device pixels only for hit testing and selection marks.
''' </summary>
<ComClass("6DFB6F72-1B6F-4648-9F68-A4BB05607FAE", "ADF0827E-3881-4060-8A23-5820F14ADAE0")> Public Class CDrawFibonacciExt
    Inherits CGraphBase


    ''' <summary>
    ''' Identifies the part of the study under the mouse. Point1 to Point3 move a single anchor; All
    ''' moves the whole study by the mouse delta.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectPoint1 = 1
        enuSelectPoint2 = 2
        enuSelectPoint3 = 3
        enuSelectAll = 4
    End Enum

    ''' <summary>
    ''' Drawing surface received in Initialize. Every drawing and coordinate conversion goes through
    ''' it, so most members do nothing while it is Nothing.
    ''' </summary>
    Private moPCD As DrasaDex.IOTPicture
    ''' <summary>
    ''' Part of the study being dragged. MouseDown sets it, MouseMove acts on it, and MouseUp resets
    ''' it to None.
    ''' </summary>
    Private mnSelect As enuSelect


    ' Status
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the first click places point 1 or stored anchors are loaded. While it is False,
    ''' DoSelection returns Point2 for any click, so dragging after the first click sets point 2.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True from a MouseDown that hits the study until MouseUp. While it is set, Draw and
    ''' DrawSelection use the XOR pen, and MouseMove and MouseUp only act while it is set.
    ''' </summary>
    Private mbMouseIn As Boolean '  // Flag for MouseEnter and MouseLeave events

    ''' <summary>
    ''' Persistent state: appearance, tag, timeframe, and the anchors as dates and prices.
    ''' GetSettings writes it to binary and SetSettings reads it back.
    ''' </summary>
    Private moSettings As New CDrawSettingsFibonacciExt

    ' RealPoints
    Private mfX1 As Single
    ''' <summary>
    ''' The mfX values are bar offsets (TBO) on the current data, converted with ConvertDateToTBO
    ''' and ConvertTBOToDate; the mfY values are prices. Point 1 and point 2 define the measured
    ''' move, and point 3 is where the projection starts.
    ''' </summary>
    Private mfX2 As Single
    Private mfX3 As Single
    Private mfY1 As Single
    Private mfY2 As Single
    Private mfY3 As Single

    ' Selection
    Private mfX1Orig As Single
    ''' <summary>
    ''' Snapshot of all six anchor values taken at MouseDown. MouseUp compares against it and calls
    ''' GraphChange only when something actually moved.
    ''' </summary>
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    Private mfX3Orig As Single
    Private mfY3Orig As Single
    ''' <summary>
    ''' Last mouse position in user coordinates. An All drag adds the difference between the new
    ''' position and this one to every anchor, then stores the new position.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single

    ''' <summary>
    ''' Chart origin and size from the last Draw or MouseDown. MouseMove and MouseUp reuse them to
    ''' redraw without being passed the geometry.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single

    ' Plot values
    Private mafY(3) As Single
    ''' <summary>
    ''' mafY has four slots (indexes 0 to 3), each paired with the ratio at the same index.
    ''' CalculateLines fills mafY, and Draw and DoSelection read it, so the two arrays must keep the
    ''' same length.
    ''' </summary>
    Private mafRatios() As Single = {0.618F, 1, 1.618F, 2.618F}

    ' Flag indicating if we are editing this graph
    Private mbEditing As Boolean


    ''' <summary>
    ''' Renders the study: selection boxes first, then the four level lines from X2 to X3 with a
    ''' price label on the left and a percentage label on the right, then the dashed line from point
    ''' 1 to point 2. MouseMove and MouseUp call it twice in a row in XOR mode to erase an old image
    ''' and paint a new one.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sProcName As String = String.Empty

        Try
            Dim i As Integer
            Dim nOldDrawMode As DrasaDex.enuPCDDrawMode
            Dim nLLineStyle As DrasaDex.enuLineStyle

            ' Nothing can be drawn or converted without both the surface and the data.
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            If moDP.NumRec = 0 Then Exit Sub

            ' The geometry is cached so that later mouse handlers can call Draw again with the
            ' same chart area.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' First, draw selection
            If mbSelected Then DrawSelection()

            ' Now the line
            If mbEditing Then
                ' Once point 3 is independent, any two coinciding anchors stop the drawing. Before
                ' that, point 3 is placed from point 2 by CalculateLines, so only points 1 and 2
                ' are compared.
                If (mfX1 = mfX2 And mfY1 = mfY2) Or (mfX2 = mfX3 And mfY2 = mfY3) Or (mfX1 = mfX3 And mfY1 = mfY3) Then Exit Sub
            Else
                If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub
            End If

            ' The previous draw mode is saved so it can be restored at the end.
            nOldDrawMode = moPCD.DrawMode
            nLLineStyle = moSettings.lLineStyle
            ' During a drag the XOR pen is used so that drawing the same image twice removes it;
            ' otherwise the lines are painted normally.
            moPCD.DrawMode = IIf(mbMouseIn, DrasaDex.enuPCDDrawMode.enuDrawXorPen, DrasaDex.enuPCDDrawMode.enuDrawCopyPen)
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = nLLineStyle
            moPCD.LineWidth = moSettings.lLineWidth

            ' Levels are recomputed on every draw, so moving any anchor immediately moves the
            ' lines.
            CalculateLines()

            ' For each level, the price label is right-aligned just left of X2 and the ratio label
            ' is left-aligned just right of X3.
            For i = 0 To mafY.Length - 1
                ' Horizontal Line
                DrawLabel(FormatPrice(mafY(i)), mfX2, mafY(i), True)
                ' The ratio is shown as a percentage, so 1.618 is written as about 161.8 followed
                ' by a percent sign.
                DrawLabel(Format(mafRatios(i) * 100) & "%", mfX3, mafY(i), False)
                moPCD.Line(0, mfX2, mafY(i), _
                           mfX3, mafY(i), moSettings.lColor)
            Next i
            ' The connector between points 1 and 2 is always drawn dashed, whatever line style is
            ' configured.
            moPCD.LineStyle = DrasaDex.enuLineStyle.enuLineStyleDash
            moPCD.Line(0, mfX1, mfY1, _
                       mfX2, mfY2, moSettings.lColor)

            ' DrawScale is reset to 0 after drawing. DrawSelection and DrawLabel also work with
            ' DrawScale 0 when they use device coordinates.
            moPCD.DrawScale = 0
            moPCD.DrawMode = nOldDrawMode

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Only exceptions accepted by FilterNativeException reach this handler; any others
            ' propagate to the caller. The text in sProcName is appended to the logged stack
            ' trace.
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns one property by id, mixing line properties with generic graph properties. The three
    ''' dates are produced by converting the current bar offsets. If no data is attached, the
    ''' current time is returned instead. Unknown ids return 0.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sProcName As String = String.Empty

        Try
            Select Case nPropId
                Case enuPitchforkProp.enuLinePropLinetyle
                    GetProperties = moSettings.lLineStyle
                Case enuPitchforkProp.enuLinePropLineWidth
                    GetProperties = moSettings.lLineWidth
                Case enuPitchforkProp.enuLinePropLineColor
                    GetProperties = moSettings.lColor
                Case enuPitchforkProp.enuLinePropDate1
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuPitchforkProp.enuLinePropDate2
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuPitchforkProp.enuLinePropDate3
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX3, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuPitchforkProp.enuLinePropPrice1
                    GetProperties = mfY1
                Case enuPitchforkProp.enuLinePropPrice2
                    GetProperties = mfY2
                Case enuPitchforkProp.enuLinePropPrice3
                    GetProperties = mfY3

                Case enuPitchforkProp.enuLinePropTag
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
                Case Else
                    GetProperties = 0
            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)
        End Try
    End Function

    ''' <summary>
    ''' Serializes the study. It returns Nothing when IsEmpty reports the study as degenerate.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sProcName As String = String.Empty

        Try
            If IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If

            If moDP IsNot Nothing Then
                ' The anchor dates are refreshed from the bar offsets only when the chart shows
                ' the timeframe the study was drawn on. Otherwise the previously stored dates are
                ' kept, because offsets on a different timeframe would map to other dates.
                If moDP.Periodicity = moSettings.nPeriod AndAlso moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX3 = ConvertTBOToDate(mfX3, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If

                ' Prices do not depend on the timeframe, so they are refreshed whenever data is
                ' attached.
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
                moSettings.fY3 = mfY3

            End If
            ' Saving the real-line flag lets SetSettings and Initialize tell whether stored
            ' anchors exist to restore.
            moSettings.nRealLine = mbRealLine

            GetSettings = moSettings.WriteToBinary()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the caller-defined tag kept in the settings.
    ''' </summary>
    Public Overrides Function GetTag() As Object
        Dim sProcName As String = String.Empty

        Try

            GetTag = moSettings.lTag

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)

        End Try
    End Function

    ''' <summary>
    ''' Attaches the surface and data. A study that has not been placed yet takes default appearance
    ''' and the current timeframe. A study loaded from settings has its stored anchors converted
    ''' back to bar offsets.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As DrasaDex.IOTPicture, ByVal oGraphManager As DrasaDex.IOTGraphManager, ByVal oDP As DrasaDex.COTDPBase)
        Dim sProcName As String = String.Empty
        Dim abySettings As Byte()
        Dim oData As Object
        Dim bRet As Boolean

        Try

            moDP = oDP
            moPCD = oPicture

            ' Without data, neither defaults nor anchors can be set up; the surface and data
            ' references are still stored.
            If moDP Is Nothing Then Exit Sub

            If Not mbRealLine Then
                ' Host defaults provide color, line style, width and the across-timeframes flag
                ' through SetDefaultSettings. If the host has none, only the color is taken from
                ' the palette.
                bRet = moPCD.GetDefaultSettings(moSettings.GraphType, oData)
                If bRet Then
                    abySettings = oData
                    SetDefaultSettings(abySettings)
                    oData = abySettings
                Else
                    moSettings.lColor = moPCD.Palette(DrasaDex.enuPCDPalette.enuPalGraphLine)
                End If

                ' A new study records the timeframe and exchange it is being drawn on. GetSettings
                ' and IsOutdated later compare against these.
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                ' All three stored dates must differ from the OLE zero date for the anchors to be
                ' restored. If any one is missing, the study falls back to the not-yet-placed
                ' state.
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) And moSettings.dX3 <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX3 = ConvertDateToTBO(moSettings.dX3, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)

                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                    mfY3 = moSettings.fY3

                    ' Restored anchors include point 3, so editing mode stops CalculateLines from
                    ' overwriting it.
                    mbEditing = True
                Else
                    mbRealLine = False
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a click or drag. It finishes any drag that is still open, hit-tests the click, and on
    ''' the left button snapshots the anchors and records the starting mouse point. The first click
    ''' on a new study also sets point 1. Returns True when the click hit the study.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sProcName As String = String.Empty
        Dim bRet As Boolean

        Try
            Dim nSelect As enuSelect

            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag that never received MouseUp is closed first. This erases its XOR image,
            ' paints it normally and reports any change.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

            ' Only the left button starts a drag; other buttons just update the selection state.
            If (nButton And DrasaDex.enuMouseButtons.enuLeftButton) Then

                ' Saves space for points in case we undo
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfX3Orig = mfX3
                mfY3Orig = mfY3

                mnSelect = nSelect
                ' A drag begins only when something was hit. For a study not yet placed,
                ' DoSelection always returns Point2, so this is True.
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)

                ' Save initial mouse point
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' On the first click the study becomes real with point 1 under the cursor. Point 2
                ' then follows the mouse because mnSelect is Point2.
                If Not mbRealLine Then
                    mbRealLine = True

                    mfX1 = mfX
                    mfY1 = mfY
                End If
            End If
            ' The return value and the Selected property both reflect the hit test, whichever
            ' button was pressed.
            bRet = nSelect <> enuSelect.enuSelectNone
            ' Going through the property redraws the selection boxes when the selected state
            ' changes.
            Selected = (nSelect <> enuSelect.enuSelectNone)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName, False)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Moves the dragged part. The first Draw erases the XOR image at the old position, the anchors
    ''' are updated, and the second Draw paints the image at the new position. Returns True only
    ''' while a drag is in progress.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim nX As Single
        Dim nY As Single
        Dim sProcName As String = String.Empty
        Dim bRet As Boolean

        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            bRet = True

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' XOR corners
            Dim bMagnet As Boolean = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2 Or mnSelect = enuSelect.enuSelectPoint3)
            moPCD.PointDevToUser(fX, fY, nX, nY, bMagnet, mlScale)

            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = nX
                    mfY1 = nY
                Case enuSelect.enuSelectPoint2
                    mfX2 = nX
                    mfY2 = nY
                Case enuSelect.enuSelectPoint3
                    mfX3 = nX
                    mfY3 = nY
                ' Every anchor shifts by the mouse movement since the last event. For example, if
                ' the last point was (10, 100) and the new one is (12, 98), each X gains 2 and
                ' each Y loses 2.
                Case enuSelect.enuSelectAll
                    mfX1 = mfX1 + (nX - mfX)
                    mfY1 = mfY1 + (nY - mfY)
                    mfX2 = mfX2 + (nX - mfX)
                    mfY2 = mfY2 + (nY - mfY)
                    mfX3 = mfX3 + (nX - mfX)
                    mfY3 = mfY3 + (nY - mfY)
            End Select

            mfX = nX
            mfY = nY

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName, False)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Ends a drag. It erases the XOR image, clears the drag flag so the next Draw paints normally,
    ''' and rounds X1 and X2 to whole bar offsets before that paint. It also switches to editing
    ''' mode so point 3 keeps its position from then on. The host is notified only when an anchor
    ''' changed.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sProcName As String = String.Empty
        Dim bRet As Boolean

        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False
            ' Rounding is done before the second Draw so the permanent image matches the stored
            ' positions.
            mfX1 = System.Math.Round(mfX1)
            mfX2 = System.Math.Round(mfX2)
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mnSelect = enuSelect.enuSelectNone
            ' Setting this after the first placement fixes point 3 where CalculateLines last put
            ' it (50 pixels right of point 2, at point 2's price).
            mbEditing = True
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Or mfX3Orig <> mfX3 Or mfY3Orig <> mfY3 Then moPCD.GraphChange(Me)
            bRet = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName, False)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Display name with the data symbol appended, or only the prefix when no data is attached.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sProcName As String = String.Empty

            Try
                Name = "CDrawFibonacciExt: " & CStr(IIf(moDP Is Nothing, "", moDP.Symbol))

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Selection flag. Setting it to a different value draws the selection boxes.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sProcName As String = String.Empty

            Try
                Selected = mbSelected

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)

            End Try
        End Get
        Set(ByVal Value As Boolean)
            Dim bDraw As Boolean

            bDraw = (mbSelected <> Value)

            mbSelected = Value

            If bDraw Then DrawSelection()
        End Set
    End Property

    ''' <summary>
    ''' Applies one property by id. Dates are converted to bar offsets only while data is attached;
    ''' without data they are ignored. Changing the across-timeframes flag asks the host to refresh
    ''' the study, and the other properties do not. Values are converted implicitly under Option
    ''' Strict Off.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sProcName As String = String.Empty
        Dim bRefreshGraph As Boolean

        Try
            Select Case nPropId
                Case enuPitchforkProp.enuLinePropLinetyle
                    moSettings.lLineStyle = Value
                Case enuPitchforkProp.enuLinePropLineWidth
                    moSettings.lLineWidth = Value
                Case enuPitchforkProp.enuLinePropLineColor
                    moSettings.lColor = Value
                Case enuPitchforkProp.enuLinePropDate1
                    If moDP IsNot Nothing Then mfX1 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Case enuPitchforkProp.enuLinePropDate2
                    If moDP IsNot Nothing Then mfX2 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Case enuPitchforkProp.enuLinePropDate3
                    If moDP IsNot Nothing Then mfX3 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Case enuPitchforkProp.enuLinePropPrice1
                    mfY1 = Value
                Case enuPitchforkProp.enuLinePropPrice2
                    mfY2 = Value
                Case enuPitchforkProp.enuLinePropPrice3
                    mfY3 = Value

                Case enuPitchforkProp.enuLinePropTag
                    moSettings.lTag = Value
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
                    moSettings.bShowAcrossTimeframes = Value
                    bRefreshGraph = True
            End Select

            If bRefreshGraph And moPCD IsNot Nothing Then moPCD.GraphChange(Me)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)

        End Try
    End Sub


    ''' <summary>
    ''' Loads serialized settings. If they mark a real line, data is attached and all three dates
    ''' are set, the anchors are rebuilt from dates and prices; otherwise the current anchors are
    ''' left as they are.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        Dim sProcName As String = String.Empty

        Try
            moSettings.LoadFromBinary(oValue)

            mbRealLine = moSettings.nRealLine
            If mbRealLine And moDP IsNot Nothing Then
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) And moSettings.dX3 <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX3 = ConvertDateToTBO(moSettings.dX3, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)

                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                    mfY3 = moSettings.fY3
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the caller-defined tag in the settings.
    ''' </summary>
    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sProcName As String = String.Empty

        Try
            moSettings.lTag = oValue
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the fixed graph type of this study.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As DrasaDex.enuGraphType
        Get
            Dim sProcName As String = String.Empty

            Try
                Type = enuGraphType.enuGraphTypeFibonacciExt

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Hit test used for deletion. Control boxes are ignored because bBoxes is False, so it returns
    ''' True only when the click is within 4 pixels of a level line.
    ''' </summary>
    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sProcName As String = String.Empty
        Dim nSelect As enuSelect
        Dim bRet As Boolean

        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
            bRet = nSelect <> enuSelect.enuSelectNone
            ' If we clicked on an object
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)

        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Shows the shared trend-line settings dialog modally for this study. Returns whether the
    ''' dialog reports changed settings, and the dialog is disposed afterwards.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim frmSet As frmTrendLineSet
        Dim sProcName As String = String.Empty
        Dim bRet As Boolean

        Try

            frmSet = New frmTrendLineSet

            With frmSet

                .Initialize(Me, moPCD)
                .Text = TL("Fibonacci Extensions Study Settings")
                .ShowDialog()

                bRet = .SettingsChanged
                .Dispose()

            End With

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' True only when data is attached, the study is not selected, and the anchors are degenerate:
    ''' X1 or X2 at or below zero, X3 below zero, or any two anchors coinciding. GetSettings returns
    ''' Nothing in that case.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sProcName As String = String.Empty

            Try
                IsEmpty = moDP IsNot Nothing And _
                          ((Not mbSelected) And ((mfX1 <= 0 Or mfX2 <= 0 Or mfX3 < 0) Or (mfX1 = mfX2 And mfY1 = mfY2) Or (mfX2 = mfX3 And mfY2 = mfY3) Or (mfX1 = mfX3 And mfY1 = mfY3)))

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Decides whether the stored study falls outside a range. It is outdated when any stored date
    ''' lies outside dMinX to dMaxX or the stored compression is not positive. It is current when an
    ''' anchor lies in the rectangle (fX1, fY1)–(fX2, fY2) or the point 2–point 3 segment crosses
    ''' it. Otherwise it is outdated only if the data has the stored timeframe. It reads the stored
    ''' dates in moSettings, not the live bar offsets.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As DrasaDex.COTDPBase, ByVal dMinX As System.DateTime, ByVal dMaxX As System.DateTime, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim bX1Inside As Boolean
        Dim bX2Inside As Boolean
        Dim bX3Inside As Boolean
        Dim sProcName As String = String.Empty
        Dim bRet As Boolean
        Dim oInX As DrasaDex.TypePoint
        Dim oInY As DrasaDex.TypePoint
        Dim oMainPoint As DrasaDex.TypePoint
        Dim oIn1 As DrasaDex.TypePoint
        Dim oIn2 As DrasaDex.TypePoint
        Dim oMin As DrasaDex.TypePoint
        Dim oMax As DrasaDex.TypePoint

        Try
            Dim dTempX As Date
            Dim oSettings As CDrawSettingsFibonacciExt

            ' The bounds are swapped if given in reverse, so later comparisons can assume dMinX is
            ' not after dMaxX.
            If dMinX > dMaxX Then
                dTempX = dMinX
                dMinX = dMaxX
                dMaxX = dTempX
            End If

            ' Prepare rectangle
            oMin.dX = Math.Min(fX1, fX2)
            oMin.dY = Math.Min(fY1, fY2)
            oMax.dX = Math.Max(fX1, fX2)
            oMax.dY = Math.Max(fY1, fY2)

            oSettings = moSettings

            If oSettings.dX1 < dMinX Or oSettings.dX1 > dMaxX Or oSettings.dX2 < dMinX Or oSettings.dX2 > dMaxX Or _
                oSettings.dX3 < dMinX Or oSettings.dX3 > dMaxX Then
                bRet = True
            ElseIf oSettings.nCompression <= 0 Then
                bRet = True
            Else
                ' An across-timeframes study is placed on the data's own timeframe; otherwise the
                ' stored timeframe is used for the date-to-offset conversion.
                If oSettings.bShowAcrossTimeframes Then
                    oInX.dX = oDP.ConvertDateToTBO(oSettings.dX1, oDP.Periodicity, oDP.Compression)
                    oInX.dY = oSettings.fY1
                    oInY.dX = oDP.ConvertDateToTBO(oSettings.dX2, oDP.Periodicity, oDP.Compression)
                    oInY.dY = oSettings.fY2
                    oMainPoint.dX = oDP.ConvertDateToTBO(oSettings.dX3, oDP.Periodicity, oDP.Compression)
                    oMainPoint.dY = oSettings.fY3
                Else
                    oInX.dX = oDP.ConvertDateToTBO(oSettings.dX1, oSettings.nPeriod, oSettings.nCompression)
                    oInX.dY = oSettings.fY1
                    oInY.dX = oDP.ConvertDateToTBO(oSettings.dX2, oSettings.nPeriod, oSettings.nCompression)
                    oInY.dY = oSettings.fY2
                    oMainPoint.dX = oDP.ConvertDateToTBO(oSettings.dX3, oSettings.nPeriod, oSettings.nCompression)
                    oMainPoint.dY = oSettings.fY3
                End If

                bX1Inside = PointInRect(oInX, oMin, oMax, True)
                bX2Inside = PointInRect(oInY, oMin, oMax, True)
                bX3Inside = PointInRect(oMainPoint, oMin, oMax, True)

                If bX1Inside Or bX2Inside Or bX3Inside Then
                    bRet = False
                Else
                    ' If there is no intersection then neither point is inside
                    If IntersectLineRect(oInY, oMainPoint, oMin, oMax, oIn1, oIn2) = False Then
                        '' If neither point is inside and there is not intersection
                        '' check to see if dX or dY have recalculated values
                        If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                            ' Under Option Strict Off, 0 becomes False and 1 becomes True. When
                            ' the timeframe differs, the anchors are kept as not outdated.
                            bRet = 0
                        Else
                            bRet = 1

                        End If
                    Else
                        ' On a crossing the study counts as current; its saved points stay as
                        ' they are.
                        bRet = False
                    End If
                End If

            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sProcName)
        End Try
        Return bRet
    End Function

    ' This subroutine draws the selection marks
    Private Sub DrawSelection()
        Dim nX1 As Single
        Dim nX2 As Single
        Dim nX3 As Single
        Dim nY1 As Single
        Dim nY2 As Single
        Dim nY3 As Single
        Dim nPrevDrawMode As DrasaDex.enuPCDDrawMode
        Dim nPrevLineStyle As DrasaDex.enuLineStyle
        Dim nPrevLineWidth As Short

        nX1 = moPCD.XUserToDev(mfX1, mlScale)
        nY1 = moPCD.YUserToDev(mfY1, mlScale)
        nX2 = moPCD.XUserToDev(mfX2, mlScale)
        nY2 = moPCD.YUserToDev(mfY2, mlScale)
        nX3 = moPCD.XUserToDev(mfX3, mlScale)
        nY3 = moPCD.YUserToDev(mfY3, mlScale)

        nPrevDrawMode = moPCD.DrawMode
        nPrevLineStyle = moPCD.LineStyle
        nPrevLineWidth = moPCD.LineWidth
        ' XOR is used while dragging so that the paired Draw calls in MouseMove also erase and
        ' repaint the boxes.
        moPCD.DrawMode = IIf(mbMouseIn, DrasaDex.enuPCDDrawMode.enuDrawXorPen, DrasaDex.enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = DrasaDex.enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        ' The boxes are drawn in device pixels, so the anchors are converted first and scaling is
        ' turned off.
        moPCD.DrawScale = 0

        moPCD.Line(enuLineFlags.B, nX1 - 3, nY1 - 3, _
           nX1 + 3, nY1 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, nX2 - 3, nY2 - 3, _
           nX2 + 3, nY2 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, nX3 - 3, nY3 - 3, _
           nX3 + 3, nY3 + 3, HighLightColor(moPCD.BackColor))

        moPCD.LineStyle = nPrevLineStyle
        moPCD.LineWidth = nPrevLineWidth
        moPCD.DrawMode = nPrevDrawMode
    End Sub

    ''' <summary>
    ''' Copies only appearance and the across-timeframes flag from the host defaults. Anchors,
    ''' timeframe and tag in the default data are ignored.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oTmpSettings As CDrawSettingsFibonacciExt

        oTmpSettings = New CDrawSettingsFibonacciExt
        oTmpSettings.LoadFromBinary(abySettings)

        With moSettings
            .lColor = oTmpSettings.lColor
            .lLineStyle = oTmpSettings.lLineStyle
            .lLineWidth = oTmpSettings.lLineWidth
            .bShowAcrossTimeframes = oTmpSettings.bShowAcrossTimeframes
        End With
    End Sub

    '  Subroutine to decide a graph selection
    '  Use this subroutine to determine if the user clicked on any of the
    '  Fibonacci Lines object's selectable points
    '
    '  x, y           : Coordinates of the point clicked by the user
    '  fOri_X, fOri_Y : Chart origin
    '  fWidth, fHeight: Chart size
    '  Return value   : (enuSelect) If there was a selection it indicates on which part
    '                   of this object it was.
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        Dim nX1 As Single
        Dim nX2 As Single
        Dim nY1 As Single
        Dim nY2 As Single
        Dim nXMin As Single
        Dim nXMax As Single
        Dim nYMin As Single
        Dim nYMax As Single
        Dim nX3 As Single
        Dim nY3 As Single

        Dim nTempY As Single
        Dim i As Integer

        DoSelection = enuSelect.enuSelectNone

        ' If line exists
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPoint2
            Exit Function 'Only one editable point in realine
        End If

        ' The anchors are converted to device pixels so tolerances are in pixels, whatever the
        ' zoom.
        nX1 = moPCD.XUserToDev(mfX1, mlScale)
        nY1 = moPCD.YUserToDev(mfY1, mlScale)
        nX2 = moPCD.XUserToDev(mfX2, mlScale)
        nY2 = moPCD.YUserToDev(mfY2, mlScale)
        nX3 = moPCD.XUserToDev(mfX3, mlScale)
        nY3 = moPCD.YUserToDev(mfY3, mlScale)

        ' Search in the chart area
        nXMin = fOri_X

        nYMin = fOri_Y

        nXMax = fOri_X + fWidth
        nYMax = fOri_Y + fHeight

        ' Clicks outside the chart area never select. Min and Max are used so that a negative
        ' width or height still gives a valid range.
        If (x < Math.Min(nXMin, nXMax)) Or (x > Math.Max(nXMin, nXMax)) Or _
            (y < Math.Min(nYMin, nYMax)) Or (y > Math.Max(nYMin, nYMax)) _
            Then
            Exit Function
        End If

        ' First check if it's over the control points
        If bBoxes And Math.Abs(x - nX1) <= 3 And _
            Math.Abs(y - nY1) <= 3 Then
            DoSelection = enuSelect.enuSelectPoint1

        ElseIf bBoxes And Math.Abs(x - nX2) <= 3 And _
            Math.Abs(y - nY2) <= 3 Then
            DoSelection = enuSelect.enuSelectPoint2

        ElseIf bBoxes And Math.Abs(x - nX3) <= 3 And _
            Math.Abs(y - nY3) <= 3 Then
            DoSelection = enuSelect.enuSelectPoint3

        Else
            ' The level heights come from the last CalculateLines call, so hits match what was
            ' last drawn. A hit anywhere on a level between X2 and X3, within 4 pixels, selects
            ' the whole study.
            For i = 0 To mafY.Length - 1
                nTempY = moPCD.YUserToDev(mafY(i), mlScale)

                If PointOnSegment(x, y, nX2, nTempY, nX3, nTempY, 4) Then
                    DoSelection = enuSelect.enuSelectAll
                    Exit Function
                End If
            Next i
        End If
    End Function

    '' Calculate lines
    Private Sub CalculateLines()
        Dim fZero As Single
        Dim fDiff As Single
        Dim i As Integer

        fDiff = mfY2 - mfY1
        ' Until the first drag ends, point 3 follows point 2: it takes point 2's price and sits 50
        ' device pixels to the right, converted to bar units.
        If Not mbEditing Then
            mfY3 = mfY2
            mfX3 = mfX2 + (moPCD.XDevToUser(50, mlScale) - moPCD.XDevToUser(0, mlScale))
        End If
        fZero = mfY3

        For i = 0 To mafY.Length - 1
            mafY(i) = fZero + (mafRatios(i) * fDiff)
        Next i
    End Sub

    ' Draw a label
    Private Sub DrawLabel(ByVal sLabel As String, ByVal fX As Single, ByVal fY As Single, ByVal bShowAtLeft As Boolean)
        Dim nTX As Single
        Dim nTY As Single
        Dim nOffset As Single = Math.Abs(moPCD.XDevToUser(2, mlScale) - moPCD.XDevToUser(0, mlScale))
        Dim nDiffY As Single = Math.Abs(moPCD.YDevToUser(2, mlScale) - moPCD.YDevToUser(0, mlScale))
        ' The vertical shift is two pixels' worth of price. It is negative when point 1 is left of
        ' point 2 and positive otherwise.
        nDiffY = Math.Abs(nDiffY) * CType(IIf(mfX1 < mfX2, -1, 1), Single)
        Dim nDrawScale As Integer = moPCD.DrawScale

        ' Text is placed in device coordinates, so scaling is switched off and the caller's
        ' DrawScale is restored afterwards.
        moPCD.DrawScale = 0
        If bShowAtLeft Then
            nTX = moPCD.XUserToDev(fX - nOffset, mlScale)
            nTY = moPCD.YUserToDev(fY + nDiffY, mlScale)
            moPCD.Text(sLabel, nTX, nTY, 0, 0, moPCD.Palette(enuPCDPalette.enuPalGraphText), , enuTextFormat.enuTextFormatRight)
        Else
            nTX = moPCD.XUserToDev(fX + nOffset, mlScale)
            nTY = moPCD.YUserToDev(fY + nDiffY, mlScale)
            moPCD.Text(sLabel, nTX, nTY, 0, 0, moPCD.Palette(enuPCDPalette.enuPalGraphText), , enuTextFormat.enuTextFormatLeft)
        End If
        moPCD.DrawScale = nDrawScale
    End Sub

    ''' <summary>
    ''' Chooses decimals from the lower of the first two prices: four below 3, three below 10,
    ''' otherwise two. For example, with Y1 = 1.2345 and Y2 = 1.30, the minimum is below 3, so a
    ''' level of 1.34 prints as 1.3400.
    ''' </summary>
    Private Function FormatPrice(ByVal fPrice As Single) As String
        Dim sFormat As String
        Dim fMinPrice As Single

        fMinPrice = Math.Min(mfY1, mfY2)
        If fMinPrice < 3 Then
            sFormat = "0.0000"
        ElseIf fMinPrice < 10 Then
            sFormat = "0.000"
        Else
            sFormat = "0.00"
        End If

        Return (Format(fPrice, sFormat))
    End Function

End Class
