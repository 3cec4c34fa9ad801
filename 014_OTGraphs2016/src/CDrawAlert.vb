' Implements a chart alert drawn as a line segment between two points, where x is a bar offset
' from the data provider and y is a price, marked by an alert icon beside the first point.
' Initialize binds the picture surface and data provider and either applies defaults or turns the
' stored dates back into bar offsets. MouseDown, MouseMove and MouseUp form one drag cycle,
' redrawing with an XOR pen so each second Draw erases the first. The first left click on a new
' alert pins both points, and the drag that follows pulls out the second point. GetSettings and
' SetSettings persist the line as dates and prices in a binary settings blob, and IsOutdated clips
' or drops that stored line against a visible range.
Option Strict On
Option Explicit On

Imports DrasaDex
Imports DrasaDex.CDrawSettingsBase
Imports OTUtility2016
Imports System.Runtime.InteropServices.Marshal

''' <summary>
''' Derives from CGraphBase. An alert line is a line, drawn from point{x1,y1} To point {x2,y2}
''' </summary>
<ComClass("37E47B18-37C9-40DA-AF65-F7EF784E9B4D", "E83166A7-8C73-4A9E-901E-48CE3736D4C4")> _
Public Class CDrawAlert
    Inherits CGraphBase

#Region "Constructor"

    Public Sub New()
        MyBase.New()
    End Sub


#End Region

#Region "Destructor"
    Protected Overrides Sub Finalize()
        Try
            MyBase.Finalize()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Interface _CDrawAlert"
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Builds a label from a fixed prefix, followed by the data provider's symbol when
                ' one is attached.
                Dim sName As String = "CDrawAlerts: "
                If moDP IsNot Nothing Then
                    sName = sName & CType(moDP, CNSDPBase).Symbol
                End If
                Name = sName
            Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sNativeInfo As String = String.Empty
        Try
            Select Case nPropId
            ' Each case reads from the settings object or the working coordinates, and any id not
            ' listed yields 0.
            Case enuGraphPropID.enuLineStyle
                GetProperties = moSettings.lLineStyle
            Case enuGraphPropID.enuLineWidth
                GetProperties = moSettings.lLineWidth
            Case enuGraphPropID.enuColor
                GetProperties = moSettings.lColor
            Case enuGraphPropID.enuPointTime1
                ' Times are not stored directly. The bar offset is turned into a date using the
                ' stored timeframe, and the current time is returned when there is no data
                ' provider to convert against.
                If moDP IsNot Nothing Then
                    GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Else
                    GetProperties = Now
                End If
            Case enuGraphPropID.enuPointTime2
                If moDP IsNot Nothing Then
                    GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Else
                    GetProperties = Now
                End If
            Case enuGraphPropID.enuPointValue1
                ' Values are returned as the Single prices held in the working coordinates.
                GetProperties = mfY1
            Case enuGraphPropID.enuPointValue2
                GetProperties = mfY2
            Case enuGraphPropID.enuTag
                GetProperties = moSettings.lTag
            Case enuGraphPropID.enuEnabled
                GetProperties = moSettings.bEnabled
            Case enuGraphPropID.enuGripDragging
                ' Grip dragging is reported as always on, and SetProperties ignores attempts to
                ' change it.
                GetProperties = True

            Case enuGraphPropID.enuPCDChartZone
                GetProperties = moSettings.nChartZone
            Case enuGraphPropID.enuPeriod
                GetProperties = moSettings.nPeriod
            Case enuGraphPropID.enuCompression
                GetProperties = moSettings.nCompression
            Case enuGraphPropID.enuTPExchange
                GetProperties = moSettings.sTPExchange
            Case enuGraphPropID.enuShowAcrossTimeframes
                GetProperties = moSettings.bShowAcrossTimeframes
            Case Else
                GetProperties = 0
            End Select
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
        Dim sNativeInfo As String = String.Empty
        Try
            Select Case nPropID
            Case enuGraphPropID.enuLineStyle
                moSettings.lLineStyle = CInt(Value)
            Case enuGraphPropID.enuLineWidth
                moSettings.lLineWidth = CInt(Value)
            Case enuGraphPropID.enuColor
                moSettings.lColor = CInt(Value)
            Case enuGraphPropID.enuPointTime1
                ' Without a data provider a time cannot become a bar offset, so the new value is
                ' silently dropped.
                If moDP IsNot Nothing Then
                    mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
            Case enuGraphPropID.enuPointTime2
                If moDP IsNot Nothing Then
                    mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
            Case enuGraphPropID.enuPointValue1
                ' Prices are narrowed to Single, so very precise values lose digits.
                mfY1 = CSng(Value)
            Case enuGraphPropID.enuPointValue2
                mfY2 = CSng(Value)
            Case enuGraphPropID.enuTag
                moSettings.lTag = CInt(Value)
            Case enuGraphPropID.enuEnabled
                moSettings.bEnabled = CBool(Value)
            ' Accepted but ignored, matching the fixed value reported by GetProperties.
            Case enuGraphPropID.enuGripDragging

            Case enuGraphPropID.enuPCDChartZone
                moSettings.nChartZone = CType(Value, enuPCDChartZone)
            Case enuGraphPropID.enuPeriod
                moSettings.nPeriod = CType(Value, enuPeriodicity)
            Case enuGraphPropID.enuCompression
                moSettings.nCompression = CShort(Value)
            Case enuGraphPropID.enuTPExchange
                moSettings.sTPExchange = CStr(Value)
            Case enuGraphPropID.enuShowAcrossTimeframes
                moSettings.bShowAcrossTimeframes = CBool(Value)
            Case Else

            End Select
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overrides Function GetTag() As Object
        Dim sNativeInfo As String = String.Empty
        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Sub SetTag(ByVal Value As Object)
        Dim sNativeInfo As String = String.Empty
        Try
            moSettings.lTag = CInt(Value)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' The graph type comes from the settings object, not from this class.
                Type = CType(moSettings, CDrawSettingsBase).GraphType
            Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Selected = mbSelected
            Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

        Set(ByVal Value As Boolean)
            Dim bChanged As Boolean
            ' Selection marks are drawn only when the state actually flips, which avoids repeated
            ' drawing for repeated assignments.
            bChanged = (mbSelected <> Value)
            mbSelected = Value
            If bChanged Then
                DrawSelection()
            End If
        End Set
    End Property

    Public Overrides Function GetSettings() As Byte()
        Dim sNativeInfo As String = String.Empty
        Try
            ' An empty alert is not persisted at all, so callers get Nothing instead of a blob.
            If Me.IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If
            If moDP IsNot Nothing Then
                ' Dates are refreshed from bar offsets only while the provider shows the same
                ' timeframe the line was stored in. In any other timeframe the offsets would map
                ' to different dates, so the saved dates are kept.
                If (CType(moDP, CNSDPBase).Periodicity = CType(moSettings, CDrawSettingsTimeframeBase).nPeriod) AndAlso (CType(moDP, CNSDPBase).Compression = CType(moSettings, CDrawSettingsTimeframeBase).nCompression) Then
                    CType(moSettings, CDrawSettingsTimeframeBase).dX1 = ConvertTBOToDate(mfX1, moDP, CType(moSettings, CDrawSettingsTimeframeBase).bShowAcrossTimeframes, CType(moSettings, CDrawSettingsTimeframeBase).nPeriod, CType(moSettings, CDrawSettingsTimeframeBase).nCompression)
                    CType(moSettings, CDrawSettingsTimeframeBase).dX2 = ConvertTBOToDate(mfX2, moDP, CType(moSettings, CDrawSettingsTimeframeBase).bShowAcrossTimeframes, CType(moSettings, CDrawSettingsTimeframeBase).nPeriod, CType(moSettings, CDrawSettingsTimeframeBase).nCompression)
                End If
                ' Prices do not depend on the timeframe and are always copied back.
                CType(moSettings, CDrawSettingsTimeframeBase).fY1 = mfY1
                CType(moSettings, CDrawSettingsTimeframeBase).fY2 = mfY2
            End If

            ' The real-line flag is stored as a byte, and SetSettings treats any nonzero value as
            ' true.
            CType(moSettings, CDrawSettingsAlert).nRealLine = CByte(mbRealLine)

            GetSettings = CType(moSettings, CDrawSettingsBase).WriteToBinary()
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Sub SetSettings(ByVal Value As Byte())
        Dim sNativeInfo As String = String.Empty
        Try
            ' The whole blob replaces the settings first, and only then are the working
            ' coordinates derived from it.
            CType(moSettings, CDrawSettingsBase).LoadFromBinary(Value)
            mbRealLine = (CType(moSettings, CDrawSettingsAlert).nRealLine <> 0)
            ' Coordinates are restored only for an existing line with a provider and with both
            ' dates set, where an OLE date of 0 stands for no date. If the provider is not
            ' attached yet, Initialize performs the same conversion later.
            If mbRealLine And (moDP IsNot Nothing) And (CType(moSettings, CDrawSettingsTimeframeBase).dX1 <> Date.FromOADate(0)) And (CType(moSettings, CDrawSettingsTimeframeBase).dX2 <> Date.FromOADate(0)) Then
                mfX1 = ConvertDateToTBO(CType(moSettings, CDrawSettingsTimeframeBase).dX1, moDP, CType(moSettings, CDrawSettingsTimeframeBase).bShowAcrossTimeframes, CType(moSettings, CDrawSettingsTimeframeBase).nPeriod, CType(moSettings, CDrawSettingsTimeframeBase).nCompression)
                mfX2 = ConvertDateToTBO(CType(moSettings, CDrawSettingsTimeframeBase).dX2, moDP, CType(moSettings, CDrawSettingsTimeframeBase).bShowAcrossTimeframes, CType(moSettings, CDrawSettingsTimeframeBase).nPeriod, CType(moSettings, CDrawSettingsTimeframeBase).nCompression)
                mfY1 = CType(moSettings, CDrawSettingsTimeframeBase).fY1
                mfY2 = CType(moSettings, CDrawSettingsTimeframeBase).fY2
            End If
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' An alert counts as empty only with a provider attached and while it is not
                ' selected. It must also have a point at or left of bar 0, or both points
                ' coinciding. For example, X1=X2=5 with Y1=Y2=100 is empty, while X1=5, X2=6 is
                ' not.
                IsEmpty = (moDP IsNot Nothing) And (Not mbSelected) And ((mfX1 <= 0 Or mfX2 <= 0) Or (((mfX1 = mfX2) And (mfY1 = mfY2))))
            Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        Dim sNativeInfo As String = String.Empty
        Try
            ' The picture is stored even when no provider is given, but nothing else is set up in
            ' that case.
            moDP = oDP
            moPCD = oPicture
            If moDP Is Nothing Then
                Exit Sub
            End If

            ' A new alert takes its look from the picture's stored defaults, or only its color
            ' from the palette when there are none. Its timeframe is then taken from the provider.
            If mbRealLine = False Then
                Dim abySettings As Byte(), vArray As Object = Nothing
                If moPCD.GetDefaultSettings(enuGraphType.enuGraphTypeAlert, vArray) Then
                    abySettings = CType(vArray, Byte())
                    SetDefaultSettings(abySettings)
                    ' The value assigned here is not read again after this line.
                    vArray = abySettings
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphAlert)
                End If

                moSettings.nPeriod = CType(moDP, CNSDPBase).Periodicity
                moSettings.nCompression = CType(moDP, CNSDPBase).Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange

                ' New alerts start enabled and visible across timeframes.
                moSettings.bEnabled = True
                moSettings.bShowAcrossTimeframes = True
            Else
                ' A loaded line needs both dates to place its points. If either is unset, it falls
                ' back to a new line, so the next left click starts drawing it again.
                If CType(moSettings, CDrawSettingsTimeframeBase).dX1 <> Date.FromOADate(0) And CType(moSettings, CDrawSettingsTimeframeBase).dX2 <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(CType(moSettings, CDrawSettingsTimeframeBase).dX1, moDP, CType(moSettings, CDrawSettingsTimeframeBase).bShowAcrossTimeframes, CType(moSettings, CDrawSettingsTimeframeBase).nPeriod, CType(moSettings, CDrawSettingsTimeframeBase).nCompression)
                    mfX2 = ConvertDateToTBO(CType(moSettings, CDrawSettingsTimeframeBase).dX2, moDP, CType(moSettings, CDrawSettingsTimeframeBase).bShowAcrossTimeframes, CType(moSettings, CDrawSettingsTimeframeBase).nPeriod, CType(moSettings, CDrawSettingsTimeframeBase).nCompression)
                    mfY1 = CType(moSettings, CDrawSettingsTimeframeBase).fY1
                    mfY2 = CType(moSettings, CDrawSettingsTimeframeBase).fY2
                Else
                    mbRealLine = False
                End If
            End If
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            ' Both the picture and the provider are needed to convert coordinates for hit testing,
            ' and without them the function returns False.
            If moPCD Is Nothing Or moDP Is Nothing Then
                Exit Function
            End If

            Dim nSelect As enuSelect
            ' Endpoint boxes are turned off, so only a hit on the line itself counts. A line still
            ' being created reports a hit anywhere.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
            Delete = (nSelect <> enuSelect.enuSelectNone)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sNativeInfo As String = String.Empty
        Try
            Dim x As Single, y As Single
            Dim nScale As Integer
            Dim nSavedDrawMode As enuPCDDrawMode

            If moPCD Is Nothing Or moDP Is Nothing Then
                Exit Sub
            End If

            ' The viewport is cached so MouseMove and MouseUp can redraw without being given it
            ' again.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Selection marks are drawn before the degenerate check, so a selected zero-length
            ' line still shows its boxes.
            If mbSelected Then
                DrawSelection()
            End If

            ' With both points equal there is no segment to draw. This is the state just after the
            ' first click on a new alert.
            If (mfX1 = mfX2) And (mfY1 = mfY2) Then
                Exit Sub
            End If

            nSavedDrawMode = moPCD.DrawMode
            nScale = moPCD.DrawScale
            moPCD.DrawScale = mlScale
            ' During a drag the line is drawn with XOR, so drawing it twice in the same place
            ' restores the background. That is how MouseMove erases the old position.
            moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = CType(moSettings.lLineStyle, enuLineStyle)
            moPCD.LineWidth = CShort(moSettings.lLineWidth)

            ' The alert is drawn as a solid segment in its own color.
            MyBase.DrawTrendLine(enuGraphType.enuGraphTypeSegment, moPCD, fOri_X, fOri_Y, fWidth, fHeight, mfX1, mfY1, mfX2, mfY2, enuLineStyle.enuLineStyleSolid, moSettings.lColor)

            ' The icon is left out while dragging, so the XOR erase and redraw only has to handle
            ' the line.
            If Not mbMouseIn Then
                ' The icon is anchored in device pixels three pixels to the right of the first
                ' point. DrawScale is reset to 0 before the icon is drawn with those coordinates.
                x = Fix(moPCD.XUserToDev(mfX1, mlScale) + 3)
                y = Fix(moPCD.YUserToDev(mfY1, mlScale))
                moPCD.DrawScale = 0
                InitTexture(moPCD, mlAlertTexture)
                ' Enabled and disabled alerts use different regions of the same 16 by 16 texture.
                If moSettings.bEnabled Then
                    moPCD.Texture(mlAlertTexture, -1, 0.015625, 0.015625, 0.515625, 0.515625, 0, 0, x, y, 16, 16)
                Else
                    moPCD.Texture(mlAlertTexture, -1, 0.515625, 0.015625, 1, 0.515625, 0, 0, x, y, 16, 16)
                End If
            End If

            ' The draw mode is restored from the saved value, but the scale is left at 0 rather
            ' than at the value read before drawing.
            moPCD.DrawScale = 0
            moPCD.DrawMode = nSavedDrawMode
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            Dim nSelect As enuSelect

            ' The viewport is cached before the null checks, so it is updated even when the call
            ' exits early.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If (moPCD Is Nothing) Or (moDP Is Nothing) Then
                Exit Function
            End If

            ' A drag left open, for example by a missed button release, is finished first so that
            ' its XOR image is erased and any change is reported.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            ' Endpoint boxes take part in this hit test, so a click near a point grabs that point
            ' instead of the whole line.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, True)

            If 0 <> (nButton And enuMouseButtons.enuLeftButton) Then
                ' Snapshot of the coordinates before the drag, which MouseUp compares with the
                ' final ones to decide whether to report a change.
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2

                mnSelect = nSelect
                ' A drag starts only when the click hit the line, and MouseMove and MouseUp do
                ' nothing while this is False.
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
                ' The click is kept in user units as the anchor from which MouseMove measures
                ' whole-line moves.
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' For a new alert, DoSelection above returned Point2. Both points collapse onto
                ' the click, so the drag that follows stretches the second point away from the
                ' first.
                If mbRealLine = False Then
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If

            MouseDown = (nSelect <> enuSelect.enuSelectNone)
            ' Setting Selected draws or clears the selection marks when the state changes.
            Selected = (nSelect <> enuSelect.enuSelectNone)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim x As Single, y As Single
        Dim sNativeInfo As String = String.Empty
        Dim bMagnet As Boolean
        Try
            ' Moves are ignored unless a drag began in MouseDown and the drawing surface is still
            ' available.
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then
                Exit Function
            End If

            MouseMove = True
            ' Redrawing in XOR mode at the old position erases the line before it is moved.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Price snapping applies only when one endpoint is dragged, not when the whole line is
            ' moved.
            bMagnet = moPCD.PriceMagnet And ((mnSelect = enuSelect.enuSelectPoint1) Or (mnSelect = enuSelect.enuSelectPoint2))
            moPCD.PointDevToUser(fX, fY, x, y, bMagnet, mlScale)
            moPCD.DrawScale = 0

            Select Case mnSelect
            Case enuSelect.enuSelectPoint1
                mfX1 = x
                mfY1 = y
            Case enuSelect.enuSelectPoint2
                mfX2 = x
                mfY2 = y
            ' A whole-line move shifts both points by the pointer's travel since the last event.
            ' With the anchor at x=10 and the pointer now at x=12, both x values grow by 2.
            Case enuSelect.enuSelectAll
                mfX1 = (mfX1 + (x - mfX))
                mfY1 = (mfY1 + (y - mfY))
                mfX2 = (mfX2 + (x - mfX))
                mfY2 = (mfY2 + (y - mfY))
            Case Else
            End Select
            ' The second point may not lie left of the first. Dragging it to x=3 while X1 is 5
            ' leaves X2 at 5.
            If mfX2 < mfX1 Then
                mfX2 = mfX1
            End If
            ' The anchor moves along with the pointer, so the next delta is measured from here.
            mfX = x
            mfY = y

            ' Draws the line at its new position, still in XOR mode.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then
                Exit Function
            End If

            ' This call runs while the drag flag is still set, so it erases the XOR image. The
            ' flag is cleared only after it.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False
            ' The x values are rounded to whole bar offsets, for example 7.6 to 8. Math.Round
            ' rounds halves to even, so 2.5 becomes 2. Prices are left as they are.
            mfX1 = CSng(Math.Round(mfX1))
            mfX2 = CSng(Math.Round(mfX2))

            ' With the drag flag cleared, the line is drawn for good with the copy pen and with
            ' its icon.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mnSelect = enuSelect.enuSelectNone
            ' The picture is told about the change only when some coordinate differs from the
            ' MouseDown snapshot. A plain click therefore produces no change notice.
            If (mfX1Orig <> mfX1) Or (mfX2Orig <> mfX2) Or (mfY1Orig <> mfY1) Or (mfY2Orig <> mfY2) Then
                moPCD.GraphChange(Me)
            End If

            MouseUp = True
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            Dim nWndForm As frmTrendLineSet
            nWndForm = New frmTrendLineSet()
            ' The shared trend line dialog edits this alert through the picture, and only the
            ' window title is specific to alerts.
            nWndForm.Initialize(Me, moPCD)

            CType(nWndForm, Form).Text = TL("Alert Settings")
            CType(nWndForm, Form).ShowDialog()

            ' The result reflects whether the dialog changed anything, and the form is disposed
            ' after the modal dialog closes.
            DoSettings = nWndForm.SettingsChanged
            nWndForm.Dispose()
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim tp2 As TypePoint, tp3 As TypePoint
        Dim sNativeInfo As String = String.Empty
        Try
            ' A reversed date range is swapped, so callers may pass the bounds in either order.
            If (dMinX > dMaxX) Then
                Dim dTemp As Date
                dTemp = dMinX
                dMinX = dMaxX
                dMaxX = dTemp
            End If

            '' Check out Min /Max-Values
            Dim tpMin As TypePoint, tpMax As TypePoint
            ' The box spanned by the two given points, in bar offsets and prices, is the area
            ' tested below.
            tpMin.dX = Math.Min(fX1, fX2)
            tpMin.dY = Math.Min(fY1, fY2)
            tpMax.dX = Math.Max(fX1, fX2)
            tpMax.dY = Math.Max(fY1, fY2)

            Dim tp0 As TypePoint, tp1 As TypePoint
            With CType(moSettings, CDrawSettingsAlert)

                '' Conventional check for performance if whole picture is not visible
                If ((.dX1 < dMinX) And (.dX2 < dMinX)) Or ((.dX1 > dMaxX) And (.dX2 > dMaxX)) Then
                    IsOutdated = True
                    Exit Function
                End If

                ' Without a positive compression the stored timeframe cannot be converted, so the
                ' line is treated as outdated.
                If .nCompression <= 0 Then
                    IsOutdated = True
                    Exit Function
                End If

                '' Calculate Timeframe_dX/0-Positions
                If .bShowAcrossTimeframes Then
                    tp0.dX = oDP.ConvertDateToTBO(.dX1, CType(oDP, CNSDPBase).Periodicity, CType(oDP, CNSDPBase).Compression)
                    tp0.dY = .fY1
                    tp1.dX = oDP.ConvertDateToTBO(.dX2, CType(oDP, CNSDPBase).Periodicity, CType(oDP, CNSDPBase).Compression)
                    tp1.dY = .fY2
                Else
                    tp0.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    tp0.dY = .fY1
                    tp1.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    tp1.dY = .fY2
                End If

                '' Now check timeframe_dx-Values
                Dim f1InRect As Boolean, f2InRect As Boolean
                f1InRect = PointInRect(tp0, tpMin, tpMax, True)
                f2InRect = PointInRect(tp1, tpMin, tpMax, True)

                '' If one of the points is visible, the line is not outdated
                If f1InRect Or f2InRect Then
                    IsOutdated = False
                    Exit Function
                End If
            End With

            '' Now only the case is possible that none of the points is visible
            '' -> Either both points are out of picture or one point is out (same timeframe)
            '' Conventional check can be very time-consuming!!!
            '' If one point is out
            If Not IntersectLineRect(tp0, tp1, tpMin, tpMax, tp2, tp3) Then
                ' If the line belongs to another timeframe it is kept, since it is not judged from
                ' this view. Only a miss in its own timeframe marks it outdated.
                If (moSettings.nPeriod <> CType(oDP, CNSDPBase).Periodicity) OrElse (moSettings.nCompression <> CType(oDP, CNSDPBase).Compression) Then
                    IsOutdated = False
                    Exit Function
                End If
                IsOutdated = True
                Exit Function
            End If

            ' The stored line is replaced by the part that crosses the box. The crossing x values
            ' are rounded to whole bars by CInt before they are turned back into dates.
            With moSettings
                '' Line intersects visible rectangle area
                '' If line is shown across timeframes, be sure to resynchronize. If not, retrieve converted values
                If .bShowAcrossTimeframes Then
                    .dX1 = oDP.ConvertTBOToDate(CInt(tp2.dX), CType(oDP, CNSDPBase).Periodicity, CType(oDP, CNSDPBase).Compression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(tp3.dX), CType(oDP, CNSDPBase).Periodicity, CType(oDP, CNSDPBase).Compression)
                Else
                    .dX1 = oDP.ConvertTBOToDate(CInt(tp2.dX), .nPeriod, .nCompression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(tp3.dX), .nPeriod, .nCompression)
                End If
                .fY1 = CSng(tp2.dY)
                .fY2 = CSng(tp3.dY)

            End With
            IsOutdated = False
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Only color, line style and width are taken from the default blob, and the alert's points and
    ''' timeframe stay untouched.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings As Byte())
        Dim oSettings As CDrawSettingsAlert
        oSettings = New CDrawSettingsAlert
        CType(oSettings, CDrawSettingsBase).LoadFromBinary(abySettings)
        With moSettings
            .lColor = oSettings.lColor
            .lLineStyle = oSettings.lLineStyle
            .lLineWidth = oSettings.lLineWidth
        End With
    End Sub


