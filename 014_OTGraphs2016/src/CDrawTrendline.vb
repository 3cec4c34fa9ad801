Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Trend line drawing tool exposed to COM. It keeps its endpoints as bar offsets and values, and
''' saves them as dates and prices.
''' </summary>
<ComClass("9C2D5568-46D2-41D8-A2F2-B07F91721DB2", "7445DD59-8DDD-435C-966F-27888492153F")>
Public Class CDrawTrendline
    Inherits CGraphBase

#Region "Private Variables"
    ''' <summary>
    ''' Which part of the line a click hit, and therefore what a drag moves.
    ''' </summary>
    Private Enum enuSelect As Integer
        enuSelectNone = 0
        enuSelectPoint1 = 1
        enuSelectPoint2 = 2
        enuSelectAll = 3
    End Enum

    Private moPCD As DrasaDex.IOTPicture             'Picture control used for drawing
    Private mlAlertTexture As Int32
    ''' <summary>
    ''' False until the first left click places the line, or after a load whose dates are unset.
    ''' </summary>
    Private mbRealLine As Boolean               'Includes level results in settings
    Private mbMouseIn As Boolean
    Private mnSelect As enuSelect               'The currently selected value
    Private mbSelected As Boolean               'The mouse is within the control
    ''' <summary>
    ''' X values are bar offsets from ConvertDateToTBO, and MouseUp rounds them to whole bars. Y
    ''' values are in chart user units.
    ''' </summary>
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfY1 As Single
    Private mfY2 As Single
    ''' <summary>
    ''' Endpoint values captured at MouseDown for change detection in MouseUp.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    ''' <summary>
    ''' The last drag position in user units. Whole-line moves add the difference from this
    ''' position.
    ''' </summary>
    Private mfX As Single                       'Current X location of the mouse
    Private mfY As Single                       'Current Y location of the mouse
    ''' <summary>
    ''' Plot geometry cached by Draw and MouseDown for later redraws.
    ''' </summary>
    Private mfOri_X As Single                   'Graph drawing origin X values
    Private mfOri_Y As Single                   'Graph drawing origin Y values
    Private mfWidth As Single                   'Graph drawing height and width
    Private mfHeight As Single
    Private moSettings As New CDrawSettingsTrendline    'Graph settings
#End Region

#Region "Methods That Need An IOTGraph Wrapper For COM"
    'Return a descriptive name for the graph
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try

                Dim sTmp As String = "CDrawTrendLine: "

                ' The symbol is appended only when a data provider is attached.
                If moDP IsNot Nothing Then sTmp = sTmp & moDP.Symbol

                Name = sTmp

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    '   Get properties from the graph
    Public Overrides Function GetProperties(nPropId As Short) As Object

        Dim sNativeInfo As String = String.Empty

        Try

            Select Case nPropId

                Case enuTrendlineProp.enuLinePropStyle                ' get the line style that's stored in the graph's settings 
                    GetProperties = moSettings.lLineStyle

                Case enuTrendlineProp.enuLinePropWidth                'get the line width that's stored in the graph's settings 
                    GetProperties = moSettings.lLineWidth

                Case enuTrendlineProp.enuLinePropColor                'get the line color that's stored in the graph's settings 
                    GetProperties = moSettings.lColor

                Case enuTrendlineProp.enuLinePropDate1                'get the upper-left corner point of the trend line, as a datetime value
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        ' Without a data provider the current time is returned instead of a
                        ' converted date.
                        GetProperties = Now
                    End If

                Case enuTrendlineProp.enuLinePropDate2                'get the lower-right corner point of the trend line, as a datetime value
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If

                Case enuTrendlineProp.enuLinePropPrice1                'get the value of the upper-left corner of the trend line
                    GetProperties = mfY1

                Case enuTrendlineProp.enuLinePropPrice2                'get the value of the lower-right corner of the trend line
                    GetProperties = mfY2

                Case enuTrendlineProp.enuLinePropTag                'generic value
                    GetProperties = CType(moSettings.lTag, Object)

                Case enuTrendlineProp.enuLinePropAlert                'Does this graph have an alert associated with it?
                    GetProperties = CType(moSettings.bAlert, Object)

                Case 109                'determines if the graph is enabled. Original purpose was to disable the line while leaving it on the chart
                    GetProperties = CType(moSettings.bEnabled, Object)

                Case CDrawSettingsBase.enuGraphPropID.enuType              'get the type of graph this is
                    GetProperties = moSettings.GraphType

                Case CDrawSettingsBase.enuGraphPropID.enuChartZone              'get the chart zone that the graph is on (if drawn on a chart
                    GetProperties = moSettings.nChartZone

                Case CDrawSettingsBase.enuGraphPropID.enuPeriod              'get the periodicty that's associated with the graph
                    GetProperties = moSettings.nPeriod

                Case CDrawSettingsBase.enuGraphPropID.enuCompression              'get the compression that's associated with the graph
                    GetProperties = moSettings.nCompression

                Case CDrawSettingsBase.enuGraphPropID.enuTPExchange              'get the exchange
                    GetProperties = moSettings.sTPExchange

                Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeframes              'get the showacrosstimeframes setting
                    GetProperties = CType(moSettings.bShowAcrossTimeframes, Object)

                Case Else
                    ' Unknown ids return 0.
                    GetProperties = CType(0, Object)

            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    'set the properties on the graph
    Public Overrides Sub SetProperties(nPropID As Short, Value As Object)

        Dim sNativeInfo As String = String.Empty
        Dim bCallChange As Boolean

        Try

            Select Case nPropID

                Case enuTrendlineProp.enuLinePropStyle                'set the line style that's saved in the graph's settings
                    moSettings.lLineStyle = CType(Value, Int32)

                Case enuTrendlineProp.enuLinePropWidth                'set the line width
                    moSettings.lLineWidth = CType(Value, Int32)

                Case enuTrendlineProp.enuLinePropColor                'set the line color
                    moSettings.lColor = CType(Value, Int32)

                Case enuTrendlineProp.enuLinePropDate1                'set the first point of the trend line from a datetime value
                    ' Without a data provider the date is ignored and mfX1 is left unchanged.
                    If moDP IsNot Nothing Then mfX1 = ConvertDateToTBO(CType(Value, DateTime), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)

                Case enuTrendlineProp.enuLinePropDate2                'set the second point of the trend line from a datetime value
                    If moDP IsNot Nothing Then mfX2 = ConvertDateToTBO(CType(Value, DateTime), moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)

                Case enuTrendlineProp.enuLinePropPrice1
                    mfY1 = CType(Value, Single)

                Case enuTrendlineProp.enuLinePropPrice2
                    mfY2 = CType(Value, Single)

                Case enuTrendlineProp.enuLinePropTag
                    moSettings.lTag = CType(Value, Int32)

                Case enuTrendlineProp.enuLinePropAlert
                    moSettings.bAlert = CType(Value, Boolean) : bCallChange = True

                Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeframes
                    moSettings.bShowAcrossTimeframes = CType(Value, Boolean) : bCallChange = True

                Case 109
                    moSettings.bEnabled = CType(Value, Boolean)

                Case CDrawSettingsBase.enuGraphPropID.enuType              'set the type of graph this is
                    moSettings.GraphType = CType(Value, DrasaDex.enuGraphType)

                Case CDrawSettingsBase.enuGraphPropID.enuChartZone              'set the chart zone
                    moSettings.nChartZone = CType(Value, Byte)

                Case CDrawSettingsBase.enuGraphPropID.enuPeriod              'set the periodicity associated with the graph
                    moSettings.nPeriod = CType(Value, DrasaDex.enuPeriodicity)

                Case CDrawSettingsBase.enuGraphPropID.enuCompression              'set the compression associated with the graph
                    moSettings.nCompression = CType(Value, Short)

                Case CDrawSettingsBase.enuGraphPropID.enuTPExchange              'set the exchange
                    moSettings.sTPExchange = CType(Value, String)

            End Select

            ' Only alert and cross-timeframe changes notify the picture. Point and appearance
            ' changes made through this method raise no GraphChange.
            If bCallChange And moPCD IsNot Nothing Then moPCD.GraphChange(Me)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

#End Region

#Region "Standard Methods and Functions"
    'set/get the generic value set in tag
    Public Overrides Function GetTag() As Object
        Dim sNativeInfo As String = String.Empty
        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Sub SetTag(Value As Object)
        Dim sNativeInfo As String = String.Empty
        Try
            moSettings.lTag = CType(Value, Int32)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    'get the type of graph
    Public Overrides ReadOnly Property Type() As DrasaDex.enuGraphType
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Type = moSettings.GraphType
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    'Determine if the given graph is selected
    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Selected = mbSelected
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(Value As Boolean)
            Dim bChanged As Boolean
            bChanged = (mbSelected <> Value)
            mbSelected = Value
            ' DrawSelection runs only when the line changes to selected. Deselecting draws nothing
            ' here.
            If bChanged And mbSelected Then DrawSelection()
        End Set
    End Property

    'get settings in binary form
    Public Overrides Function GetSettings() As Byte()

        Dim sNativeInfo As String = String.Empty

        Try

            ' An empty line returns Nothing, so callers must handle a missing byte array.
            If Me.IsEmpty Then Exit Function

            If moDP IsNot Nothing Then

                'the chart could have changed the period by setting scope and the moSettings wouldn't be updated
                If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then
                    ' Dates are rebuilt from the bar positions when the chart shows the line's own
                    ' timeframe (as the other tools do). Otherwise the stored dates are written as
                    ' they stand.
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If

                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2

            End If

            ' CByte(True) is 255. SetSettings reads any nonzero value back as True.
            moSettings.nRealLine = CByte(mbRealLine)
            GetSettings = moSettings.WriteToBinary

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    'set settings using binary setting retrieved from GetSettings
    Public Overrides Sub SetSettings(Value As Byte())

        Dim sNativeInfo As String = String.Empty

        Try

            moSettings.LoadFromBinary(Value)
            mbRealLine = CBool(moSettings.nRealLine)

            ' Points are restored only for a placed line with both dates set. The zero OLE date
            ' marks a date as unset. If no data provider is attached yet, Initialize does this
            ' conversion later.
            If mbRealLine And moDP IsNot Nothing And moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    'is the graph empty based on it's current settings
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' The line counts as empty only when a data provider is attached and the line is
                ' not selected. It is then empty if either X is at or before bar 0, or if it has
                ' collapsed to a single point on a chart whose timeframe passes the check below.
                Dim bPerCountCheck As Boolean = False

                If moDP IsNot Nothing And moSettings IsNot Nothing Then

                    If Not moDP.Period.TimeBased Then

                        bPerCountCheck = moDP.Periodicity <> moSettings.nPeriod Or moDP.Compression <> moSettings.nCompression

                    Else

                        ' And binds tighter than Or. This is true when the chart's periodicity
                        ' value is higher than the line's, or the periodicity is the same and the
                        ' compression is higher.
                        bPerCountCheck = moDP.Periodicity > moSettings.nPeriod Or _
                                        moDP.Periodicity = moSettings.nPeriod And moDP.Compression > moSettings.nCompression

                    End If

                End If

                'graph is only empty when we are changing graph types and it is mbRealLine
                IsEmpty = (moDP IsNot Nothing) And Not mbSelected And _
                            (mfX1 <= 0 Or mfX2 <= 0 Or (Not bPerCountCheck And mfX1 = mfX2 And mfY1 = mfY2))

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    'The graph is being initialized
    Public Overrides Sub Initialize(oPicture As DrasaDex.IOTPicture, oGraphManager As DrasaDex.IOTGraphManager, oDP As DrasaDex.COTDPBase)

        Dim sNativeInfo As String = String.Empty
        Dim oSettings As Object
        Dim abySettingsTemplate() As Byte

        Try

            moDP = oDP
            moPCD = oPicture

            ' moDP and moPCD are stored even when there is no data. Without data, the settings are
            ' left untouched.
            If moDP Is Nothing Then Exit Sub

            ' A new line takes its appearance from the picture's template, or else from the weak
            ' trendline palette colour. It is tied to the timeframe and exchange of the chart it
            ' is drawn on.
            If mbRealLine = False Then

                If moPCD.GetDefaultSettings(moSettings.GraphType, oSettings) Then
                    abySettingsTemplate = CType(oSettings, Byte())
                    SetDefaultSettings(abySettingsTemplate)
                    oSettings = abySettingsTemplate

                Else

                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)

                End If

                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
                moSettings.bEnabled = True

            Else

                ' A placed line with an unset date falls back to unplaced, so the next left click
                ' places it again.
                If moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, CInt(moSettings.nPeriod), moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                Else
                    mbRealLine = False
                End If

            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    'Given the coordinates of a click/selection begin deletion process
    Public Overrides Function Delete(fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try

            ' The hit test skips the endpoint boxes, so only a hit on the line body, or an
            ' unplaced line, returns True.
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            Delete = (DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) <> enuSelect.enuSelectNone)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    'Begin/continue drawing
    Public Overrides Sub Draw(fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, nStartRec As Int32, nEndRec As Int32)

        Dim sNativeInfo As String = String.Empty

        Try

            Dim Texture_X1 As Single, Texture_Y1 As Single

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub

            ' The geometry is cached so that MouseMove and MouseUp can redraw with the same
            ' layout.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If mbSelected Then DrawSelection()

            ' A line of zero length is not drawn. Only the selection boxes above may appear.
            If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub

            'Save original Draw information
            Dim nOldDrawMode As enuPCDDrawMode = moPCD.DrawMode
            Dim nLineStyle As enuLineStyle = CType(moSettings.lLineStyle, enuLineStyle)

            ' Dragging draws with the XOR pen, so drawing the same line twice restores the pixels
            ' under it. MouseMove and MouseUp rely on this to erase the old position before the
            ' coordinates change.
            moPCD.DrawMode = DirectCast(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)   'Set Draw Mode based on tool being used
            moPCD.DrawScale = mlScale               'Set draw scale based on tool currently being used
            moPCD.ForeColor = moSettings.lColor     'Get color from settings
            moPCD.LineStyle = nLineStyle            'Get line style from settings
            moPCD.LineWidth = CShort(moSettings.lLineWidth)

            'Draw the trendline
            MyBase.DrawTrendLine(moSettings.GraphType, moPCD, fOri_X, fOri_Y, fWidth, fHeight, mfX1, mfY1, mfX2, mfY2, nLineStyle, moSettings.lColor)

            'Add an alert indicator if alert is set for the graph
            If Not mbMouseIn And moSettings.bAlert Then
                ' Fix truncates toward zero. The 16x16 alert icon is placed 4 device pixels right
                ' of the first point and 1 pixel below it.
                Texture_X1 = Fix(moPCD.XUserToDev(mfX1, mlScale) + 3 + 1)
                Texture_Y1 = Fix(moPCD.YUserToDev(mfY1, mlScale) + 1)
                ' DrawScale 0 makes the texture coordinates device pixels, matching the XUserToDev
                ' results above.
                moPCD.DrawScale = 0
                InitTexture(moPCD, mlAlertTexture)
                ' The texture source spans U 1/64 to 33/64 when enabled and 33/64 to 1 when
                ' disabled. V spans 1/64 to 33/64 in both cases.
                If moSettings.bEnabled Then
                    moPCD.Texture(mlAlertTexture, -1, 1 / 64, 1 / 64, 33 / 64, 33 / 64, 0, 0, Texture_X1, Texture_Y1, 16, 16)
                Else
                    moPCD.Texture(mlAlertTexture, -1, 33 / 64, 1 / 64, 1, 33 / 64, 0, 0, Texture_X1, Texture_Y1, 16, 16)
                End If
            End If

            moPCD.DrawMode = nOldDrawMode

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Overrides Function MouseDown(nButton As DrasaDex.enuMouseButtons, nShift As DrasaDex.enuKeyMasks, fX As Single, _
                                        fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try

            Dim nSelect As enuSelect

            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag still in progress is finished first, so its final position is erased,
            ' rounded, redrawn and reported before the new hit test.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            'Determine what type of object has been chosen
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, True)

            'If left mouse button then begin drawing
            If (nButton And DrasaDex.enuMouseButtons.enuLeftButton) <> 0 Then
                ' Snapshot of the points before the drag. MouseUp raises GraphChange only if a
                ' coordinate differs from this snapshot, and a change caused only by bar rounding
                ' still counts.
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mnSelect = nSelect
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' An unplaced line takes this click as both endpoints. DoSelection ran before
                ' mbRealLine was set and returned enuSelectPoint2, so the drag that follows
                ' stretches the second point away from the first.
                If Not mbRealLine Then
                    mbRealLine = True
                    mfX1 = mfX : mfX2 = mfX : mfY1 = mfY : mfY2 = mfY
                    ' A dashed horizontal line keeps its second X pinned to the right edge of the
                    ' plot area.
                    If moSettings.GraphType = enuGraphType.enuGraphTypeDashedHLine Then
                        mfX2 = moPCD.XDevToUser(fOri_X + fWidth, mlScale)
                    End If
                End If
            End If

            MouseDown = (nSelect <> enuSelect.enuSelectNone)
            Me.Selected = (nSelect <> enuSelect.enuSelectNone)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Overrides Function MouseMove(nButton As DrasaDex.enuMouseButtons, nShift As DrasaDex.enuKeyMasks, fX As Single, _
                                        fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty
        Dim fnewX As Single, fnewY As Single, bMagnetSet As Boolean

        Try

            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            'Erase the old trendline
            MouseMove = True
            ' This runs while mbMouseIn is still True and uses the geometry cached by the last
            ' draw, so the XOR pen erases the line at its old coordinates. The second Draw below
            ' paints the new position.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' The price magnet applies only to endpoint drags. Moving the whole line keeps the
            ' offset between its points unchanged.
            bMagnetSet = (moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2))
            moPCD.PointDevToUser(fX, fY, fnewX, fnewY, bMagnetSet, mlScale)

            'Change the selected portion of the line.  If moving the whole line then
            'move both start and end points.
            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = fnewX
                    mfY1 = fnewY

                    ' For a dashed horizontal line the second point follows the first point's
                    ' price, and its X stays at the right edge.
                    If moSettings.GraphType = enuGraphType.enuGraphTypeDashedHLine Then
                        mfY2 = mfY1
                        mfX2 = moPCD.XDevToUser(fOri_X + fWidth, mlScale)
                    End If

                Case enuSelect.enuSelectPoint2
                    mfX2 = fnewX
                    mfY2 = fnewY

                    ' For a dashed horizontal line the first point follows this price. X2 is
                    ' forced back to the right edge, so this point can only move vertically.
                    If moSettings.GraphType = enuGraphType.enuGraphTypeDashedHLine Then
                        mfY1 = mfY2
                        mfX2 = moPCD.XDevToUser(fOri_X + fWidth, mlScale)
                    End If

                ' Both points move by the distance since the last mouse position. For example, if
                ' mfX was 10 and fnewX is 12, both X values shift by +2. mfX is then updated so
                ' the next move starts from 12.
                Case enuSelect.enuSelectAll
                    mfX1 = mfX1 + (fnewX - mfX)
                    mfY1 = mfY1 + (fnewY - mfY)
                    mfX2 = mfX2 + (fnewX - mfX)
                    mfY2 = mfY2 + (fnewY - mfY)
            End Select
            mfX = fnewX : mfY = fnewY

            'Draw the graph with current values
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Overrides Function MouseUp(nButton As DrasaDex.enuMouseButtons, nShift As DrasaDex.enuKeyMasks, fX As Single, _
                                      fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try

            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            'Use default drawing procedure
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Order matters here. The Draw above erases the XOR image while mbMouseIn is still
            ' True. Clearing the flag first makes the following Draw use the copy pen, so the line
            ' stays on screen.
            mbMouseIn = False

            'Set x1 and x2 to whole numbers corresponding to bar numbers.
            'mfX1 is set because the user click could be registered inside a bar
            mfX1 = CType(Math.Round(mfX1), Single)
            mfX2 = CType(Math.Round(mfX2), Single)
            ' This redraws with the copy pen at whole bar positions. Y is not rounded. Math.Round
            ' rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            'Done Drawing, now set the variables that indicate this
            mnSelect = enuSelect.enuSelectNone

            'Notof the picture control about a possible change.  This will generate a
            'GraphChange event on the picture control which will raise a GraphChange
            'event on the parent chart.  This will enable to chart to let anything that
            'uses graph information know about the updates (e.g. technical indicators/studies).
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Then moPCD.GraphChange(Me)

            MouseUp = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    'Bring up the settings dialog for the graph
    Public Overrides Function DoSettings(oParent As Object) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try

            Dim frmT As New frmTrendLineSet

            'initialize form and show settings diaog
            frmT.Initialize(Me, moPCD)
            frmT.Text = TL("TrendLine Settings")
            frmT.ShowDialog()

            'let the caller know if there was a change to settings in the dialog
            DoSettings = frmT.SettingsChanged
            frmT.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    'Determine if the graph is outdated.  The outcome of this will force a redraw and recalculation if nessessary
    'The function for the line sets a flag on a change to trick the function into always redrawing
    Public Overrides Function IsOutdated(oDP As COTDPBase, dMinX As DateTime, dMaxX As DateTime, _
                                         fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single) As Boolean
        Dim sNativeInfo As String = String.Empty
        Dim tp1 As TypePoint, tp2 As TypePoint

        Try

            Dim bX1InRange As Boolean, bX2InRange As Boolean
            Dim tpStart As TypePoint, tpEnd As TypePoint, dTemp As DateTime
            Dim tpMin As TypePoint, tpMax As TypePoint
            Dim oSettings As CDrawSettingsTrendline

            ' Accepts the date range in either order.
            If dMinX > dMaxX Then
                dTemp = dMinX
                dMinX = dMaxX
                dMaxX = dTemp
            End If

            tpMin.dX = Math.Min(fX1, fX2)
            tpMin.dY = Math.Min(fY1, fY2)
            tpMax.dX = Math.Max(fX1, fX2)
            tpMax.dY = Math.Max(fY1, fY2)

            oSettings = moSettings

            ' A line whose stored dates fall outside the range is outdated.
            If oSettings.dX1 < dMinX Or oSettings.dX1 > dMaxX Or oSettings.dX2 < dMinX Or oSettings.dX2 > dMaxX Then
                IsOutdated = True
                Exit Function
            End If

            ' A compression of zero or less cannot be converted to bars, so the line is treated as
            ' outdated.
            If oSettings.nCompression <= 0 Then
                IsOutdated = True
                Exit Function
            End If

            With oSettings
                ' With bShowAcrossTimeframes, the dates are mapped onto the chart's current
                ' timeframe. Otherwise they use the timeframe the line was drawn on.
                If .bShowAcrossTimeframes Then
                    tpStart.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    tpStart.dY = .fY1
                    tpEnd.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    tpEnd.dY = .fY2
                Else
                    tpStart.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    tpStart.dY = .fY1
                    tpEnd.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    tpEnd.dY = .fY2
                End If
            End With

            bX1InRange = PointInRect(tpStart, tpMin, tpMax, True)
            bX2InRange = PointInRect(tpEnd, tpMin, tpMax, True)

            ' An endpoint inside the view is enough to keep the line current.
            If bX1InRange Or bX2InRange Then
                IsOutdated = False
                Exit Function
            End If

            ' A boxed line with both ends outside the view is current only when the chart's
            ' timeframe differs from the line's.
            If moSettings.GraphType = enuGraphType.enuGraphTypeSegment Then
                'Endpoints outside of the view area.  Decide based on the current period and compression.
                If Not (bX1InRange Or bX2InRange) Then
                    If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                        IsOutdated = False
                        Exit Function
                    Else
                        IsOutdated = True
                        Exit Function
                    End If
                End If
            End If

            oSettings = Nothing

            'If both endpoints are off the graph's view area then check if the line intersects with it
            If Not IntersectLineRect(tpStart, tpEnd, tpMin, tpMax, tp1, tp2) Then
                ' Applies the same timeframe rule when the line does not cross the view at all.
                If moSettings.nPeriod <> oDP.Periodicity OrElse moSettings.nCompression <> oDP.Compression Then
                    IsOutdated = False
                    Exit Function
                Else
                    IsOutdated = True
                    Exit Function
                End If
            End If

            'adjust the value of dX1 and dX2 based on the intersecting locations of the line and rectangle
            With moSettings
                ' Side effect: this overwrites the saved dates and prices with the points where
                ' the line crosses the view. CInt rounds the bar offsets, with halves going to
                ' even.
                If .bShowAcrossTimeframes Then
                    .dX1 = oDP.ConvertTBOToDate(CInt(tp1.dX), oDP.Periodicity, oDP.Compression)
                    .fY1 = CType(tp1.dY, Single)
                    .dX2 = oDP.ConvertTBOToDate(CInt(tp2.dX), oDP.Periodicity, oDP.Compression)
                    .fY2 = CType(tp2.dY, Single)
                Else
                    .dX1 = oDP.ConvertTBOToDate(CInt(tp1.dX), .nPeriod, .nCompression)
                    .fY1 = CType(tp1.dY, Single)
                    .dX2 = oDP.ConvertTBOToDate(CInt(tp2.dX), .nPeriod, .nCompression)
                    .fY2 = CType(tp2.dY, Single)
                End If
            End With

            'end of the line isn't on data so no redraw is needed
            IsOutdated = False

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

#End Region

#Region "Private Methods"
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)

        Dim oSettingsTemp As New CDrawSettingsTrendline
        oSettingsTemp.LoadFromBinary(abySettings)

        ' Only appearance and bShowAcrossTimeframes come from the template. Points, alert and
        ' timeframe are not copied.
        With moSettings
            .lColor = oSettingsTemp.lColor
            .lLineStyle = oSettingsTemp.lLineStyle
            .lLineWidth = oSettingsTemp.lLineWidth
            .bShowAcrossTimeframes = oSettingsTemp.bShowAcrossTimeframes
        End With

    End Sub

    Private Sub DrawSelection()
        'This draws a selection around the end of the helper line.  The selection box identifies that the end is a modifiable point

        Dim Curr_X1 As Single, Curr_Y1 As Single, Curr_X2 As Single, Curr_Y2 As Single
        Dim nDrawMode As enuPCDDrawMode, nDrawStyle As enuLineStyle, nDrawWidth As Int16

        Curr_X1 = moPCD.XUserToDev(mfX1, mlScale)
        Curr_Y1 = moPCD.YUserToDev(mfY1, mlScale)
        Curr_X2 = moPCD.XUserToDev(mfX2, mlScale)
        Curr_Y2 = moPCD.YUserToDev(mfY2, mlScale)

        nDrawMode = moPCD.DrawMode
        nDrawStyle = moPCD.LineStyle
        nDrawWidth = moPCD.LineWidth

        moPCD.DrawMode = DirectCast(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)   'Set Draw Mode based on tool being used
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = CType(1, Int16)
        moPCD.ForeColor = moSettings.lColor
        ' The boxes are drawn in device pixels, 3 pixels either side of each endpoint.
        moPCD.DrawScale = 0

        moPCD.Line(enuLineFlags.B, (Curr_X1 - 3), (Curr_Y1 - 3), (Curr_X1 + 3), (Curr_Y1 + 3), HighLightColor(moPCD.BackColor))
        ' A dashed horizontal line gets a box only on its first point, because its second point is
        ' pinned to the plot edge.
        If moSettings.GraphType <> enuGraphType.enuGraphTypeDashedHLine Then _
            moPCD.Line(enuLineFlags.B, (Curr_X2 - 3), (Curr_Y2 - 3), (Curr_X2 + 3), (Curr_Y2 + 3), HighLightColor(moPCD.BackColor))

        moPCD.LineStyle = nDrawStyle
        moPCD.LineWidth = nDrawWidth
        moPCD.DrawMode = nDrawMode

    End Sub

    Private Function DoSelection(x As Single, y As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, _
                                 fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect

        'Determines whether or not the user has selected the object.  Essentially say hey this is the way you
        'user selected the helper line (with all the points, only certain points, none of the points).  The helper
        'line is only selected if the first point was selected, if the user has already done that if they meant to
        'select the helper line they have to pick a point on the line.

        Dim X_1 As Single, Y_1 As Single, X_2 As Single, Y_2 As Single, Ori_X1 As Single, Ori_Y1 As Single
        Dim Ori_X2 As Single, Ori_Y2 As Single
        Dim NewSel As enuSelect

        NewSel = enuSelect.enuSelectNone
        ' A line that has not been placed reports enuSelectPoint2 wherever the click is, so Delete
        ' and MouseDown always count it as a hit.
        If Not mbRealLine Then
            NewSel = enuSelect.enuSelectPoint2
            DoSelection = NewSel
            Exit Function
        End If

        'Locations of X Axis and Y axis on the screen
        X_1 = moPCD.XUserToDev(mfX1, mlScale)
        Y_1 = moPCD.YUserToDev(mfY1, mlScale)
        Ori_X1 = X_1
        Ori_Y1 = Y_1
        X_2 = moPCD.XUserToDev(mfX2, mlScale)
        Y_2 = moPCD.YUserToDev(mfY2, mlScale)
        Ori_X2 = X_2
        Ori_Y2 = Y_2

        'Find the minimum and maximum in the supporting line on the screen.
        Dim Ori_XMin As Single, Ori_YMin As Single, Ori_XMax As Single, Ori_YMax As Single
        ' Sets the device-pixel box that a click must fall inside before the finer tests run. The
        ' box depends on how far each graph type extends.
        Select Case moSettings.GraphType
            Case enuGraphType.enuGraphTypeSegment, enuGraphType.enuGraphTypeRay, enuGraphType.enuGraphTypeSupport
                Ori_XMin = Math.Min(X_1, X_2) - 3
                Ori_YMin = Math.Min(Y_1, Y_2) - 3
                Ori_XMax = Math.Max(X_1, X_2) + 3
                Ori_YMax = Math.Max(Y_1, Y_2) + 3
            Case enuGraphType.enuGraphTypeDashedHLine
                Ori_XMin = Math.Min(X_1, X_2) - 3
                Ori_YMin = Math.Min(Y_1, Y_2) - 3
                Ori_XMax = fOri_X + fWidth
                Ori_YMax = fOri_Y + fHeight
            ' A plain line extends from its first point toward its second point, out to the plot
            ' edge. For example, if X2 > X1, the X range runs from X1 - 3 to fOri_X + fWidth.
            Case enuGraphType.enuGraphTypeLine
                Ori_XMin = CType(IIf(X_2 > X_1, X_1 - 3, fOri_X), Single)
                Ori_XMax = CType(IIf(X_2 > X_1, fOri_X + fWidth, X_1 + 3), Single)
                Ori_YMin = CType(IIf(Y_2 > Y_1, Y_1 - 3, fOri_Y), Single)
                Ori_YMax = CType(IIf(Y_2 > Y_1, fOri_Y + fHeight, Y_1 + 3), Single)
            Case enuGraphType.enuGraphTypeRectangle
                Ori_XMin = fOri_X
                Ori_YMin = fOri_Y
                Ori_XMax = fOri_X + fWidth
                Ori_YMax = fOri_Y + fHeight
        End Select

        'Check if the point sent is within the general box area (the smallest rectangle that
        'holds all the points and the added points for clicking)
        If Not (x >= Math.Min(Ori_XMin, Ori_XMax) And x <= Math.Max(Ori_XMin, Ori_XMax) And _
                y >= Math.Min(Ori_YMin, Ori_YMax) And y <= Math.Max(Ori_YMin, Ori_YMax)) _
        Then
            ' For graph types not listed above, the bounds stay at zero, and only a click at
            ' device point (0, 0) passes this test.
            Exit Function
        End If

        'Check if either end of the line is selected
        If bBoxes And Math.Abs(x - Ori_X1) <= 3 And Math.Abs(y - Ori_Y1) <= 3 Then
            ' The tolerance is 3 pixels on each axis, which matches the 6x6 boxes drawn by
            ' DrawSelection. Point 1 wins when both boxes cover the click.
            NewSel = enuSelect.enuSelectPoint1
        ElseIf bBoxes And Math.Abs(x - Ori_X2) <= 3 And Math.Abs(y - Ori_Y2) <= 3 Then
            NewSel = enuSelect.enuSelectPoint2
        Else

            'Check if anywhere near the line was selected by method of the routine
            'PointOnLine()
            If PointOnLine(x, y, Ori_X1, Ori_Y1, Ori_X2, Ori_Y2, 4) Then
                ' Otherwise the body of the line is hit-tested with a tolerance argument of 4.
                NewSel = enuSelect.enuSelectAll
            End If
        End If

        DoSelection = NewSel

    End Function
#End Region

#Region "Misc Functions"
    'Get the name of the template used to generate this graph
    'If this graph does not reflect a template this should return
    'vbNullString
    Public Property Template As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Template = moSettings.sTemplate
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(Value As String)
            moSettings.sTemplate = Value
        End Set
    End Property

#End Region

End Class
