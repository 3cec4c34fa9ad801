' Draws and edits an interactive chart object: a rectangle between two corner points, two
' horizontal range lines inside it, and dotted guide lines that split the band between each outer
' edge and its range line. Mouse events drive a create-then-edit cycle. DoSelection hit-tests the
' cursor against four handles and the rectangle body, and MouseDown records the starting state.
' MouseMove erases the XOR image, shifts the grabbed points by the cursor delta within limits and
' redraws, and MouseUp fixes the result and reports any change through GraphChange. While editing,
' positions are held as user-unit values; they are persisted as dates and prices in moSettings, so
' GetSettings, SetSettings and Initialize convert between the two for the current timeframe.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DrasaDex
Imports OTUtility2016
Imports System.Environment
''' <summary>
''' Exposes the class to COM under fixed class and interface GUIDs; registered COM clients locate it
''' by these values, so changing them breaks those clients.
''' </summary>
<ComClass("EB6CF29D-55CF-4C5F-9ADF-858AEE424C31", "8B5F9FEB-1DFA-42D7-8A44-753FF5304D2F")>
Public Class CDrawOutsideRange
    Inherits CGraphBase

    ''' <summary>
    ''' Which part of the object a press grabbed: the top-left corner (mfX1, mfY1), the bottom-right
    ''' corner (mfX2, mfY2), the right-edge handle on the first range line (mfYR1), the one on the
    ''' second (mfYR2), or the whole body; enuSelectNone means nothing is being dragged.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectPointTopLeft
        enuSelectPointBottomRight
        enuSelectPointRange1
        enuSelectPointRange2
        enuSelectAll
    End Enum

    ''' <summary>
    ''' Picture used for all drawing and for device/user coordinate conversion; Draw, the mouse
    ''' handlers and Delete exit early while it or moDP is Nothing.
    ''' </summary>
    Private moPCD As IOTPicture
    ''' <summary>
    ''' Drag target chosen at a left press; MouseMove branches on it, MouseUp resets it to none, and
    ''' the Selected getter reports from it.
    ''' </summary>
    Private mnSelect As enuSelect
    ''' <summary>
    ''' Written only by the Selected setter; while True, Draw also paints the handles and IsEmpty
    ''' returns False.
    ''' </summary>
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the first left press places the object; while False, DoSelection reports a
    ''' bottom-right hit for any point, so the first drag sizes the box from the press point.
    ''' Persisted as nRealLine.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True during a drag; it switches Draw and DrawSelection to the XOR pen, so drawing the same
    ''' image twice restores what was under it.
    ''' </summary>
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Persisted state: appearance, timeframe, exchange, tag and the dates and prices of the
    ''' corners; the live position fields are copied into it only by GetSettings.
    ''' </summary>
    Private moSettings As New CDrawSettingsOutsideRange

    ''' <summary>
    ''' Live geometry in user units: X values are the ones ConvertDateToTBO produces (rounded to
    ''' whole numbers at MouseUp), Y values are prices; mfYR1 and mfYR2 are the levels of the two
    ''' inner lines running from mfX1 to mfX2. MouseMove keeps mfYR1 at least fMinHeight above
    ''' mfYR2.
    ''' </summary>
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfY1 As Single
    Private mfY2 As Single
    Private mfYR1 As Single
    Private mfYR2 As Single

    ''' <summary>
    ''' Snapshot taken at a left press; MouseUp compares against it to decide whether to call
    ''' GraphChange.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    Private mfYR1Orig As Single
    Private mfYR2Orig As Single

    ''' <summary>
    ''' Last accepted cursor position in user units; MouseMove applies moves as deltas from it.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single

    ''' <summary>
    ''' Plot area from the last Draw or MouseDown, reused so MouseMove and MouseUp can redraw
    ''' without being passed it.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single

    Private mfMinHeight As Single
    ''' <summary>
    ''' False until the range levels are fixed; while False, Draw recomputes them on every call from
    ''' the corners. MouseUp, SetProperties ids 7 and 8, and restoring saved settings set it.
    ''' </summary>
    Private mbInit As Boolean

    ''' <summary>
    ''' Paints the rectangle, range lines and guides in the current pen mode. The nStartRec and
    ''' nEndRec arguments are not read, and MouseMove and MouseUp call it with zeros.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sStackTrace As String = String.Empty
        Try
            Dim afX() As Single
            Dim afY() As Single
            Dim nLoop As Integer
            Dim nStyle As enuLineStyle
            Dim nOldDrawMode As enuPCDDrawMode

            ' Only indexes 0 to 4 are used: the fifth point repeats the first so that four
            ' segments close the rectangle.
            ReDim afX(10)
            ReDim afY(10)
            ' Drawing is skipped when there is no data (NumRec of 0) as well as when either
            ' dependency is missing.
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            If moDP.NumRec = 0 Then Exit Sub

            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Handles are drawn before the zero-size test, so a selected object that has just been
            ' pressed into existence still shows them.
            If mbSelected Then DrawSelection()

            ' Right after the first press both corners coincide, so nothing but the handles is
            ' drawn until the mouse moves.
            If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub

            nOldDrawMode = moPCD.DrawMode
            nStyle = moSettings.nStyle

            ' During a drag the XOR pen makes every Draw call toggle the image, which is why
            ' MouseMove calls it once to erase and once to repaint; the previous mode is restored
            ' at the end.
            moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
            moPCD.DrawScale = mlScale

            moPCD.ForeColor = moSettings.nColor
            moPCD.LineStyle = nStyle
            moPCD.LineWidth = moSettings.nWidth
            afX(0) = mfX1
            afX(1) = mfX2
            afX(2) = mfX2
            afX(3) = mfX1
            afX(4) = mfX1

            afY(0) = mfY1
            afY(1) = mfY1
            afY(2) = mfY2
            afY(3) = mfY2
            afY(4) = mfY1

            ' Each pass draws one edge from point nLoop to point nLoop + 1.
            For nLoop = 0 To 3
                moPCD.LineIntoMargin(0, afX(nLoop), afY(nLoop), afX(nLoop + 1), afY(nLoop + 1), moSettings.nColor)
            Next nLoop
            ' Range lines sit 45% of the box height in from each horizontal edge. Example: Y1 =
            ' 110 and Y2 = 100 give YR1 = 105.5 and YR2 = 104.5, leaving a band of 1 (10% of the
            ' height) between them.
            If mbInit = False Then
                mfYR1 = mfY1 - Math.Abs(mfY1 - mfY2) * 0.45
                mfYR2 = mfY2 + Math.Abs(mfY1 - mfY2) * 0.45
            End If
            moPCD.LineIntoMargin(0, mfX1, mfYR1, mfX2, mfYR1, moSettings.nColor)
            moPCD.LineIntoMargin(0, mfX1, mfYR2, mfX2, mfYR2, moSettings.nColor)
            ' The dotted guides are a horizontal line halfway through each outer band and a
            ' vertical line at the box's centre X across that band. With the example above,
            ' horizontals at 107.75 and 102.25, verticals from 110 to 105.5 and from 104.5 to 100.
            moPCD.LineStyle = enuLineStyle.enuLineStyleDot

            moPCD.LineIntoMargin(0, mfX1, (mfY1 + mfYR1) / 2, mfX2, (mfY1 + mfYR1) / 2, moSettings.nColor)
            moPCD.LineIntoMargin(0, (mfX1 + mfX2) / 2, mfY1, (mfX1 + mfX2) / 2, mfYR1, moSettings.nColor)
            moPCD.LineIntoMargin(0, mfX1, (mfY2 + mfYR2) / 2, mfX2, (mfY2 + mfYR2) / 2, moSettings.nColor)
            moPCD.LineIntoMargin(0, (mfX1 + mfX2) / 2, mfYR2, (mfX1 + mfX2) / 2, mfY2, moSettings.nColor)
            moPCD.DrawScale = 0
            moPCD.DrawMode = nOldDrawMode

        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            ' Only exceptions accepted by FilterNativeException are caught; they are logged with
            ' the managed stack followed by sStackTrace, and the method then returns its default
            ' value.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Sub


    ''' <summary>
    ''' Reads a property by id. Ids 0 to 9 map to style, width, colour, the two corner dates, the
    ''' two corner prices, the two range levels and the tag; higher ids come from enuGraphProp and
    ''' enuOutRangeProp, and any other id returns 0.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sStackTrace As String = String.Empty
        Try
            Select Case nPropId
                Case 0
                    GetProperties = moSettings.nStyle
                Case 1
                    GetProperties = moSettings.nWidth
                Case 2
                    GetProperties = moSettings.nColor
                Case 3
                    ' The date is derived from the current X through ConvertTBOToDate using the
                    ' object's own timeframe and across-timeframes flag; with no moDP the current
                    ' time is returned instead.
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now()
                    End If
                Case 4
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now()
                    End If

                Case 5
                    GetProperties = mfY1
                Case 6
                    GetProperties = mfY2
                Case 7
                    GetProperties = mfYR1
                Case 8
                    GetProperties = mfYR2
                Case 9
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
                ' Returns only the two corners; the range levels are not part of this array.
                Case enuOutRangeProp.enuGraphPoints
                    GetProperties = GraphPoints()
                Case Else
                    GetProperties = 0
            End Select
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function


    ''' <summary>
    ''' Serialises moSettings after copying the live geometry into it; returns Nothing when IsEmpty
    ''' is True.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sStackTrace As String = String.Empty
        Try
            If Me.IsEmpty Then Exit Function
            If Not moDP Is Nothing Then
                ' Corner dates are refreshed only when moDP's periodicity and compression equal
                ' the stored ones; otherwise the dates already stored are kept, while the four
                ' price levels are always copied from the live fields.
                If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
                moSettings.fYR1 = mfYR1
                moSettings.fYR2 = mfYR2
            End If
            ' The placed flag is stored so that SetSettings and Initialize can tell a placed
            ' object from one never drawn.
            moSettings.nRealLine = mbRealLine
            GetSettings = moSettings.WriteToBinary
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    Public Overrides Function GetTag() As Object
        Dim sStackTrace As String = String.Empty
        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Binds the picture and moDP, then either prepares a new object or rebuilds the geometry of a
    ''' saved one, depending on mbRealLine (set beforehand by SetSettings or by SetProperties id
    ''' -9995).
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As DrasaDex.IOTPicture, ByVal oGraphManager As DrasaDex.IOTGraphManager, ByVal oDP As DrasaDex.COTDPBase)
        Dim sStackTrace As String = String.Empty
        Dim yVal As Object
        Try
            moDP = oDP
            moPCD = oPicture

            If moDP Is Nothing Then Exit Sub

            ' New object: appearance comes from the defaults the picture holds for this graph
            ' type, or only the palette's line colour when it has none, and the object adopts
            ' moDP's periodicity, compression and exchange as its own timeframe.
            If Not mbRealLine Then
                If moPCD.GetDefaultSettings(moSettings.GraphType, yVal) Then
                    SetDefaultSettings(yVal)
                Else
                    moSettings.nColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                ' Saved object: both stored dates must differ from Date.FromOADate(0), the zero
                ' date. Otherwise the object is marked unplaced, so the next press starts drawing
                ' it again.
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                    mfYR1 = moSettings.fYR1
                    mfYR2 = moSettings.fYR2
                    mbInit = True
                Else
                    mbRealLine = False
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' True only when moDP is set, the object is not selected, and either corner X is 0 or less or
    ''' both corners coincide; with moDP Nothing it is always False.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sStackTrace As String = String.Empty
            Try
                IsEmpty = moDP IsNot Nothing And Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2))
            Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

            End Try
        End Get

    End Property

    ''' <summary>
    ''' Starts a drag on a left press. Returns True and marks the object selected when the press
    ''' hits it.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sStackTrace As String = String.Empty
        Try
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight


            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag that never received MouseUp is finished first, so its result is committed and
            ' drawn with the copy pen before a new hit test.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            Dim nRes As enuSelect
            ' The hit test runs for every button, but only a left press snapshots the geometry and
            ' arms a drag; a right press just reports whether it hit.
            nRes = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
            If (nButton And enuMouseButtons.enuLeftButton) Then
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfYR1Orig = mfYR1
                mfYR2Orig = mfYR2

                mnSelect = nRes
                mbMouseIn = mnSelect <> enuSelect.enuSelectNone
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)
                ' First press on a new object: both corners collapse onto the press point, and
                ' because DoSelection returned a bottom-right hit, the following moves drag that
                ' corner outward.
                If Not mbRealLine Then
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If
            ' Assigning Selected stores mbSelected and redraws the handles only when the value
            ' flips.
            MouseDown = nRes <> enuSelect.enuSelectNone
            Me.Selected = (nRes <> enuSelect.enuSelectNone)
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Handles a drag step; returns True while a drag is active.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sStackTrace As String = String.Empty
        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            MouseMove = True
            ' This call erases the XOR image of the current frame; every exit below repaints it
            ' with a second Draw, otherwise a rejected move would leave the object invisible.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            Dim nPriceMagnet As Boolean

            ' The price magnet is passed to PointDevToUser only for corner drags; range handles
            ' and body moves use the plain conversion.
            nPriceMagnet = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPointTopLeft Or mnSelect = enuSelect.enuSelectPointBottomRight)
            Dim fXs As Single, fYs As Single
            moPCD.PointDevToUser(fX, fY, fXs, fYs, nPriceMagnet, mlScale)
            Dim fMinHeight As Single
            ' User-unit height of 10 device pixels, taken as an absolute value so it does not
            ' depend on the Y axis direction; it is the smallest allowed spacing between levels.
            fMinHeight = Math.Abs(moPCD.YDevToUser(10, mlScale) - moPCD.YDevToUser(0, mlScale))
            Select Case mnSelect
                Case enuSelect.enuSelectPointTopLeft
                    ' Moving the top-left corner also moves mfYR1 by the same Y delta, and the
                    ' step is refused if mfYR1 would come within fMinHeight of mfYR2. Example: YR1
                    ' = 105.5, YR2 = 104.5, fMinHeight = 0.5; a delta of -0.8 gives 104.7, which
                    ' is below 105.0, so the step is refused.
                    If mfYR1 + (fYs - mfY) < mfYR2 + fMinHeight Then Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0) : Exit Function
                    mfX1 = fXs
                    mfY1 = fYs
                    mfYR1 = mfYR1 + (fYs - mfY)
                Case enuSelect.enuSelectPointBottomRight
                    ' Mirror of the top-left case: mfYR2 moves with the corner and must stay more
                    ' than fMinHeight below mfYR1.
                    If mfYR2 + (fYs - mfY) >= mfYR1 - fMinHeight Then Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0) : Exit Function
                    mfX2 = fXs
                    mfY2 = fYs
                    mfYR2 = mfYR2 + (fYs - mfY)
                Case enuSelect.enuSelectPointRange1
                    ' The first range level must stay at least fMinHeight below mfY1 and at least
                    ' fMinHeight above mfYR2.
                    If fYs > mfY1 - fMinHeight Then Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0) : Exit Function
                    If fYs < mfYR2 + fMinHeight Then Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0) : Exit Function
                    mfYR1 = fYs
                Case enuSelect.enuSelectPointRange2
                    ' The second range level must stay at least fMinHeight above mfY2 and at least
                    ' fMinHeight below mfYR1.
                    If fYs < mfY2 + fMinHeight Then Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0) : Exit Function
                    If fYs > mfYR1 - fMinHeight Then Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0) : Exit Function
                    mfYR2 = fYs
                ' A body drag shifts every X and Y by the same delta, so the shape and the range
                ' spacing are unchanged.
                Case enuSelect.enuSelectAll
                    mfX1 = mfX1 + (fXs - mfX)
                    mfY1 = mfY1 + (fYs - mfY)
                    mfX2 = mfX2 + (fXs - mfX)
                    mfY2 = mfY2 + (fYs - mfY)
                    mfYR1 = mfYR1 + (fYs - mfY)
                    mfYR2 = mfYR2 + (fYs - mfY)
            End Select
            ' The reference point advances only on accepted steps, so after a refusal the next
            ' delta is still measured from the last accepted position.
            mfX = fXs
            mfY = fYs

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Ends a drag: fixes the range levels if needed, snaps X to whole numbers and repaints with
    ''' the copy pen. Returns True only when a drag was active.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sStackTrace As String = String.Empty
        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            ' At the end of the creation drag the range levels are fixed once from the final box,
            ' so later Draw calls stop recomputing them and the two handles can be moved on their
            ' own.
            If Not mbInit Then
                mfYR1 = mfY1 - Math.Abs(mfY1 - mfY2) * 0.45
                mfYR2 = mfY2 + Math.Abs(mfY1 - mfY2) * 0.45
                mbInit = True
            End If
            ' Erase the XOR image while mbMouseIn is still True, then clear it so the second Draw
            ' paints the rounded geometry with the copy pen.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False

            ' X values are rounded to whole numbers, so the saved position always falls on an
            ' exact value for ConvertTBOToDate.
            mfX1 = System.Math.Round(mfX1)
            mfX2 = System.Math.Round(mfX2)

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mnSelect = enuSelect.enuSelectNone

            ' GraphChange is sent only when one of the six values differs from the MouseDown
            ' snapshot, so a press and release that leaves them all unchanged is not reported.
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 OrElse mfYR1Orig <> mfYR1 OrElse mfYR2Orig <> mfYR2 Then
                moPCD.GraphChange(Me)
            End If
            MouseUp = True
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sStackTrace As String = String.Empty
            Try
                Dim sName As String
                sName = "CDrawOutsideRange: "
                If Not moDP Is Nothing Then sName = sName & moDP.Symbol
                Name = sName
            Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter reports whether a drag target is set in mnSelect, while the setter writes
    ''' mbSelected, the flag that controls handle drawing in Draw.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sStackTrace As String = String.Empty
            Try
                Selected = Not (mnSelect = enuSelect.enuSelectNone)
            Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' The handles are drawn only when the value actually changes.
            Dim bDraw As Boolean
            bDraw = Value <> mbSelected
            mbSelected = Value
            If bDraw Then DrawSelection()
        End Set
    End Property

    ''' <summary>
    ''' Writes a property by id, using the same ids as GetProperties; unknown ids are ignored.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sStackTrace As String = String.Empty
        Dim bResetTime As Boolean
        Try
            Select Case nPropId
                Case 0
                    moSettings.nStyle = Value
                Case 1
                    moSettings.nWidth = Value
                Case 2
                    moSettings.nColor = Value
                Case 3
                    ' Dates are converted to X with the object's own timeframe; without moDP the
                    ' value is dropped.
                    If Not moDP Is Nothing Then mfX1 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Case 4
                    If Not moDP Is Nothing Then mfX2 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Case 5
                    mfY1 = Value

                Case 6
                    mfY2 = Value
                Case 7
                    mfYR1 = Value
                    ' Setting either range level marks the levels as fixed, so Draw does not
                    ' overwrite them with the 45% default.
                    mbInit = True
                Case 8
                    mfYR2 = Value
                    mbInit = True
                Case 9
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
                    bResetTime = True

                ' Sets the placed flag directly, which decides whether Initialize builds a new
                ' object or rebuilds a saved one.
                Case -9995
                    mbRealLine = Value
                Case Else
            End Select

            ' Only a change of the across-timeframes flag is reported to the picture, since it
            ' changes how the stored dates map onto the chart.
            If bResetTime And Not moPCD Is Nothing Then moPCD.GraphChange(Me)

        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Loads persisted settings. The geometry is rebuilt here only when the object was placed, moDP
    ''' is already bound and both dates are non-zero; otherwise Initialize performs the same rebuild
    ''' later.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        Dim sStackTrace As String = String.Empty
        Try
            moSettings.LoadFromBinary(oValue)
            mbRealLine = moSettings.nRealLine

            If mbRealLine And Not moDP Is Nothing And moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2
                mfYR1 = moSettings.fYR1
                mfYR2 = moSettings.fYR2
                mbInit = True
            End If
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try

    End Sub

    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sStackTrace As String = String.Empty
        Try
            moSettings.lTag = oValue
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Sub

    Public Overrides ReadOnly Property Type() As DrasaDex.enuGraphType
        Get
            Dim sStackTrace As String = String.Empty
            Try
                Type = enuGraphType.enuGraphTypeOutsideRange
            Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Decides whether the object still relates to a date window and a user-unit region (fX1, fY1,
    ''' fX2, fY2). When it does because its diagonal crosses the region, the stored corners are
    ''' rewritten to the clipped points.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim sStackTrace As String = String.Empty
        Dim ptB As TypePoint
        Dim ptC As TypePoint
        Try
            Dim bInRect1 As Boolean
            Dim bInRect2 As Boolean

            Dim dTime As Date
            ' The window bounds are swapped when given in reverse order so that the range test
            ' below works either way.
            If dMinX > dMaxX Then
                dTime = dMinX
                dMinX = dMaxX
                dMaxX = dTime
            End If

            Dim pt1 As TypePoint
            Dim pt2 As TypePoint
            Dim ptRectMin As TypePoint
            Dim ptRectMax As TypePoint

            ptRectMin.dX = System.Math.Min(fX1, fX2)
            ptRectMin.dY = System.Math.Min(fY1, fY2)
            ptRectMax.dX = System.Math.Max(fX1, fX2)
            ptRectMax.dY = System.Math.Max(fY1, fY2)

            ' Outdated when either stored date falls outside the window, or when the stored
            ' compression is zero or negative.
            With moSettings
                If .dX1 < dMinX Or .dX1 > dMaxX Or _
                    .dX2 < dMinX Or .dX2 > dMaxX Then
                    IsOutdated = True
                    Exit Function
                End If
                If .nCompression <= 0 Then
                    IsOutdated = True
                    Exit Function
                End If
                ' With the across-timeframes flag on, the dates are mapped using oDP's own
                ' timeframe; otherwise they use the timeframe the object was drawn on.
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
                ' If either corner lies in the region, the object is kept unchanged.
                bInRect1 = OTUtility2016.modGraphUtils.PointInRect(pt1, ptRectMin, ptRectMax, True)
                bInRect2 = OTUtility2016.modGraphUtils.PointInRect(pt2, ptRectMin, ptRectMax, True)
                If bInRect1 Or bInRect2 Then
                    IsOutdated = False
                    Exit Function
                End If
            End With

            ' Neither corner is inside and the diagonal between them misses the region: the object
            ' is kept when its timeframe differs from oDP's and is outdated when it matches.
            If Not OTUtility2016.modGraphUtils.IntersectLineRect(pt1, pt2, ptRectMin, ptRectMax, ptB, ptC) Then
                If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                    IsOutdated = False
                Else
                    IsOutdated = True
                End If
                Exit Function
            End If

            ' The diagonal crosses the region, so the stored corner dates and prices are replaced
            ' by the points IntersectLineRect returned; CInt rounds X to the nearest integer, with
            ' ties to even. fYR1 and fYR2 keep their stored values.
            With moSettings
                If .bShowAcrossTimeframes Then
                    .dX1 = oDP.ConvertTBOToDate(CInt(ptB.dX), oDP.Periodicity, oDP.Compression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(ptC.dX), oDP.Periodicity, oDP.Compression)
                Else
                    .dX1 = oDP.ConvertTBOToDate(CInt(ptB.dX), .nPeriod, .nCompression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(ptC.dX), .nPeriod, .nCompression)
                End If
                .fY1 = ptB.dY
                .fY2 = ptC.dY

            End With
            IsOutdated = False

        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Returns True when the point hits the object's body for deletion.
    ''' </summary>
    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sStackTrace As String = String.Empty
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' bBoxes False skips the handle tests, so only a point inside the rectangle counts;
            ' before the object is placed, DoSelection reports a hit for any point.
            Delete = (DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) <> enuSelect.enuSelectNone)

        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Opens frmTrendLineSet modally with a translated title and returns its SettingsChanged flag;
    ''' the form is disposed after it closes.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sStackTrace As String = String.Empty
        Try
            With New frmTrendLineSet
                .Initialize(Me, moPCD)
                .Text = TL("Outside Range Settings")
                .ShowDialog()
                DoSettings = .SettingsChanged
                .Dispose()
            End With
        Catch ex As Exception When modOTError.FilterNativeException(GetExceptionPointers(), sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Hit test in device pixels against the current geometry. bBoxes controls whether the four
    ''' handle squares are tested before the body.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        DoSelection = enuSelect.enuSelectNone

        ' Unplaced object: any point counts as a grab of the bottom-right corner, and MouseDown
        ' then collapses both corners onto the press point.
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPointBottomRight
            Exit Function
        End If

        Dim x1 As Single, y1 As Single
        Dim y1Ori As Single, x2Ori As Single, y2Ori As Single
        Dim minx As Single, miny As Single, maxx As Single, maxy As Single

        x1 = moPCD.XUserToDev(mfX1, mlScale)
        y1 = moPCD.YUserToDev(mfY1, mlScale)
        x2Ori = moPCD.XUserToDev(mfX2, mlScale)
        y2Ori = moPCD.YUserToDev(mfY2, mlScale)
        y1Ori = moPCD.YUserToDev(mfYR1, mlScale)
        Dim y2Ri As Single
        y2Ri = moPCD.YUserToDev(mfYR2, mlScale)
        Dim pt1 As TypePoint
        Dim pt2 As TypePoint
        Dim ptPos As TypePoint
        pt1.dX = x1
        pt1.dY = y1
        pt2.dX = x2Ori
        pt2.dY = y2Ori
        ptPos.dX = x
        ptPos.dY = y
        minx = fOri_X
        miny = fOri_Y
        maxx = fOri_X + fWidth
        maxy = fOri_Y + fHeight

        ' Points outside the plot area never hit; Min and Max make the test work when a width or
        ' height is negative.
        If x < System.Math.Min(minx, maxx) Or x > System.Math.Max(minx, maxx) _
            Or y < System.Math.Min(miny, maxy) Or y > System.Math.Max(miny, maxy) Then
            Exit Function
        End If

        ' Handles are squares of 3 pixels either side of their centre, tested in this order and
        ' the first match wins, so where handles overlap the earlier one is chosen; both range
        ' handles sit on the right edge at x2Ori.
        If bBoxes And Math.Abs(x - x1) <= 3 And Math.Abs(y - y1) <= 3 Then
            DoSelection = enuSelect.enuSelectPointTopLeft
        ElseIf bBoxes And Math.Abs(x - x2Ori) <= 3 And Math.Abs(y - y2Ori) <= 3 Then
            DoSelection = enuSelect.enuSelectPointBottomRight
        ElseIf bBoxes And Math.Abs(x - x2Ori) <= 3 And Math.Abs(y - y1Ori) <= 3 Then
            DoSelection = enuSelect.enuSelectPointRange1
        ElseIf bBoxes And Math.Abs(x - x2Ori) <= 3 And Math.Abs(y - y2Ri) <= 3 Then
            DoSelection = enuSelect.enuSelectPointRange2
        ElseIf OTUtility2016.modGraphUtils.PointInRect(ptPos, pt1, pt2, True) Then
            DoSelection = enuSelect.enuSelectAll
        Else
        End If
    End Function

    ''' <summary>
    ''' Paints the four handle squares in device coordinates, with the same 3-pixel size DoSelection
    ''' tests, and restores the picture's line style, width and draw mode afterwards.
    ''' </summary>
    Private Sub DrawSelection()
        Dim x1 As Single, y1 As Single
        Dim x2 As Single, y2 As Single
        Dim nOldDrawMode As enuPCDDrawMode
        Dim nOldStyle As enuLineStyle
        Dim nOldWidth As Short
        Dim y1Ori As Single, y2Ori As Single

        x1 = moPCD.XUserToDev(mfX1, mlScale)
        y1 = moPCD.YUserToDev(mfY1, mlScale)
        x2 = moPCD.XUserToDev(mfX2, mlScale)
        y2 = moPCD.YUserToDev(mfY2, mlScale)

        y1Ori = moPCD.YUserToDev(mfYR1, mlScale)
        y2Ori = moPCD.YUserToDev(mfYR2, mlScale)

        nOldDrawMode = moPCD.DrawMode
        nOldStyle = moPCD.LineStyle
        nOldWidth = moPCD.LineWidth

        ' The XOR pen during a drag lets the handles be erased and redrawn together with the shape
        ' in Draw.
        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.nColor
        moPCD.DrawScale = 0

        ' Each handle's colour comes from HighLightColor applied to the picture's background
        ' colour; the other three squares are at the bottom-right corner and at the right edge on
        ' each range level.
        moPCD.LineIntoMargin(enuLineFlags.B, x1 - 3, y1 - 3, x1 + 3, y1 + 3, OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))
        moPCD.LineIntoMargin(enuLineFlags.B, x2 - 3, y2 - 3, x2 + 3, y2 + 3, OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))
        moPCD.LineIntoMargin(enuLineFlags.B, x2 - 3, y1Ori - 3, x2 + 3, y1Ori + 3, OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))
        moPCD.LineIntoMargin(enuLineFlags.B, x2 - 3, y2Ori - 3, x2 + 3, y2Ori + 3, OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))

        moPCD.LineStyle = nOldStyle
        moPCD.LineWidth = nOldWidth
        moPCD.DrawMode = nOldDrawMode
    End Sub

    ''' <summary>
    ''' Applies saved defaults for new objects: only colour, style, width and the across-timeframes
    ''' flag are taken, so position, timeframe and tag still come from the live object.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oTempSettings As New CDrawSettingsOutsideRange
        oTempSettings.LoadFromBinary(abySettings)
        With moSettings
            .nColor = oTempSettings.nColor
            .nStyle = oTempSettings.nStyle
            .nWidth = oTempSettings.nWidth
            .bShowAcrossTimeframes = oTempSettings.bShowAcrossTimeframes
        End With
    End Sub

    ' The anchor points in user units (bar offset, price), for the chart's enuGraphPoints query.
    Private Function GraphPoints() As TypePoint()
        Return New TypePoint() {New TypePoint With {.dX = mfX1, .dY = mfY1}, New TypePoint With {.dX = mfX2, .dY = mfY2}}
    End Function

End Class