#Region "Implementation Drawing"

    '' Draws selection marks
    Private Sub DrawSelection()
        Dim x1 As Single, y1 As Single, x2 As Single, y2 As Single
        Dim nSavedDrawMode As enuPCDDrawMode
        Dim nSavedLineStyle As enuLineStyle
        Dim nSavedLineWidth As Short
        Dim nSavedScale As Object   '' necessary in VB5

        ' Endpoints are converted to device pixels so the marks keep a fixed pixel size at any
        ' zoom level.
        x1 = moPCD.XUserToDev(mfX1, mlScale)
        y1 = moPCD.YUserToDev(mfY1, mlScale)
        x2 = moPCD.XUserToDev(mfX2, mlScale)
        y2 = moPCD.YUserToDev(mfY2, mlScale)

        nSavedDrawMode = moPCD.DrawMode
        nSavedLineStyle = moPCD.LineStyle
        nSavedLineWidth = moPCD.LineWidth
        nSavedScale = moPCD.DrawScale

        ' Marks are drawn in XOR mode during a drag so they cancel out like the line does.
        ' Otherwise they are drawn with the copy pen.
        moPCD.DrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        moPCD.DrawScale = 0
        ' Each endpoint gets a box reaching three pixels in every direction, drawn in a color
        ' derived from the background.
        moPCD.Line(enuLineFlags.B, x1 - 3, y1 - 3, x1 + 3, y1 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, x2 - 3, y2 - 3, x2 + 3, y2 + 3, HighLightColor(moPCD.BackColor))

        ' Style, width and draw mode are restored, but the scale is left at 0 instead of the saved
        ' value.
        moPCD.LineStyle = nSavedLineStyle
        moPCD.LineWidth = nSavedLineWidth
        moPCD.DrawMode = nSavedDrawMode
        moPCD.DrawScale = 0
    End Sub
    '' Enumeration represents selection-mode
    Private Enum enuSelect
        ''' <summary>
        ''' None means a miss. Point1 and Point2 drag one endpoint, and All moves the whole line.
        ''' </summary>
        enuSelectNone = 0
        enuSelectPoint1 = 1
        enuSelectPoint2 = 2
        enuSelectAll = 3
    End Enum

    ''' <summary>
    ''' Drawing surface and coordinate converter, set in Initialize, and needed by every drawing and
    ''' hit-test path.
    ''' </summary>
    Private moPCD As IOTPicture
    ''' <summary>
    ''' Texture handle passed to InitTexture before each icon draw.
    ''' </summary>
    Private mlAlertTexture As Integer
    ''' <summary>
    ''' False means the alert has no placed points yet. The first left click in MouseDown then
    ''' creates the line at the pointer.
    ''' </summary>
    Private mbRealLine As Boolean   '' a flag to determine if there is a line or if we simply use the mouse movement to draw the line.

    '' contains copies from settings for improved access and recalculation
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Part being dragged, set in MouseDown and reset to None in MouseUp.
    ''' </summary>
    Private mnSelect As enuSelect
    Private mbSelected As Boolean
    ''' <summary>
    ''' Working coordinates, with x as a bar offset from the provider and y as a price. These are
    ''' the values drawn and dragged.
    ''' </summary>
    Private mfX1 As Single, mfX2 As Single
    Private mfY1 As Single, mfY2 As Single
    ''' <summary>
    ''' Coordinates saved at MouseDown, used by MouseUp to tell whether anything moved.
    ''' </summary>
    Private mfX1Orig As Single, mfX2Orig As Single
    Private mfY1Orig As Single, mfY2Orig As Single
    ''' <summary>
    ''' Last pointer position in user units, the reference for whole-line moves.
    ''' </summary>
    Private mfX As Single, mfY As Single
    ''' <summary>
    ''' Viewport from the last Draw or MouseDown, reused when the mouse handlers redraw.
    ''' </summary>
    Private mfOri_X As Single, mfOri_Y As Single
    Private mfWidth As Single, mfHeight As Single

    '' Contains Type and Owner of selected object and the last recently drawn picture
    Private moSettings As New CDrawSettingsAlert
