' Draws an editable sine wave on a chart between two anchor points, and lets the mouse drag either
' anchor, the amplitude, the frequency or the whole wave. Anchors are held in user units, with X
' as a bar position and Y as a price. Amplitude, frequency, style and saved dates live in a
' CDrawSettingsSineWave object, which GetSettings and SetSettings serialize. A drag runs in three
' steps: MouseDown picks a handle with DoSelection and snapshots the shape, MouseMove erases and
' redraws through Draw with an XOR pen, and MouseUp rounds the anchors and reports any change.
' Exceptions are logged only when FilterNativeException accepts them; other exceptions propagate.
Imports System.Math
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports DrasaDex.enuPCDDrawMode
Imports DrasaDex.enuGraphType
Imports DrasaDex.enuLineStyle
Imports DrasaDex.enuMouseButtons
Imports DrasaDex.enuPCDPalette
Imports OTUtility2016.modGraphUtils
Imports DrasaDex.CDrawSettingsBase
Imports DrasaDex.modOTError

''' <summary>
''' COM clients identify the class and its interface by these two GUIDs.
''' </summary>
<ComClass("52A508F6-749D-49A7-9FA5-6CE31F79621C", "DA9CC422-456F-45B7-89F4-A6E2581C459C")> _
Public Class CDrawSineWave
    Inherits CGraphBase

#Region " Internal Declarations "

	'//An ENUM containing all the selections that can be done.
	Private Enum enuSelect
		''' <summary>
		''' Which handle a click hit, as found by DoSelection and kept in mnSelect for the drag;
		''' DoSelection tests the values in the order 1 to 5 and keeps the first match.
		''' </summary>
		enuSelectNone = 0
		enuSelectPoint1 = 1
		enuSelectPoint2 = 2
		enuSelectAmplitude = 3
        enuSelectFrequency = 4
        enuSelectAll = 5
	End Enum

    ''' <summary>
    ''' Picture surface that does all drawing and device/user coordinate conversion; it is set by
    ''' Initialize, and most members exit early while it or moDP is Nothing.
    ''' </summary>
    Private moPCD As IOTPicture

	'//Variables that are global to the whole class
	Private mnSelect As enuSelect
	''' <summary>
	''' Whether selection handles are shown; only the Selected setter changes it, and that setter
	''' redraws the handles when the value changes.
	''' </summary>
	Private mbSelected As Boolean
	''' <summary>
	''' True once the line has anchors, either placed by a first MouseDown or loaded with valid
	''' dates; while False, DoSelection treats every click as a drag of the second anchor.
	''' </summary>
	Private mbRealLine As Boolean
	''' <summary>
	''' True while a left-button drag is in progress; it switches Draw and DrawSelection to the XOR
	''' pen, so a second identical draw erases the first.
	''' </summary>
	Private mbMouseIn As Boolean
	''' <summary>
	''' Persistent state: amplitude, frequency, style, colour, tag, timeframe, and the anchor dates
	''' and prices written by GetSettings.
	''' </summary>
	Private moSettings As New CDrawSettingsSineWave

	'//Variables that are used when drawing
	Private mfX1 As Single
	''' <summary>
	''' Together with mfX1 above, these are the two anchors in user units: X is a bar position on
	''' the current chart and Y a price.
	''' </summary>
	Private mfX2 As Single
	Private mfY1 As Single
	Private mfY2 As Single
	''' <summary>
	''' Snapshot taken at each left-button MouseDown; MouseUp compares it to decide whether to call
	''' GraphChange, and a frequency drag scales from mfFreqOrig rather than from the current value.
	''' </summary>
	Private mfX1Orig As Single
	Private mfX2Orig As Single
	Private mfY1Orig As Single
	Private mfY2Orig As Single
	Private mfFreqOrig As Single
	Private mfAmpOrig As Single

    ''' <summary>
    ''' Last mouse position in user units; a whole-wave drag moves both anchors by the change from
    ''' this point.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single
    ''' <summary>
    ''' Drawing area from the latest Draw or MouseDown, reused when MouseMove and MouseUp redraw
    ''' without being given it.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single
#End Region

    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            'dont draw anything if we dont have a DP or PCD
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            ' With no records there are no bar positions to place the anchors on, so nothing is
            ' drawn.
            If moDP.NumRec = 0 Then Exit Sub

            'store the drawing area dimensions
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            'draw selection part, if line is selected
            If mbSelected Then DrawSelection()

            ' The handles are drawn before this test, so a line whose anchors coincide, such as
            ' one just started by MouseDown, still shows its handles but no wave.
            If (mfX1 = mfX2) And (mfY1 = mfY2) Then Exit Sub

            Dim lDrawMode As enuPCDDrawMode
            Dim eLineStyle As enuLineStyle

            'save current draw mode
            lDrawMode = moPCD.DrawMode

            'And set a new one
            eLineStyle = moSettings.lLineStyle
            ' XOR while dragging: MouseMove calls Draw once to erase the previous frame and once
            ' to paint the new one. Outside a drag, the copy pen paints normally.
            moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
            ' The wave is drawn in user units at the class scale; DrawScale goes back to 0 at the
            ' end, the value DrawSelection uses for its device-unit boxes.
            moPCD.DrawScale = mlScale

            'Setup all other drawing attributes...
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = eLineStyle
            moPCD.LineWidth = moSettings.lLineWidth
            ' The wave spans the two anchors, with amplitude and frequency taken straight from the
            ' settings in the same units MouseMove writes them.
            moPCD.SineWave(mfX1, mfY1, mfX2, mfY2, moSettings.fAmplitude, moSettings.fFrequency, eLineStyle, moSettings.lColor, 0, 0, 0)

            'draw selection part, if line is selected
            If mbSelected Then
                'for line selection : instruction changed to pattern style (new enuLineStyle=1)
                moPCD.LineStyle = enuLineStyle.enuLineStyleDash
                ' Straight baseline from anchor to anchor; the frequency handle lies on it, and
                ' the amplitude handles lie above and below it.
                moPCD.Line(0, mfX1, mfY1, mfX2, mfY2, moSettings.lColor)
            End If

            'Restore some drawing settings
            moPCD.DrawScale = 0
            ' Leaves the picture in the draw mode it had before this call.
            moPCD.DrawMode = lDrawMode

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

	''' <summary>
	''' Returns one property chosen by an enuTrendlineProp or enuGraphProp id; unknown ids return 0.
	''' </summary>
	Public Overrides Function GetProperties(ByVal nPropId As Short) As Object

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    Return moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth
                    Return moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor
                    Return moSettings.lColor
                Case enuTrendlineProp.enuLinePropDate1
                    'X1 = X1 of last graph reference
                    If Not moDP Is Nothing Then
                        ' The bar position is turned into a date through the line's timeframe
                        ' settings. Without a data provider, the current time is returned instead.
                        Return ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        Return Now
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        Return ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        Return Now
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    ' Prices are returned as stored, with no conversion.
                    Return mfY1
                Case enuTrendlineProp.enuLinePropPrice2
                    Return mfY2
                Case enuTrendlineProp.enuLinePropTag
                    Return moSettings.lTag
                Case enuGraphProp.enuGraphType
                    'GraphType is now an inherited property from CDrawSettingsBase
                    Return moSettings.GraphType
                Case enuGraphProp.enuGraphPropChartZone
                    Return moSettings.nChartZone
                Case enuGraphProp.enuGraphPropDataPeriod
                    Return moSettings.nPeriod
                Case enuGraphProp.enuGraphPropDataCompression
                    Return moSettings.nCompression
                Case enuGraphProp.enuGraphTPExchange
                    Return moSettings.sTPExchange
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    Return moSettings.bShowAcrossTimeframes
                Case Else
                    Return 0

            End Select

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

	''' <summary>
	''' Serializes the line for saving; an empty line gives Nothing, so callers must handle a
	''' missing blob.
	''' </summary>
	Public Overrides Function GetSettings() As Byte()

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            If IsEmpty Then Return Nothing

            If Not moDP Is Nothing Then ' If moDP is Nothing then every property is already Ok !
                ' Dates are rebuilt from the bar positions only when the chart shows the line's own
                ' timeframe. Y values are copied whenever a data provider exists.
                If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then

                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)

                End If
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2

            End If
            ' Lets SetSettings restore whether the line has anchors; SetSettings reads any nonzero
            ' value as True.
            moSettings.nRealLine = CByte(mbRealLine)
            Return moSettings.WriteToBinary()

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

	''' <summary>
	''' Returns the tag held in the settings, as set by SetTag or SetProperties.
	''' </summary>
	Public Overrides Function GetTag() As Object

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Return moSettings.lTag

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

	''' <summary>
	''' Binds the picture and data provider; this must run before drawing or mouse handling, which
	''' exit while either is Nothing.
	''' </summary>
	Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)

        Dim sNativeExceptionInfo As String = String.Empty
        Dim abySettings As Object

        Try

            moDP = oDP
            moPCD = oPicture
            ' Without a data provider, neither defaults nor saved dates can be applied, so the
            ' line stays as it is.
            If moDP Is Nothing Then Exit Sub

            If Not mbRealLine Then
                ' if not a real line yet : set its value with defaults settings
                Dim abyDefaultSettings As Byte()
                ' Defaults are looked up by the graph type already in the settings; the output
                ' comes back as Object and must hold a Byte array for the DirectCast below.
                If moPCD.GetDefaultSettings(moSettings.GraphType, abySettings) Then
                    'we ve got default settings : so directly use it
                    abyDefaultSettings = DirectCast(abySettings, Byte())
                    ' Only colour, style, width and the across-timeframes flag are copied;
                    ' amplitude and frequency keep their current values.
                    SetDefaultSettings(abyDefaultSettings)
                    abySettings = abyDefaultSettings
                Else
                    'if no default settings : use PCD default drawing values
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If

                ' in both cases : if lines created with keys, periodicity remains, cx_end too
                moSettings.nPeriod = moDP.Periodicity
                ' A new line takes the chart's current timeframe and exchange. These later decide
                ' whether GetSettings rebuilds dates and how positions convert.
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange

            Else
                ' if line with saved view, no need to change anything
                If moSettings.dX1 <> #12/30/1899# And moSettings.dX2 <> #12/30/1899# Then
                    ' Set the line according to the settings...
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    ' Saved prices are used as they are, while the X values above were rebuilt
                    ' from the dates for the current chart. When either date equals #12/30/1899#
                    ' it counts as unset, and mbRealLine is cleared below so the line behaves as
                    ' new.
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                Else
                    'line to be deleted
                    mbRealLine = False
                End If
            End If

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

	Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try

                ' True only when there is a data provider, no shown selection, and either an
                ' anchor at or left of position 0 or both anchors equal; without a data provider
                ' it is always False. Example: anchors (5, 10) and (5, 10) give True, and (0, 10)
                ' with (8, 12) also gives True because X1 is 0.
                Return Not moDP Is Nothing And Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2))

            Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

	''' <summary>
	''' Tests the saved dates and prices against the window given by dMinX..dMaxX and the rectangle
	''' fX1,fY1..fX2,fY2, in chart bar positions and prices. On the clipping path it also rewrites
	''' the saved dates and prices.
	''' </summary>
	Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim bPoint1Visible As Boolean
            Dim bPoint2Visible As Boolean
            Dim oStart As TypePoint
            Dim oEnd As TypePoint
            Dim oP1 As TypePoint
            Dim oP2 As TypePoint
            Dim oInter1 As TypePoint
            Dim oInter2 As TypePoint
            Dim dTmp As Date

            If dMinX > dMaxX Then
                dTmp = dMinX
                dMinX = dMaxX
                dMaxX = dTmp
            End If
            ' Date and corner arguments may come in either order; they are normalised so oP1 is
            ' the low corner and oP2 the high one. Example: fX1 = 40 and fX2 = 10 give oP1.dX = 10
            ' and oP2.dX = 40.
            oP1.dX = Math.Min(fX1, fX2)
            oP1.dY = Math.Min(fY1, fY2)
            oP2.dX = Math.Max(fX1, fX2)
            oP2.dY = Math.Max(fY1, fY2)

            'Line already loaded
            With moSettings
                'valid settings check
                If .dX1 < dMinX Or .dX1 > dMaxX Or .dX2 < dMinX Or .dX2 > dMaxX Then Return True
                ' A saved date outside the window, or a compression of zero or less, returns True
                ' before any conversion.
                If .nCompression <= 0 Then Return True
                'Points of the line converted into TBO values with the graph periodicity / with this line periodicity
                If .bShowAcrossTimeframes Then
                    ' Across timeframes, the dates are placed on the chart's own timeframe;
                    ' otherwise they use the line's saved period and compression.
                    oStart.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    oStart.dY = .fY1
                    oEnd.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    oEnd.dY = .fY2
                Else
                    oStart.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    oStart.dY = .fY1
                    oEnd.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    oEnd.dY = .fY2

                End If
            End With

            ' Either anchor inside the window returns False with the settings untouched. When
            ' neither is inside and the segment misses the window, the result is True if the
            ' line's period and compression equal the chart's, and False otherwise.
            bPoint1Visible = PointInRect(oStart, oP1, oP2, True)
            bPoint2Visible = PointInRect(oEnd, oP1, oP2, True)

            'eitherwhis point is visible, the line is drawn
            If (bPoint1Visible Or bPoint2Visible) Then Return False

            'check if the n-ths records in the current line's timeframe and the one to be drawnare inside or outside the window
            If Not IntersectLineRect(oStart, oEnd, oP1, oP2, oInter1, oInter2) Then
                'no intersection : check if I should delete my line
                If IIf(moSettings.nPeriod = oDP.Periodicity And moSettings.nCompression = oDP.Compression, False, True) Then
                    'no intersetion AND different timeframes
                    'so graph is to be deleted to avoid infinite loop successfull autoscroll and no-draw
                    Return False
                Else
                    'no intersetion AND same timeframes
                    'no draw
                    Return True
                End If
            Else
                ' else if the 2 timeframes are different then adjust x1 , x2
                With moSettings
                    ' When the segment crosses the window, the saved ends are replaced by the
                    ' crossing points oInter1 and oInter2. CInt rounds each X to the nearest bar,
                    ' sending halves to the even one: 12.5 becomes 12 and 13.5 becomes 14.
                    If .bShowAcrossTimeframes Then
                        .dX1 = oDP.ConvertTBOToDate(CInt(oInter1.dX), oDP.Periodicity, oDP.Compression)
                        .dX2 = oDP.ConvertTBOToDate(CInt(oInter2.dX), oDP.Periodicity, oDP.Compression)
                    Else
                        .dX1 = oDP.ConvertTBOToDate(CInt(oInter1.dX), .nPeriod, .nCompression)
                        .dX2 = oDP.ConvertTBOToDate(CInt(oInter2.dX), .nPeriod, .nCompression)
                    End If
                    ' The crossing prices become the saved prices; the in-memory anchors
                    ' mfX1..mfY2 are not changed here.
                    .fY1 = oInter1.dY
                    .fY2 = oInter2.dY
                End With

                'draw the line
                Return False
            End If

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            Dim nSelect As enuSelect
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' if line is partially drawn because of multiple MouseDown Calls :
            ' made a MouseUp to continue correctly
            If mbMouseIn Then
                ' A second press arriving mid-drag first finishes the old drag through MouseUp,
                ' which rounds and reports it, before a new selection is made.
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            ' The hit test runs for any button, but only the left button starts a drag; other
            ' buttons only affect the return value and Selected.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

            'check which mouse button is pressed
            If (nButton And enuMouseButtons.enuLeftButton) <> 0 Then
                ' Snapshot of the ends, amplitude and frequency, taken before anything moves.
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfFreqOrig = moSettings.fFrequency
                mfAmpOrig = moSettings.fAmplitude

                mnSelect = nSelect
                ' A click on nothing leaves mbMouseIn False, so MouseMove and MouseUp ignore the
                ' events that follow.
                mbMouseIn = IIf(mnSelect <> enuSelect.enuSelectNone, True, False)
                ' Starting point for whole-wave drags, in user units.
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                If Not mbRealLine Then
                    'start a new line at the clicked point
                    mbRealLine = True
                    ' First click on a new line: both anchors start here, and DoSelection has
                    ' already returned Point2, so the drag pulls the second anchor out from the
                    ' click.
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If

            ' True tells the caller the click hit this line; setting Selected draws or erases the
            ' handles only when the shown state changes.
            MouseDown = IIf(nSelect <> enuSelect.enuSelectNone, True, False)
            Selected = IIf(nSelect <> enuSelect.enuSelectNone, True, False)

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim fBufX As Single
            Dim fBufY As Single
            Dim fBufMemX1 As Single
            Dim fBufMemY1 As Single
            Dim fBufMemX2 As Single
            Dim fBufMemY2 As Single
            Dim bMagnet As Boolean

            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' Returned True for every move during an active drag of this line.
            MouseMove = True

            'erase original line
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            'get movement
            bMagnet = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2)
            ' Price magnet snapping applies only when an anchor is dragged, never to amplitude,
            ' frequency or whole-wave moves.
            moPCD.PointDevToUser(fX, fY, fBufX, fBufY, bMagnet, mlScale)

            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = fBufX
                    mfY1 = fBufY

                Case enuSelect.enuSelectPoint2
                    mfX2 = fBufX
                    mfY2 = fBufY

                Case enuSelect.enuSelectAmplitude
                    moPCD.PointUserToDev(mfX2, mfY2, fBufMemX2, fBufMemY2, bMagnet, mlScale)
                    moPCD.PointUserToDev(mfX1, mfY1, fBufMemX1, fBufMemY1, bMagnet, mlScale)
                    ' Amplitude is the mouse's vertical distance from the baseline at the mouse X,
                    ' in device units, divided by half the vertical span between the anchors.
                    ' Example: anchors at device (0,100) and (200,200) with the mouse at (100,170)
                    ' give a baseline Y of 150, an offset of 20, a half span of 50 and an
                    ' amplitude of 0.4. DrawSelection uses the same scaling to place the amplitude
                    ' handles.
                    moSettings.fAmplitude = Abs((fY - (fBufMemY1 + (fBufMemY2 - fBufMemY1) / (fBufMemX2 - fBufMemX1) * (fX - fBufMemX1))) / ((fBufMemY2 - fBufMemY1) / 2))

                Case enuSelect.enuSelectFrequency
                    moPCD.PointUserToDev(mfX2, mfY2, fBufMemX2, fBufMemY2, bMagnet, mlScale)
                    moPCD.PointUserToDev(mfX1, mfY1, fBufMemX1, fBufMemY1, bMagnet, mlScale)
                    ' Frequency is the original value divided by the mouse's X distance from the
                    ' first anchor, measured against half the anchor spacing, so the midpoint
                    ' handle keeps the frequency. Example: with anchors at X 0 and 200 and an
                    ' original value of 2, the mouse at 100 gives 2, at 50 gives 4, and at 200
                    ' gives 1. The guard skips the update when either divisor would be zero.
                    If fX <> fBufMemX1 And fBufMemX2 <> fBufMemX1 Then _
                        moSettings.fFrequency = Abs(mfFreqOrig / ((fX - fBufMemX1) * 2 / (fBufMemX2 - fBufMemX1)))

                Case enuSelect.enuSelectAll
                    ' Whole-wave drag: both anchors shift by the movement since the previous
                    ' event, so the shape and spacing stay the same.
                    mfX1 = mfX1 + (fBufX - mfX)
                    mfY1 = mfY1 + (fBufY - mfY)
                    mfX2 = mfX2 + (fBufX - mfX)
                    mfY2 = mfY2 + (fBufY - mfY)

            End Select

            'store last changes
            mfX = fBufX
            ' Updated for every selection type, so a whole-wave drag always measures from the
            ' latest event.
            mfY = fBufY

            'and draw the new line
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            'exit if no line allocated in mouse down
            If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            ' Cleared before the redraw below, so Draw and DrawSelection paint with the copy pen
            ' instead of XOR.
            mbMouseIn = False

            'Round the coordinates to have very close points at the same place
            ' better use of RoundLine Method
            RoundLineX(mfX1, mfY1, mfX2, mfY2)
            ' X values are then rounded to whole bar positions with Math.Round, which sends halves
            ' to the even number: 4.5 becomes 4 and 5.5 becomes 6.
            mfX1 = (Math.Round(mfX1))
            mfX2 = (Math.Round(mfX2))

            'Redraw the line so that it disappears
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            'reset selection
            mnSelect = enuSelect.enuSelectNone
            'and check if line has been modified compared to the original line
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or _
               mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Or _
               mfAmpOrig <> moSettings.fAmplitude Or mfFreqOrig <> moSettings.fFrequency Then _
               moPCD.GraphChange(Me)
            ' Returns True whenever a drag was finished; without an active drag, the early exit
            ' returns False.
            Return True

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try

                Name = "CDrawSineWave: "
                ' The label is the class name plus the data provider's symbol when one is bound.
                If Not moDP Is Nothing Then Name = Name & moDP.Symbol

            Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try

                ' Reads the drag target, not mbSelected: after MouseUp resets mnSelect, this
                ' returns False even while the handles are still shown.
                Return Not (mnSelect = enuSelect.enuSelectNone)

            Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            End Try

        End Get
        Set(ByVal Value As Boolean)
            'gets true if the selection has changed
            Dim bChanged As Boolean
            ' The handles are redrawn only on a real change. During a drag the XOR pen makes
            ' DrawSelection toggle them, so a redraw without a change would erase them.
            bChanged = (mbSelected <> Value)
            ' gets the new selection value
            mbSelected = Value
            ' draw/erase the selection according to the new value only if the value has changed
            If bChanged Then DrawSelection()
        End Set
    End Property

    ''' <summary>
    ''' Writes one property by id; values go through CInt, CSng, CDate or CBool, so a value that
    ''' can't convert raises an exception that reaches the filtered catch.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)

        Dim sNativeExceptionInfo As String = String.Empty
        Dim bRedraw As Boolean
        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.lLineStyle = CInt(Value)
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.lLineWidth = CInt(Value)
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.lColor = CInt(Value)
                Case enuTrendlineProp.enuLinePropDate1
                    If Not moDP Is Nothing Then
                        ' Dates become bar positions through the line's timeframe settings;
                        ' without a data provider, the date is ignored.
                        mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    mfY1 = CSng(Value)
                Case enuTrendlineProp.enuLinePropPrice2
                    mfY2 = CSng(Value)
                Case enuTrendlineProp.enuLinePropTag
                    moSettings.lTag = CInt(Value)
                Case enuGraphProp.enuGraphType
                    'GraphType is now an inherited property from CDrawSettingsBase
                    moSettings.GraphType = CType(Value, enuGraphType)
                Case enuGraphProp.enuGraphPropChartZone
                    moSettings.nChartZone = CInt(Value)
                Case enuGraphProp.enuGraphPropDataPeriod
                    moSettings.nPeriod = CInt(Value)
                Case enuGraphProp.enuGraphPropDataCompression
                    ' Assigned as given, relying on implicit conversion to the field's type.
                    moSettings.nCompression = Value
                Case enuGraphProp.enuGraphTPExchange
                    moSettings.sTPExchange = Value
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    moSettings.bShowAcrossTimeframes = CBool(Value)
                    ' Only this property asks the picture to refresh through GraphChange; the
                    ' others take effect on the next Draw.
                    bRedraw = True
                Case Else

            End Select

            If bRedraw And Not moPCD Is Nothing Then moPCD.GraphChange(Me)

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

	Public Overrides Sub SetSettings(ByVal oValue As Byte())

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Restores every saved field. The anchors are rebuilt only when the line is real, a
            ' data provider is bound and both dates are set; otherwise the in-memory anchors keep
            ' their values until Initialize.
            moSettings.LoadFromBinary(oValue)
            mbRealLine = moSettings.nRealLine

            'patch for collections loading wrongly
            If mbRealLine And Not moDP Is Nothing Then
                If moSettings.dX1 <> #12/30/1899# And moSettings.dX2 <> #12/30/1899# Then
                    'convert dates into devices + get the graph y values
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                End If
            End If

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

	Public Overrides Sub SetTag(ByVal oValue As Object)

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The tag is stored as an Integer, so a value CInt can't convert raises an exception.
            moSettings.lTag = CInt(oValue)

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get

            Dim sNativeExceptionInfo As String = String.Empty
            Try

                ' Fixed identity for this graph kind, independent of the GraphType held in the
                ' settings.
                Return enuGraphType.enuGraphTypeSineWave

            Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty
        Try

            'just test if the mouse is on the selected line
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            Dim nSelect As enuSelect
            ' Delete passes bBoxes True, so DoSelection runs its hit tests.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, True)
            ' True when the point hits this line; nothing is removed here. A line without anchors
            ' yet always reports a hit, because DoSelection returns Point2 for it.
            Delete = Not (nSelect = enuSelect.enuSelectNone)

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            'show the dialog
            Using oDlg As New frmTrendLineSet
            ' The dialog receives this object and the picture and edits through them; Using
            ' disposes the form once the modal dialog closes, including on the Return below.
            oDlg.Initialize(Me, moPCD)
            oDlg.Text = TL("Sine Wave Line Settings")
            oDlg.ShowDialog()
            Return oDlg.SettingsChanged
            End Using

        Catch oExc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExc, Err().Number, Err().Description, oExc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

#Region " Private Routines "

	'//DrawSelection - Draws the selection of the line

	Private Sub DrawSelection()

        ' Draws five 6x6 boxes in device units: one on each anchor, one at the baseline midpoint
        ' for frequency, and two offset from it by amplitude times half the vertical span. These
        ' are the positions DoSelection tests. Style and width are saved and restored, but
        ' ForeColor stays changed and DrawScale is left at 0.
        Dim fMax As Single
        Dim fMin As Single
        Dim fX1 As Single
        Dim fY1 As Single
        Dim fX2 As Single
        Dim fY2 As Single
        Dim lDrawMode As enuPCDDrawMode
        Dim eLineStyle As enuLineStyle
        Dim nWidth As Short
        'save current draw mode
        fX1 = moPCD.XUserToDev(mfX1, mlScale)
        fY1 = moPCD.YUserToDev(mfY1, mlScale)
        fX2 = moPCD.XUserToDev(mfX2, mlScale)
        fY2 = moPCD.YUserToDev(mfY2, mlScale)
        lDrawMode = moPCD.DrawMode
        'And set a new one
        eLineStyle = moPCD.LineStyle
        nWidth = moPCD.LineWidth
        ' XOR during a drag, so the same call erases the previously drawn handles.
        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        moPCD.DrawScale = 0
        'selection dots are circles (elliptical type) instead of boxes
        moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, HighLightColor(moPCD.BackColor))
        ' fMin and fMax here are the X midpoint and the baseline Y at that point. Example: anchors
        ' (0,100) and (200,200) give a midpoint of (100,150); with amplitude 0.4 the amplitude
        ' boxes sit at Y 170 and 130.
        fMin = (fX1 + fX2) / 2
        fMax = fY1 + (fMin - fX1) * (fY2 - fY1) / (fX2 - fX1)
        moPCD.Line(enuLineFlags.B, fMin - 3, fMax + moSettings.fAmplitude * (fY2 - fY1) / 2 - 3, fMin + 3, fMax + moSettings.fAmplitude * (fY2 - fY1) / 2 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, fMin - 3, fMax - moSettings.fAmplitude * (fY2 - fY1) / 2 - 3, fMin + 3, fMax - moSettings.fAmplitude * (fY2 - fY1) / 2 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, fMin - 3, fMax - 3, fMin + 3, fMax + 3, HighLightColor(moPCD.BackColor))

        'restore current settings
        moPCD.LineStyle = eLineStyle
        moPCD.LineWidth = nWidth
        moPCD.DrawMode = lDrawMode

    End Sub

	'//SetDefaultSettings - Sets the settings to the user's defaults
	Private Sub SetDefaultSettings(ByRef abySettings() As Byte)

        'transferred from frmCore_Set
        Dim oSettingsTmp As New CDrawSettingsSineWave
        ' The defaults are parsed into a temporary object so only the four visual fields reach the
        ' live settings; anchors, amplitude, frequency and timeframe are never taken from
        ' defaults.
        oSettingsTmp.LoadFromBinary(abySettings)

        With moSettings
            .lColor = oSettingsTmp.lColor
            .lLineStyle = oSettingsTmp.lLineStyle
            .lLineWidth = oSettingsTmp.lLineWidth
            .bShowAcrossTimeframes = oSettingsTmp.bShowAcrossTimeframes
        End With

    End Sub

	'//DoSelection - Finds which object should be selected
	Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect

        ' Returns None for a click outside the drawing area or when bBoxes is False. All hit tests
        ' use a 3-pixel device tolerance, and the first match in the order below wins.
        Dim nSelect As enuSelect = enuSelect.enuSelectNone
        Dim yTmp As Single
        Dim fX1 As Single
        Dim fY1 As Single
        Dim fX2 As Single
        Dim fY2 As Single
        Dim fOriX2 As Single
        Dim fOriY2 As Single


        ' A line without anchors yet claims every click as a second-anchor drag, even outside the
        ' drawing area.
        If Not mbRealLine Then
            nSelect = enuSelect.enuSelectPoint2
            Return nSelect
        End If

        fX1 = moPCD.XUserToDev(mfX1, mlScale)
        fY1 = moPCD.YUserToDev(mfY1, mlScale)
        fX2 = moPCD.XUserToDev(mfX2, mlScale)
        fY2 = moPCD.YUserToDev(mfY2, mlScale)


        fOriX2 = fOri_X + fWidth
        fOriY2 = fOri_Y + fHeight
        'is select in the drawing area
        If (x < Min(fOri_X, fOriX2)) Or (x > Max(fOri_X, fOriX2)) Or (y < Min(fOri_Y, fOriY2)) Or (y > Max(fOri_Y, fOriY2)) Then Exit Function
        'Can the point be selected ?
        yTmp = fY1 + (fY2 - fY1) * (x - fX1) / (fX2 - fX1)
        ' yTmp is the baseline's Y at the click X. Example: anchors at device (0,100) and
        ' (200,200) with a click at X 50 give yTmp 125.
        If bBoxes And Abs(x - fX1) <= 3 And Abs(y - fY1) <= 3 Then
            nSelect = enuSelect.enuSelectPoint1
        ElseIf bBoxes And Abs(x - fX2) <= 3 And Abs(y - fY2) <= 3 Then
            nSelect = enuSelect.enuSelectPoint2
        ElseIf bBoxes And x >= fX1 And x <= fX2 And (Abs(y - (yTmp + moSettings.fAmplitude * (fY2 - fY1) / 2)) <= 3 Or Abs(y - (yTmp - moSettings.fAmplitude * (fY2 - fY1) / 2)) <= 3) Then
            nSelect = enuSelect.enuSelectAmplitude
        ElseIf bBoxes And x >= fX1 And x <= fX2 And Abs(y - yTmp) <= 3 Then
            nSelect = enuSelect.enuSelectFrequency
        ElseIf bBoxes And x >= fX1 And x <= fX2 And y < yTmp + moSettings.fAmplitude * Math.Abs(fY2 - fY1) / 2 And y > yTmp - moSettings.fAmplitude * Math.Abs(fY2 - fY1) / 2 Then
            nSelect = enuSelect.enuSelectAll
        End If
        Return nSelect

    End Function

#End Region

End Class
