' Draws a triangular trading-signal marker on a chart picture and lets the user place it, drag it,
' resize it and select it with the mouse. The apex is held in user coordinates (mfX1 is a bar
' position from ConvertDateToTBO, mfY1 is a price), and the width is held in moSettings.fWidth.
' CalcDeviceCoords turns these into three device vertices, and CalcUserCoords turns edited device
' vertices back into them. MouseDown picks a vertex or the whole shape, each MouseMove erases and
' redraws it in XOR mode, and MouseUp rounds the result and reports the change through
' GraphChange. GetSettings, SetSettings and Initialize move the apex between bar positions and the
' stored date, so the marker can be saved and reloaded in another timeframe.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports DrasaDex.modOTError
Imports OTUtility2016.modGraphUtils
Imports OTGraphs2016.modGraphMain

''' <summary>
''' Signal class - draws signals on charts. Support through Signal drawing tool. Designed primarily for OTSignalLib. Almost
''' all code copied from OT6 CDrawSignal class.
''' </summary>
<ComClass("BA2D645C-BFF5-433E-BBBD-ABD08E4980C2", "1576488F-FB76-43F7-B238-58FEE5ADE86D")>
Public Class CDrawSignal
    Inherits CGraphBase

    ''' <summary>
    ''' Height-to-width ratio of the triangle in device units: a 10-pixel-wide base gives a 12-pixel
    ''' height.
    ''' </summary>
    Private Const SIG_RATIO As Single = 1.2F
    Private moPCD As IOTPicture                      ' our PCD
    ''' <summary>
    ''' Also marks a drag in progress: while it is True, Draw and DrawSelection use the XOR pen, so
    ''' drawing the same shape twice erases it.
    ''' </summary>
    Private mbMouseIn As Boolean                    ' is the mouse inside this object
    ''' <summary>
    ''' The vertex or whole shape grabbed at MouseDown; MouseMove branches on it, and MouseUp resets
    ''' it to none.
    ''' </summary>
    Private mnSelect As enuSelect                   ' what is selected
    Private mbSelected As Boolean                   ' are we selected
    ''' <summary>
    ''' Kept outside moSettings, so it is not among the values WriteToBinary stores; Initialize,
    ''' SetSettings and MouseDown each change it.
    ''' </summary>
    Private mbRealSignal As Boolean                 ' is this a 'real' line - after it's selected if it's empty, set this value to true when about to draw it
    Private mfX1 As Single                          ' stored user coords of (1) the top of line
    Private mfY1 As Single
    Private mfDevX1 As Single                       ' our coords in the device (device graphs into - so device coords of top line for conveniance)
    Private mfDevY1 As Single
    Private mfDevX2 As Single
    Private mfDevY2 As Single
    Private mfDevX3 As Single
    Private mfDevY3 As Single
    Private mfX1Orig As Single                      ' original position of top of line
    Private mfY1Orig As Single
    Private mfWidthOrig As Single                   ' original fWidth
    ''' <summary>
    ''' Updated on every MouseMove, so the enuSelectAll move adds only the change since the previous
    ''' event.
    ''' </summary>
    Private mfX As Single                           ' original coords of a point on the line being dragged
    Private mfY As Single
    ''' <summary>
    ''' Cached drawing area from Draw or MouseDown, so MouseMove and MouseUp can redraw without
    ''' being given it again.
    ''' </summary>
    Private mfOri_X As Single                       ' the origin of the drawing area
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single
    Private moSettings As New CDrawSettingsSignal
    ''' <summary>
    ''' The part of the marker under the mouse, as found by DoSelection: one of the three vertices
    ''' or the whole triangle.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectPoint1
        enuSelectPoint2
        enuSelectPoint3
        enuSelectAll
    End Enum
    ''' <summary>
    ''' Property ids for GetProperties and SetProperties; enuGraphProp ids share the same Short
    ''' parameter.
    ''' </summary>
    Public Enum enuSignalProp
        enuSignalPropSignal = 0         ' sets/returns OTSLib.enuSignals
        enuSignalPropDate1              ' sets/returns the DATE of the signal
        enuSignalPropPrice1             ' sets/returns the PRICE of signal
        enuSignalPropWidth
        enuSignalPropNoClip
        enuSignalPropReal
        enuSignalPropTag
    End Enum

    Public Overrides ReadOnly Property Name() As String
        Get
            ' Each member follows the same pattern: FilterNativeException fills sTemp with native
            ' details and decides whether the exception is caught and logged. When it is caught,
            ' the member returns its type's default value.
            Dim sTemp As String = String.Empty
            Try
                ' Gives "CDrawSignal: " followed by the data provider's symbol, or the bare prefix
                ' before Initialize has supplied a provider.
                Dim sName As String = "CDrawSignal: "
                If moDP IsNot Nothing Then
                    sName &= moDP.Symbol
                End If
                Name = sName
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Maps a property id to a stored setting; an unknown id returns 0. The signal, date, price,
    ''' width, tag, clip and chart settings come from moSettings, and the real flag comes from the
    ''' field.
    ''' </summary>
    Public Overrides Function GetProperties(nPropId As Short) As Object
        Dim sTemp As String = String.Empty
        Try
            Select Case nPropId
            Case enuSignalProp.enuSignalPropSignal
                GetProperties = moSettings.nSignal
            Case enuSignalProp.enuSignalPropDate1
                GetProperties = moSettings.dX1
            Case enuSignalProp.enuSignalPropPrice1
                GetProperties = moSettings.fY1
            Case enuSignalProp.enuSignalPropWidth
                GetProperties = moSettings.fWidth
            Case enuSignalProp.enuSignalPropNoClip
                GetProperties = moSettings.bNoClip
            Case enuSignalProp.enuSignalPropReal
                GetProperties = mbRealSignal
            Case enuSignalProp.enuSignalPropTag
                GetProperties = moSettings.lTag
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
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    ''' <summary>
    ''' Stores into moSettings or the real flag, and ignores unknown ids. mfX1, mfY1 and the device
    ''' coordinates are not recomputed here, so a new date or price shows only after SetSettings or
    ''' Initialize converts it.
    ''' </summary>
    Public Overrides Sub SetProperties(nPropID As Short, Value As Object)
        Dim sTemp As String = String.Empty
        Try
            Select Case nPropID
            Case enuSignalProp.enuSignalPropSignal
                moSettings.nSignal = CInt(Value)
            Case enuSignalProp.enuSignalPropDate1
                moSettings.dX1 = CDate(Value)
            Case enuSignalProp.enuSignalPropPrice1
                moSettings.fY1 = CSng(Value)
            Case enuSignalProp.enuSignalPropWidth
                moSettings.fWidth = CSng(Value)
            Case enuSignalProp.enuSignalPropTag
                moSettings.lTag = CInt(Value)
            Case enuSignalProp.enuSignalPropNoClip
                moSettings.bNoClip = CBool(Value)
            Case enuSignalProp.enuSignalPropReal
                mbRealSignal = CBool(Value)
            Case enuGraphProp.enuGraphPropChartZone
                ' DirectCast requires the boxed value to already be an enuPCDChartZone (or its
                ' underlying type); any other type throws instead of converting.
                moSettings.nChartZone = DirectCast(Value, enuPCDChartZone)
            Case enuGraphProp.enuGraphPropDataPeriod
                moSettings.nPeriod = CInt(Value)
            Case enuGraphProp.enuGraphPropDataCompression
                moSettings.nCompression = CShort(Value)
            Case enuGraphProp.enuGraphTPExchange
                moSettings.sTPExchange = CStr(Value)
            Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                moSettings.bShowAcrossTimeframes = CBool(Value)
            Case Else
            End Select
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Sub

    Public Overrides Function GetTag() As Object
        Dim sTemp As String = String.Empty
        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    Public Overrides Sub SetTag(Value As Object)
        Dim sTemp As String = String.Empty
        Try
            moSettings.lTag = CInt(Value)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property [Type]() As enuGraphType
        Get
            Dim sTemp As String = String.Empty
            Try
                [Type] = moSettings.GraphType
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The setter calls DrawSelection only when the value actually changes, so setting the same
    ''' value repeatedly draws no extra handle boxes.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sTemp As String = String.Empty
            Try
                Selected = mbSelected
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
            End Try
        End Get
        Set(Value As Boolean)
            Dim bChanged As Boolean

            bChanged = mbSelected <> Value
            mbSelected = Value
            If bChanged Then
                Call DrawSelection()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for an empty marker. Otherwise it brings the stored date and price up to
    ''' date from the live apex, then serializes moSettings.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sTemp As String = String.Empty
        Try
            If Me.IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If

            If moDP IsNot Nothing Then
                ' A bar position means a given date only in the timeframe it was made in. The date
                ' is therefore refreshed only when the provider's periodicity and compression
                ' match the saved ones; otherwise the stored date is kept.
                If (moDP.Periodicity = moSettings.nPeriod) AndAlso (moDP.Compression = moSettings.nCompression) Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
                moSettings.fY1 = mfY1
            End If

            GetSettings = moSettings.WriteToBinary()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    ''' <summary>
    ''' Loads the serialized settings and then always marks the marker as real.
    ''' </summary>
    Public Overrides Sub SetSettings(Value() As Byte)
        Dim sTemp As String = String.Empty
        Try
            moSettings.LoadFromBinary(Value)
            ' Converts at once only when a provider is attached and the marker is already real.
            ' Settings loaded before Initialize are converted there instead, because mbRealSignal
            ' is True by then.
            If Not (moDP Is Nothing) And mbRealSignal Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfY1 = moSettings.fY1
                CalcDeviceCoords()
            End If
            mbRealSignal = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Sub
    ''' <summary>
    ''' Gets whether this graph object contains valid settings.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sTemp As String = String.Empty
            Try
                ' True only when a provider is attached, the marker is not selected, and either
                ' the apex bar position or the width is zero. A marker with no provider therefore
                ' never counts as empty.
                IsEmpty = (moDP IsNot Nothing) And (Not mbSelected And (mfX1 = 0 Or moSettings.fWidth = 0))
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Attaches the picture and data provider and settles the marker's state. A new marker records
    ''' the provider's current periodicity, compression and exchange. A real one converts its stored
    ''' date to a bar position, and a real one with no date falls back to not real.
    ''' </summary>
    Public Overrides Sub Initialize(oPicture As IOTPicture, oGraphManager As IOTGraphManager, oDP As COTDPBase)
        Dim sTemp As String = String.Empty
        Try
            moDP = oDP
            moPCD = oPicture

            If moDP Is Nothing Then Exit Sub

            If Not mbRealSignal Then
                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            ElseIf moSettings.dX1 <> Date.FromOADate(0) Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfY1 = moSettings.fY1
            Else
                mbRealSignal = False
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the point hits an edge or the interior. DoSelection runs without vertex
    ''' boxes here, so a click on a vertex handle alone does not count.
    ''' </summary>
    Public Overrides Function Delete(fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sTemp As String = String.Empty
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            Dim nSelect As enuSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
            Delete = nSelect <> enuSelect.enuSelectNone
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    ''' <summary>
    ''' Draws a one-pixel outline halo and then the filled triangle, and restores the picture's draw
    ''' mode, clip flag and line style afterwards. LineWidth and DrawScale are left at the values
    ''' set here.
    ''' </summary>
    Public Overrides Sub Draw(fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, nStartRec As Integer, nEndRec As Integer)
        Dim sTemp As String = String.Empty
        Try
            Dim nXPoints(3) As Single
            Dim nYPoints(3) As Single
            Dim bUseClip As Boolean
            Dim nColor As Integer
            Dim nDrawMode As enuPCDDrawMode
            Dim nLineStyle As enuLineStyle
            Dim lDrawMode As enuPCDDrawMode

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            lDrawMode = moPCD.DrawMode
            bUseClip = moPCD.UseClip
            nLineStyle = moPCD.LineStyle
            moPCD.DrawScale = 0
            moPCD.LineStyle = 0
            ' XOR while dragging, so MouseMove's two calls to Draw erase the old triangle and draw
            ' the new one; copy pen otherwise.
            nDrawMode = DirectCast(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
            moPCD.DrawMode = nDrawMode
            moPCD.UseClip = Not moSettings.bNoClip
            moPCD.LineWidth = 1

            ' During a drag, the device vertices set by MouseMove are the working shape and must
            ' not be rebuilt from user coordinates. When idle, they are recomputed so scale
            ' changes take effect.
            If Not mbMouseIn Then Call CalcDeviceCoords()

            ' The halo points are pushed one pixel outward. The base points move sideways away
            ' from the apex, and the apex and base move apart vertically according to the signal's
            ' sign.
            nXPoints(0) = mfDevX1
            nXPoints(1) = mfDevX2 - 1
            nXPoints(2) = mfDevX3 + 1
            nXPoints(3) = nXPoints(0)

            If SigSign(moSettings.nSignal) > 0 Then
                nYPoints(0) = mfDevY1 - 1
                nYPoints(1) = mfDevY2 + 1
                nYPoints(2) = mfDevY3 + 1
                nYPoints(3) = nYPoints(0)
            Else
                nYPoints(0) = mfDevY1 + 1
                nYPoints(1) = mfDevY2 - 1
                nYPoints(2) = mfDevY3 - 1
                nYPoints(3) = nYPoints(0)
            End If

            ' Long and Short halos are white; the trading signals use their line color.
            If moSettings.nSignal = enuSignals.enuSignalsLong Or moSettings.nSignal = enuSignals.enuSignalsShort Then
                nColor = &HFFFFFF
            Else
                nColor = ColorTranslator.ToOle(GetLineColor(moSettings.nSignal))
            End If
            moPCD.PolyLine(nXPoints, nYPoints, 4, nColor)

            nXPoints(0) = mfDevX1
            nXPoints(1) = mfDevX2
            nXPoints(2) = mfDevX3
            nXPoints(3) = nXPoints(0)

            nYPoints(0) = mfDevY1
            nYPoints(1) = mfDevY2
            nYPoints(2) = mfDevY3
            nYPoints(3) = nYPoints(0)

            moPCD.Polygon(nXPoints, nYPoints, 4, ColorTranslator.ToOle(GetLineColor(moSettings.nSignal)), ColorTranslator.ToOle(GetFillColor(moSettings.nSignal)))

            If mbSelected Then Call DrawSelection()

            moPCD.DrawScale = 0
            moPCD.DrawMode = lDrawMode
            moPCD.UseClip = bUseClip
            moPCD.LineStyle = nLineStyle
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Finishes any drag still open, hit-tests the click, and on a left button starts a new drag.
    ''' The return value and Selected both become True only on a hit.
    ''' </summary>
    Public Overrides Function MouseDown(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sTemp As String = String.Empty
        Try
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            Dim nSelect As enuSelect

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A previous drag that never got its MouseUp is closed here, so its XOR image is
            ' replaced by a normal drawing before a new drag starts.
            If mbMouseIn Then
                Me.MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, True)

            If (nButton And enuMouseButtons.enuLeftButton) <> 0 Then
                ' Snapshot taken at drag start; MouseUp compares against it to decide whether to
                ' report a change.
                mfX1Orig = mfX1
                mfY1Orig = mfY1
                mfWidthOrig = moSettings.fWidth
                mnSelect = nSelect
                mbMouseIn = mnSelect <> enuSelect.enuSelectNone
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' A marker that is not yet real always hits as enuSelectAll in DoSelection, so
                ' this first click places the apex under the mouse and starts dragging it.
                If Not mbRealSignal Then  ' if the drawobject was not previously selected
                    mbRealSignal = True
                    mfX1 = mfX
                    mfY1 = mfY
                    ' Keeps a new marker at least 6 pixels wide. If one bar spans 4 pixels, the
                    ' width becomes the user length of 6 pixels (1.5 bars on a linear scale); if a
                    ' bar spans 6 pixels or more, the width is 1 bar.
                    If moPCD.XUserToDev(1, mlScale) - moPCD.XUserToDev(0, mlScale) < 6 Then
                        moSettings.fWidth = moPCD.XDevToUser(6, mlScale) - moPCD.XDevToUser(0, mlScale)
                    Else
                        moSettings.fWidth = 1
                    End If
                End If

                CalcDeviceCoords()
            End If

            MouseDown = nSelect <> enuSelect.enuSelectNone
            Selected = nSelect <> enuSelect.enuSelectNone
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    ''' <summary>
    ''' Runs only during a drag. It erases the triangle with an XOR draw, reshapes or moves it
    ''' according to mnSelect, and draws it again. It returns True whenever a drag is active.
    ''' </summary>
    Public Overrides Function MouseMove(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        ' real coordinates
        Dim fXUser As Single
        Dim fYUser As Single
        Dim sTemp As String = String.Empty
        Dim fSelectY2 As Single
        Dim fSelectX2 As Single
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            If Not mbMouseIn Then Exit Function

            MouseMove = True

            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' The mouse point in user coordinates, passed through the picture's price magnet; the
            ' cases below recompute it whenever they clamp the device point.
            moPCD.PointDevToUser(fX, fY, fXUser, fYUser, moPCD.PriceMagnet, mlScale)

            Select Case mnSelect
            ' The apex is kept at least 6 pixels beyond the fixed base, on the apex side. The
            ' height sets the width (height / 1.2, with a minimum of 6), centred on the apex X.
            ' Example: base Y 100, long, mouse Y 70 gives height 30 and width 25, so the base
            ' spans apex X ± 12.5.
            Case enuSelect.enuSelectPoint1  '1 pt at top of signal at middle of bar, 2 pts below on either side
                If SigSign(moSettings.nSignal) < 0 Then
                    If fY < mfDevY2 + 6 Then
                        fY = mfDevY2 + 6
                    End If
                Else
                    If fY > mfDevY2 - 6 Then
                        fY = mfDevY2 - 6
                        moPCD.PointDevToUser(fX, fY, fXUser, fYUser, moPCD.PriceMagnet, mlScale)
                    End If
                End If
                fSelectY2 = Math.Abs(mfDevY2 - fY)
                fSelectX2 = fSelectY2 / SIG_RATIO
                If fSelectX2 < 6 Then
                    fSelectX2 = 6
                End If
                mfDevY1 = fY
                mfDevX2 = mfDevX1 - fSelectX2 / 2
                mfDevX3 = mfDevX1 + fSelectX2 / 2
                mfY1 = fYUser

                ' Turns the edited device vertices back into apex user coordinates and fWidth, so
                ' later calls to CalcDeviceCoords rebuild the same shape.
                Call CalcUserCoords()

            ' The left base point stays at least 3 pixels left of the apex, and the right base
            ' point stays fixed. Example: right X 120, mouse X 100 gives width 20 and height 24,
            ' so the apex X is 110 and, for a long signal, the apex Y is base Y − 24.
            Case enuSelect.enuSelectPoint2
                If fX > mfDevX1 - 3 Then
                    fX = mfDevX1 - 3
                    moPCD.PointDevToUser(fX, fY, fXUser, fYUser, moPCD.PriceMagnet, mlScale)
                End If
                fSelectX2 = Math.Abs(mfDevX3 - fX)
                ' The height is taken before the width gets its 6-pixel minimum, so a very narrow
                ' drag keeps its own small height.
                fSelectY2 = fSelectX2 * SIG_RATIO
                If fSelectX2 < 6 Then
                    fSelectX2 = 6
                End If
                mfDevX2 = fX
                mfDevX1 = mfDevX2 + fSelectX2 / 2
                mfDevY1 = mfDevY2 - SigSign(moSettings.nSignal) * fSelectY2

                Call CalcUserCoords()

            ' Mirror of the Point2 case: the right base point stays at least 3 pixels right of the
            ' apex, and the left base point stays fixed.
            Case enuSelect.enuSelectPoint3
                If fX < mfDevX1 + 3 Then
                    fX = mfDevX1 + 3
                    moPCD.PointDevToUser(fX, fY, fXUser, fYUser, moPCD.PriceMagnet, mlScale)
                End If
                fSelectX2 = Math.Abs(fX - mfDevX2)
                fSelectY2 = fSelectX2 * SIG_RATIO
                If fSelectX2 < 6 Then
                    fSelectX2 = 6
                End If
                mfDevX3 = fX
                mfDevX1 = mfDevX3 - fSelectX2 / 2

                mfDevY1 = mfDevY3 - SigSign(moSettings.nSignal) * fSelectY2

                Call CalcUserCoords()

            ' Shifts the apex by the mouse's user-coordinate change since the last event; the
            ' width is unchanged.
            Case enuSelect.enuSelectAll ' Move all
                ' move all the x1 amount
                mfX1 = mfX1 + (fXUser - mfX)
                mfY1 = mfY1 + (fYUser - mfY)
                Call CalcDeviceCoords()
            End Select
            ' The reference point for the next move delta.
            mfX = fXUser
            mfY = fYUser
            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    ''' <summary>
    ''' Ends a drag. It erases the XOR image, snaps the apex to a whole bar and the width to whole
    ''' bars, and redraws with the copy pen. It calls GraphChange only when the apex or width
    ''' differs from the MouseDown snapshot.
    ''' </summary>
    Public Overrides Function MouseUp(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sTemp As String = String.Empty
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            If Not mbMouseIn Then Exit Function
            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False
            ' Math.Round rounds halves to even: 10.5 becomes 10 and 1.5 becomes 2. A width below
            ' 0.5 becomes 0, which makes CalcDeviceCoords skip and IsEmpty report empty once the
            ' marker is unselected.
            mfX1 = CSng(Math.Round(mfX1))
            moSettings.fWidth = CSng(Math.Round(moSettings.fWidth))

            Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mnSelect = enuSelect.enuSelectNone

            ' put in a check so that we onlycall GraphChange if we've actually moved/scaled the graph - this will avoid
            ' going into the tabinking loop unless we have really moved it
            If (mfX1Orig <> mfX1) Or (mfY1Orig <> mfY1) Or (mfWidthOrig <> moSettings.fWidth) Then
                moPCD.GraphChange(Me)
            End If

            MouseUp = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    ''' <summary>
    ''' Reports a marker as outdated when its stored date lies outside the date range, when its
    ''' compression is not positive, or when its bar position or price falls outside the given box.
    ''' Only the saved settings are checked, not the live coordinates.
    ''' </summary>
    Public Overrides Function IsOutdated(oDP As COTDPBase, dMinX As Date, dMaxX As Date, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single) As Boolean
        Dim sTemp As String = String.Empty
        Try
            Dim fX As Single

            With moSettings
                If .dX1 < dMinX Or .dX1 > dMaxX Then
                    IsOutdated = True
                    Exit Function
                ElseIf .nCompression <= 0 Then
                    IsOutdated = True
                    Exit Function
                Else
                    fX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    If fX < fX1 Or fX > fX2 Or .fY1 < fY1 Or .fY1 > fY2 Then
                        IsOutdated = True
                        Exit Function
                    End If
                End If
            End With
            IsOutdated = False
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTemp)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTemp, False)
        End Try
    End Function

    ''' <summary>
    ''' Draws three 7×7-pixel boxes centred on the vertices, matching the ±3-pixel hit boxes in
    ''' DoSelection. It uses the XOR pen while dragging and restores the draw mode, line style and
    ''' line width.
    ''' </summary>
    Private Sub DrawSelection()
        Dim lColor As Integer
        Dim nOldLineStyle As Short
        Dim nOldLineWidth As Short
        Dim lDrawMode As enuPCDDrawMode

        lDrawMode = moPCD.DrawMode
        nOldLineStyle = CShort(moPCD.LineStyle)
        nOldLineWidth = moPCD.LineWidth
        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1

        ' The box color comes from HighLightColor applied to the picture's background color.
        lColor = HighLightColor(moPCD.BackColor)
        moPCD.ForeColor = lColor
        moPCD.DrawScale = 0
        moPCD.Line(enuLineFlags.B, mfDevX1 - 3, mfDevY1 - 3, mfDevX1 + 3, mfDevY1 + 3, lColor)
        moPCD.Line(enuLineFlags.B, mfDevX2 - 3, mfDevY2 - 3, mfDevX2 + 3, mfDevY2 + 3, lColor)
        moPCD.Line(enuLineFlags.B, mfDevX3 - 3, mfDevY3 - 3, mfDevX3 + 3, mfDevY3 + 3, lColor)

        moPCD.LineStyle = nOldLineStyle
        moPCD.LineWidth = nOldLineWidth
        moPCD.DrawMode = lDrawMode
    End Sub

    ''' <summary>
    ''' Returns which part of the marker the device point hits. Vertex boxes are tested first, in
    ''' order apex, left, right, and only when bBoxes is set. Then come a 4-pixel band around each
    ''' edge and the triangle's interior. A marker that is not real is always a whole-shape hit.
    ''' </summary>
    Private Function DoSelection(x As Single, y As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, bBoxes As Boolean) As enuSelect

        DoSelection = enuSelect.enuSelectNone

        If Not mbRealSignal Then
            DoSelection = enuSelect.enuSelectAll
            Exit Function
        End If

        ' Refreshes the device vertices first, so hit testing uses the current scale.
        Call CalcDeviceCoords()

        If bBoxes And (Math.Abs(x - mfDevX1) <= 3 And Math.Abs(y - mfDevY1) <= 3) Then
            DoSelection = enuSelect.enuSelectPoint1
        ElseIf bBoxes And (Math.Abs(x - mfDevX2) <= 3 And Math.Abs(y - mfDevY2) <= 3) Then
            DoSelection = enuSelect.enuSelectPoint2
        ElseIf bBoxes And (Math.Abs(x - mfDevX3) <= 3 And Math.Abs(y - mfDevY3) <= 3) Then
            DoSelection = enuSelect.enuSelectPoint3
        ElseIf PointOnSegment(x, y, mfDevX1, mfDevY1, mfDevX2, mfDevY2, 4) Or _
               PointOnSegment(x, y, mfDevX2, mfDevY2, mfDevX3, mfDevY3, 4) Or _
               PointOnSegment(x, y, mfDevX3, mfDevY3, mfDevX1, mfDevY1, 4) Or _
               PointInsideTriangle(x, y, mfDevX1, mfDevY1, mfDevX2, mfDevY2, mfDevX3, mfDevY3) Then
            DoSelection = enuSelect.enuSelectAll
        End If

    End Function

    ''' <summary>
    ''' Fill color by signal: green for Long, the palette's short color for Short, white for either
    ''' trading signal, and a default Color value for anything else.
    ''' </summary>
    Private Function GetFillColor(nSignal As enuSignals) As Color
        Select Case nSignal
        Case enuSignals.enuSignalsLong
            GetFillColor = ColorTranslator.FromOle(RGB(0, 192, 0))
        Case enuSignals.enuSignalsShort
            GetFillColor = ColorTranslator.FromOle(moPCD.Palette(enuPCDPalette.enuPalSigShort))
        Case enuSignals.enuSignalsTradingLong, enuSignals.enuSignalsTradingShort
            GetFillColor = Color.White
        Case Else
        End Select
    End Function

    ''' <summary>
    ''' Outline color by signal. Trading signals use the palette's long or short colors, and any
    ''' other unlisted signal gets a default Color value.
    ''' </summary>
    Private Function GetLineColor(nSignal As enuSignals) As Color
        Dim bForeground As Integer
        Dim bBackground As Integer

        Select Case nSignal
        Case enuSignals.enuSignalsTradingLong
            GetLineColor = ColorTranslator.FromOle(moPCD.Palette(enuPCDPalette.enuPalSigLong))
        Case enuSignals.enuSignalsTradingShort
            GetLineColor = ColorTranslator.FromOle(moPCD.Palette(enuPCDPalette.enuPalSigShort))
        Case enuSignals.enuSignalsLong, enuSignals.enuSignalsShort
            ' make signals set outside of NSA show the opposite color of the background
            bBackground = moPCD.Palette(enuPCDPalette.enuPalBackground) And &HFF000000
            bForeground = moPCD.Palette(enuPCDPalette.enuPalBackground) And &HFFFFFF
            bForeground = (Not bForeground) And &HFFFFFF
            bForeground = bForeground Or bBackground
            GetLineColor = ColorTranslator.FromOle(bForeground)
        Case Else
        End Select
    End Function

    ''' <summary>
    ''' Builds the three device vertices from the apex user coordinates and fWidth. Any zero input
    ''' means the marker is unset, so the previous device coordinates are left untouched.
    ''' </summary>
    Private Sub CalcDeviceCoords()
        If moSettings.fWidth = 0 Or mfX1 = 0 Or mfY1 = 0 Then Exit Sub

        mfDevX1 = moPCD.XUserToDev(mfX1, mlScale)
        mfDevY1 = moPCD.YUserToDev(mfY1, mlScale)

        Dim fSigWidth As Single

        ' The width as a device length, found by converting both the width and zero. Example: a
        ' 1-bar width over 10 pixels gives 10, so the base points sit at apex X ± 5 and at apex Y
        ' + 12 × sign.
        Dim fWidth As Single = moPCD.XUserToDev(moSettings.fWidth, mlScale) - moPCD.XUserToDev(0, mlScale)

        fSigWidth = fWidth * SIG_RATIO

        mfDevX2 = mfDevX1 - fWidth / 2
        mfDevX3 = mfDevX1 + fWidth / 2

        mfDevY2 = mfDevY1 + SigSign(moSettings.nSignal) * fSigWidth
        mfDevY3 = mfDevY2

    End Sub

    ''' <summary>
    ''' The inverse of CalcDeviceCoords: it reads the apex and the width between the base points
    ''' back into user units. A zero device apex coordinate is treated as unset and skipped.
    ''' </summary>
    Private Sub CalcUserCoords()
        If mfDevX1 = 0 Or mfDevY1 = 0 Then Exit Sub

        mfX1 = moPCD.XDevToUser(mfDevX1, mlScale)
        mfY1 = moPCD.YDevToUser(mfDevY1, mlScale)
        moSettings.fWidth = Math.Abs(moPCD.XDevToUser(mfDevX3, mlScale) - moPCD.XDevToUser(mfDevX2, mlScale))
    End Sub

    ''' <summary>
    ''' Gives +1 for Long and TradingLong and −1 for every other signal. This value sets on which
    ''' side of the apex the base is drawn and how the vertex clamps work.
    ''' </summary>
    Private Function SigSign(nSignal As enuSignals) As Single
        SigSign = IIf((nSignal = enuSignals.enuSignalsLong) Or (nSignal = enuSignals.enuSignalsTradingLong), 1, -1)
    End Function

End Class