#End Region

#Region "Selection"

    Private Function DoSelection(ByVal x As Single,
                                 ByVal y As Single,
                                 ByVal fOri_X As Single,
                                 ByVal fOri_Y As Single,
                                 ByVal fWidth As Single,
                                 ByVal fHeight As Single,
                                 Optional ByRef bBoxes As Boolean = True) As enuSelect
        ' Stays None when the point falls outside the region tested below, and that is the default
        ' result.
        Dim nSelect As enuSelect = enuSelect.enuSelectNone
        Dim x1 As Single, x2 As Single, Rx1 As Single, Rx2 As Single
        Dim y1 As Single, y2 As Single, Ry1 As Single, Ry2 As Single

        ' A line that has not been placed counts as a hit on its second point, so the first click
        ' starts creating it.
        If Not mbRealLine Then
            Return enuSelect.enuSelectPoint2
        End If

        x1 = moPCD.XUserToDev(mfX1, mlScale)
        y1 = moPCD.YUserToDev(mfY1, mlScale)

        x2 = moPCD.XUserToDev(mfX2, mlScale)
        y2 = moPCD.YUserToDev(mfY2, mlScale)

        ' The region runs from the first point, less three pixels, to the viewport edge in the
        ' direction of the second point, on each axis. With x1=100, x2=150, fOri_X=0 and
        ' fWidth=500, x must lie between 97 and 500.
        Rx1 = CSng(IIf(x2 > x1, x1 - 3, fOri_X))
        Rx2 = CSng(IIf(x2 > x1, fOri_X + fWidth, x1 + 3))
        Ry1 = CSng(IIf(y2 > y1, y1 - 3, fOri_Y))
        Ry2 = CSng(IIf(y2 > y1, fOri_Y + fHeight, y1 + 3))

        If Not ((x >= Rx1) And (x <= Rx2) And ((y >= Ry1) And (y <= Ry2))) Then
            Exit Function
        End If

        ' Endpoint boxes are tested only when asked for, and the first point wins where the two
        ' boxes overlap. A click within three pixels of a point on both axes grabs that point.
        If (bBoxes) And (Math.Abs(x - x1) <= 3) And (Math.Abs(y - y1) <= 3) Then
            nSelect = enuSelect.enuSelectPoint1
        ElseIf (bBoxes) And (Math.Abs(x - x2) <= 3) And (Math.Abs(y - y2) <= 3) Then
            nSelect = enuSelect.enuSelectPoint2
        ElseIf PointOnLine(x, y, x1, y1, x2, y2, 4) Then    'Hittolerance
            nSelect = enuSelect.enuSelectAll
        End If

        DoSelection = nSelect

    End Function

#End Region
End Class
