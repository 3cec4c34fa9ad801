' Draws a cycle-lines study on a chart picture: two anchor points, stored as X in chart user units
' and Y as prices, give a distance in data records, and a vertical line is drawn at each multiple
' of that distance right and left of the second point's record. Draw calls CalculateCycleLines to
' refresh mfRec1, mfRec2 and mfDistance, and DoSelection reads those values for hit-testing, so
' hits reflect the last Draw. A drag runs MouseDown (hit-test, snapshot), then MouseMove (XOR
' erase, move, redraw), then MouseUp (erase, snap X to whole bars, repaint, report change).
' GetSettings and SetSettings persist the points as dates, and Initialize or SetSettings turns
' them back into X positions once a data provider is set.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports OTUtility2016
Imports DrasaDex

''' <summary>
''' The two GUIDs are the COM class and interface identities; COM clients registered against them
''' depend on their staying unchanged.
''' </summary>
<ComClass("27C7A0F5-2867-43D1-853D-4AB5FD4FB8BF","A9D3A2FF-745A-412D-A573-A91F8935972E")> Public Class CDrawCycleLines : Inherits CGraphBase

	' **************************************************************************************************************
	' Purpose: Draw on PCD
	' **************************************************************************************************************

	Private moPCD As IOTPicture
	''' <summary>
	''' Which handle the current drag moves; set at left MouseDown and reset to none at MouseUp.
	''' </summary>
	Private mnSelect As enuSelect
	Private mbSelected As Boolean
	''' <summary>
	''' False until the first left click places both points at the click. While false, DoSelection
	''' reports Point2 anywhere, so that first drag pulls point 2 away from point 1.
	''' </summary>
	Private mbRealLine As Boolean
	''' <summary>
	''' True only during a drag; makes Draw and DrawSelection use the XOR pen, so drawing the same
	''' picture twice erases it.
	''' </summary>
	Private mbMouseIn As Boolean
	Private moSettings As New CDrawSettingsCycleLines
	''' <summary>
	''' X values are chart user X units, converted with ConvertDateToTBO/ConvertTBOToDate; Y values
	''' are prices.
	''' </summary>
	Private mfX1 As Single, mfX2 As Single, mfY1 As Single, mfY2 As Single
	''' <summary>
	''' Snapshot taken at left MouseDown; MouseUp compares against it to decide whether to call
	''' GraphChange.
	''' </summary>
	Private mfX1Orig As Single, mfX2Orig As Single, mfY1Orig As Single, mfY2Orig As Single
	''' <summary>
	''' Last mouse position in user units; MouseMove uses the difference from it to shift the whole
	''' study.
	''' </summary>
	Private mfX As Single, mfY As Single
	''' <summary>
	''' Draw area from the last Draw or MouseDown; MouseMove and MouseUp redraw with these instead
	''' of their own area parameters.
	''' </summary>
	Private mfOri_X As Single, mfOri_Y As Single, mfWidth As Single, mfHeight As Single

	Private Enum enuSelect
		enuSelectNone
		enuSelectPoint1
		enuSelectPoint2
		enuSelectAll
	End Enum

	''' <summary>
	''' Absolute record count between the two points, set only by CalculateCycleLines; zero means no
	''' lines are drawn and nothing can be hit.
	''' </summary>
	Private mfDistance As Single
	''' <summary>
	''' Record indices held as Single, clamped to at least 0 by CalculateCycleLines.
	''' </summary>
	Private mfRec1 As Single
	Private mfRec2 As Single

	Public Overrides Sub Draw(fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, nStartRec As Integer, nEndRec As Integer)
		Dim sSource As String = String.Empty
		Try
			Dim fX As Single, fXDev As Single
			Dim fDistanceDev As Single, fY As Single
			Dim nPeriodicityUser As enuLineStyle
			Dim nDrawModeOrig As enuPCDDrawMode
			Dim nRec As Integer
			Dim nStepWidth As Integer
			Dim nRecEnd As Integer
			' Without a picture or data there is nothing to map coordinates to, so nothing is
			' drawn.
			If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Sub
			If moDP.NumRec = 0 Then Exit Sub
			mfOri_X = fOri_X
			mfOri_Y = fOri_Y
			mfWidth = fWidth
			mfHeight = fHeight
			If mbSelected Then
				DrawSelection()
			End If
			' Both points equal means a study just created by a click and not yet dragged, so
			' there is no distance to repeat.
			If (mfX1 = mfX2) And (mfY1 = mfY2) Then Exit Sub
			nDrawModeOrig = moPCD.DrawMode
			nPeriodicityUser = moSettings.lLineStyle
			' XOR while dragging lets MouseMove and MouseUp erase the previous picture by drawing
			' it again with the same coordinates.
			moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
			moPCD.DrawScale = mlScale
			moPCD.ForeColor = moSettings.lColor
			moPCD.LineStyle = nPeriodicityUser
			moPCD.LineWidth = moSettings.lLineWidth
			' draw cycle lines
			CalculateCycleLines()
			' A zero step would make the For loops below never end, so drawing stops here after
			' restoring the scale and mode.
			If mfDistance = 0 Then
				moPCD.DrawScale = 0
				moPCD.DrawMode = nDrawModeOrig
				Exit Sub
			End If
			' Each line runs from user Y 0 to the user Y of device row 10.
			fY = moPCD.YDevToUser(10, mlScale)
			' Records 10 and 15 give a step of 5, so lines fall on records 15, 20, 25 and so on up
			' to the last record.
			nRecEnd = CInt(mfDistance)
			For nRec = CInt(mfRec2) To moDP.NumRec - 1 Step nRecEnd
				fX = ConvertDateToTBO(moDP.Date(nRec), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
				moPCD.Line(0, fX, 0, fX, fY, moSettings.lColor)
			Next
			' X-Axis
			' Attention: moDP-TBO <> moPCD.X !!!
			If nRec > moDP.NumRec - 1 Then
				' nRec - mfDistance is the last record drawn; one more line goes one
				' device-converted distance beyond it, past the loaded data. With last record 25
				' and distance 5, it sits at the device X of record 25 plus the device width of 5
				' user units.
				fXDev = moPCD.XUserToDev(ConvertDateToTBO(moDP.Date(CInt(nRec - mfDistance)), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression), mlScale)
				' Device width of one cycle, measured as the difference between the device
				' positions of user X mfDistance and user X 0.
				fDistanceDev = (moPCD.XUserToDev(mfDistance, mlScale) - moPCD.XUserToDev(0, mlScale))
				fX = moPCD.XDevToUser(CSng(fXDev + fDistanceDev), mlScale)
				moPCD.Line(0, fX, 0, fX, fY, moSettings.lColor)
			End If
			' draw cycle lines
			fX = mfX1
			nStepWidth = CInt(-mfDistance)
			' Negative step walks left from one cycle before point 2's record down to record 0,
			' e.g. records 10 and 15 give 10, 5, 0.
			For nRec = CInt(mfRec2 - mfDistance) To 0 Step nStepWidth
				fX = ConvertDateToTBO(moDP.Date(nRec), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
				moPCD.Line(0, fX, 0, fX, fY, moSettings.lColor)
			Next
			' Resets the device scale and puts back the caller's draw mode.
			moPCD.DrawScale = 0
			moPCD.DrawMode = nDrawModeOrig
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Sub

	''' <summary>
	''' One Select covers both trendline and graph property IDs. Dates come from converting X.
	''' Without data both dates report Now, an unknown ID returns 0, and a caught exception leaves
	''' the result as Nothing.
	''' </summary>
	Public Overrides Function GetProperties(nPropId As Short) As Object
		Dim sSource As String = String.Empty
		Try
			Select Case nPropId
				Case enuTrendlineProp.enuLinePropStyle
					GetProperties = moSettings.lLineStyle
				Case enuTrendlineProp.enuLinePropWidth
					GetProperties = moSettings.lLineWidth
				Case enuTrendlineProp.enuLinePropColor
					GetProperties = moSettings.lColor
				Case enuTrendlineProp.enuLinePropDate1
					If Not (moDP Is Nothing) Then
						GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					Else
						GetProperties = Now
					End If
				Case enuTrendlineProp.enuLinePropDate2
					If Not (moDP Is Nothing) Then
						GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					Else
						GetProperties = Now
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
				Case enuGraphProp.enuGraphPropPaintable
					' Paintable is reported False for every instance of this study.
					GetProperties = False
				Case Else
					GetProperties = 0
			End Select
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	Public Overrides Function GetSettings() As Byte()
		Dim sSource As String = String.Empty
		Try
			' An empty study, such as one created but never dragged, saves nothing.
			If IsEmpty Then GetSettings = Nothing : Exit Function
			If Not (moDP Is Nothing) Then
				' Dates are refreshed only while the provider's periodicity and compression match
				' the stored ones; otherwise the dates from the last matching save are kept.
				If (moDP.Periodicity = moSettings.nPeriod) And (moDP.Compression = moSettings.nCompression) Then
					moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
				End If
				moSettings.fY1 = mfY1
				moSettings.fY2 = mfY2
			End If
			' CByte(True) is 255 and CByte(False) is 0; SetSettings reads any nonzero value as
			' true.
			moSettings.nRealLine = CByte(mbRealLine)
			GetSettings = moSettings.WriteToBinary()
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	Public Overrides Function GetTag() As Object
		Dim sSource As String = String.Empty
		Try
			GetTag = moSettings.lTag
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	''' <summary>
	''' For a study not yet placed, this loads default looks for the graph type from the picture, or
	''' else takes the palette's line color, and records the provider's period, compression and
	''' exchange. For a placed study, it rebuilds X from the stored dates, which is where dates
	''' loaded by SetSettings before a provider existed become positions.
	''' </summary>
	Public Overrides Sub Initialize(oPicture As IOTPicture, oGraphManager As IOTGraphManager, oDP As COTDPBase)
		Dim sSource As String = String.Empty
		Dim oObject As Object = Nothing
		Dim abySettings As Byte()
		Try
			moDP = oDP
			moPCD = oPicture
			If moDP Is Nothing Then Exit Sub
			If Not mbRealLine Then
				If moPCD.GetDefaultSettings(moSettings.GraphType, oObject) Then
					abySettings = CType(oObject, Byte())
					SetDefaultSettings(abySettings)
					oObject = abySettings
				Else
					moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
				End If
				moSettings.nPeriod = moDP.Periodicity
				moSettings.nCompression = moDP.Compression
				moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
			Else
				' A zero OLE date in either slot means no saved position, so the study falls back
				' to unplaced.
				If (moSettings.dX1 <> Date.FromOADate(0)) And (moSettings.dX2 <> Date.FromOADate(0)) Then
					mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					mfY1 = moSettings.fY1
					mfY2 = moSettings.fY2
				Else
					mbRealLine = False
				End If
			End If

		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Sub


	Public Overrides ReadOnly Property IsEmpty() As Boolean
		Get
			Dim sSource As String = String.Empty
			Try
				' Without a provider this is False. With one, an unselected study counts as empty
				' when either X is at or below 0 or both points coincide.
				IsEmpty = (Not moDP Is Nothing) And (Not mbSelected) And ((mfX1 <= 0) Or (mfX2 <= 0) Or ((mfX1 = mfX2) And (mfY1 = mfY2)))
			Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
				LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
			End Try
		End Get
	End Property

	Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
		Dim sSource As String = String.Empty
		Try
			' This study is never reported as outdated.
			IsOutdated = False
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	Public Overrides Function MouseDown(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
		Dim sSource As String = String.Empty
		Try
			Dim nSelect As enuSelect
			mfOri_X = fOri_X
			mfOri_Y = fOri_Y
			mfWidth = fWidth
			mfHeight = fHeight
			If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Function
			' A drag still active from an earlier click is finished first, so its erase and
			' GraphChange happen before a new hit-test.
			If mbMouseIn Then
				MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
				mbMouseIn = False
			End If
			nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
			' Bit test on the button mask; any set left-button bit counts.
			If (nButton And enuMouseButtons.enuLeftButton) Then
				mfX1Orig = mfX1
				mfX2Orig = mfX2
				mfY1Orig = mfY1
				mfY2Orig = mfY2
				mnSelect = nSelect
				' Only a hit arms dragging. For an unplaced study DoSelection returns Point2, so
				' the first click always arms it.
				mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
				mfX = moPCD.XDevToUser(fX, mlScale)
				mfY = moPCD.YDevToUser(fY, mlScale)
				' The first click puts both points at the cursor; MouseMove then drags point 2
				' from there.
				If Not mbRealLine Then
					mbRealLine = True
					mfX1 = mfX
					mfX2 = mfX
					mfY1 = mfY
					mfY2 = mfY
				End If
			End If
			' The return value and the selected state both follow whether the click hit anything.
			MouseDown = (nSelect <> enuSelect.enuSelectNone)
			Selected = (nSelect <> enuSelect.enuSelectNone)
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	Public Overrides Function MouseMove(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
		Dim sSource As String = String.Empty
		Try
			Dim bPriceMagnet As Boolean
			Dim fXw As Single, fYw As Single
			If Not mbMouseIn Then Exit Function
			If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Function
			MouseMove = True
			' XOR drawing at the old position erases it before the points move.
			Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
			' convert coords and draw new
			bPriceMagnet = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2)
			moPCD.PointDevToUser(fX, fY, fXw, fYw, bPriceMagnet, mlScale)
			Select Case mnSelect
				' selection of the points
				Case enuSelect.enuSelectPoint1
					mfX1 = fXw
					mfY1 = fYw
				Case enuSelect.enuSelectPoint2
					mfX2 = fXw
					mfY2 = fYw
				Case enuSelect.enuSelectAll
					' move the whole
					mfX1 = mfX1 + (fXw - mfX)
					' The same user-unit delta moves both points; moving from X 40 to 43 adds 3 to
					' both mfX1 and mfX2.
					mfY1 = mfY1 + (fYw - mfY)
					mfX2 = mfX2 + (fXw - mfX)
					mfY2 = mfY2 + (fYw - mfY)
			End Select
			' Kept so the next move's delta is measured from here.
			mfX = fXw
			mfY = fYw
			Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	Public Overrides Function MouseUp(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
		Dim sSource As String = String.Empty
		Try
			If Not mbMouseIn Then Exit Function
			If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Function
			' Erases the XOR drag picture; clearing mbMouseIn next makes the second Draw paint
			' with the copy pen.
			Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
			mbMouseIn = False
			' X shows always all the bars in cycle style
			mfX1 = CSng(Math.Round(mfX1))
			mfX2 = CSng(Math.Round(mfX2))
			Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
			mnSelect = enuSelect.enuSelectNone
			' Listeners hear about the change only when a point moved since MouseDown.
			If (mfX1Orig <> mfX1) Or (mfX2Orig <> mfX2) Or (mfY1Orig <> mfY1) Or (mfY2Orig <> mfY2) Then
				moPCD.GraphChange(Me)
			End If
			MouseUp = True
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	Public Overrides ReadOnly Property Name() As String
		Get
			Dim sSource As String = String.Empty
			Try
				' The label is the class name plus the provider's symbol when one is set.
				Name = "CDrawCycleLines: "
				If Not moDP Is Nothing Then
					Name = Name & moDP.Symbol
				End If
			Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
				LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
			End Try
		End Get
	End Property

	Public Overrides Property Selected() As Boolean
		Get
			Dim sSource As String = String.Empty
			Try
				Selected = mbSelected
			Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
				LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
			End Try
		End Get
		Set(Value As Boolean)
			Dim bChanged As Boolean
			' DrawSelection runs only when the state actually changes.
			bChanged = (mbSelected <> Value)
			mbSelected = Value
			If bChanged Then DrawSelection()
		End Set
	End Property

	''' <summary>
	''' Date properties are ignored without a provider because no conversion to X is possible. Only
	''' the across-timeframes flag triggers GraphChange, and only when a picture is set.
	''' </summary>
	Public Overrides Sub SetProperties(nPropId As Short, Value As Object)
		Dim sSource As String = String.Empty
		Dim bGraphChange As Boolean
		Try
			Select Case nPropId
				Case enuTrendlineProp.enuLinePropStyle
					' Option Strict Off lets the Object value convert implicitly here and in the
					' next two cases.
					moSettings.lLineStyle = Value
				Case enuTrendlineProp.enuLinePropWidth
					moSettings.lLineWidth = Value
				Case enuTrendlineProp.enuLinePropColor
					moSettings.lColor = Value
				Case enuTrendlineProp.enuLinePropDate1
					If moDP IsNot Nothing Then
						mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					End If
				Case enuTrendlineProp.enuLinePropDate2
					If moDP IsNot Nothing Then
						mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					End If
				Case enuTrendlineProp.enuLinePropPrice1
					mfY1 = CSng(Value)
				Case enuTrendlineProp.enuLinePropPrice2
					mfY2 = CSng(Value)
				Case enuTrendlineProp.enuLinePropTag
					moSettings.lTag = CInt(Value)
				Case enuGraphProp.enuGraphType
					moSettings.GraphType = CType(Value, enuGraphType)
				Case enuGraphProp.enuGraphPropChartZone
					moSettings.nChartZone = CType(Value, enuPCDChartZone)
				Case enuGraphProp.enuGraphPropDataPeriod
					moSettings.nPeriod = CType(Value, enuPeriodicity)
				Case enuGraphProp.enuGraphPropDataCompression
					moSettings.nCompression = CShort(Value)
				Case enuGraphProp.enuGraphTPExchange
					moSettings.sTPExchange = CStr(Value)
				Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
					moSettings.bShowAcrossTimeframes = CBool(Value)
					bGraphChange = True
			End Select
			If bGraphChange And (Not moPCD Is Nothing) Then
				moPCD.GraphChange(Me)
			End If
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Sub

	Public Overrides Sub SetSettings(oValue As Byte())
		Dim sSource As String = String.Empty
		Try
			' The real-line flag comes from the stored byte; X is rebuilt now only when a provider
			' exists and both dates are nonzero, and otherwise Initialize does it later.
			moSettings.LoadFromBinary(oValue)
			mbRealLine = moSettings.nRealLine <> 0
			If mbRealLine And (Not moDP Is Nothing) And (moSettings.dX1 <> Date.FromOADate(0)) And (moSettings.dX2 <> Date.FromOADate(0)) Then
				mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
				mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
				mfY1 = moSettings.fY1
				mfY2 = moSettings.fY2
			End If
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Sub

	Public Overrides Sub SetTag(oValue As Object)
		Dim sSource As String = String.Empty
		Try
			moSettings.lTag = CInt(oValue)
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Sub

	Public Overrides ReadOnly Property Type() As enuGraphType
		Get
			Dim sSource As String = String.Empty
			Try
				' Always reports the cycle-lines graph type.
				Type = enuGraphType.enuGraphTypeCycleLines
			Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
				LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
			End Try
		End Get
	End Property

	Public Overrides Function Delete(fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
		Dim sSource As String = String.Empty
		Try
			Dim nSelect As enuSelect
			If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Function
			' Passing False skips the endpoint boxes, so only a hit on a cycle line counts. An
			' unplaced study still reports a hit because DoSelection returns Point2 for it.
			nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
			Delete = (nSelect <> enuSelect.enuSelectNone)
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	''' <summary>
	''' Shows the shared line-settings dialog modally and returns whether it reports changed
	''' settings.
	''' </summary>
	Public Overrides Function DoSettings(oParent As Object) As Boolean
		Dim sSource As String = String.Empty
		Try
			Dim oTLS As New frmTrendLineSet
			Call oTLS.Initialize(Me, moPCD)
			oTLS.Text = TL("Cycle Lines Study Settings")
			oTLS.ShowDialog()
			DoSettings = oTLS.SettingsChanged
		Catch xException As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSource)
			LogError(xException, Err.Number, Err.Description, xException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
		End Try
	End Function

	''' <summary>
	''' Draws 7-pixel boxes, 3 device pixels each side, around both points, matching the 3-pixel hit
	''' tolerance in DoSelection. Line style, width and draw mode are saved and put back afterwards.
	''' </summary>
	Private Sub DrawSelection()
		Dim fX1Dev As Single, fX2Dev As Single
		Dim fY1Dev As Single, fY2Dev As Single
		Dim nDrawModeOrig As enuPCDDrawMode
		Dim nLineStyleOrig As enuLineStyle
		Dim nPenWidthOrig As Short
		fX1Dev = moPCD.XUserToDev(mfX1, mlScale)
		fY1Dev = moPCD.YUserToDev(mfY1, mlScale)
		fX2Dev = moPCD.XUserToDev(mfX2, mlScale)
		fY2Dev = moPCD.YUserToDev(mfY2, mlScale)
		nDrawModeOrig = moPCD.DrawMode
		nLineStyleOrig = moPCD.LineStyle
		nPenWidthOrig = moPCD.LineWidth
		' XOR during a drag so the boxes erase along with the lines.
		moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
		moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
		moPCD.LineWidth = 1
		moPCD.ForeColor = moSettings.lColor
		' Scale 0 makes the box coordinates below device pixels.
		moPCD.DrawScale = 0
		moPCD.Line(enuLineFlags.B, fX1Dev - 3, fY1Dev - 3, fX1Dev + 3, fY1Dev + 3, HighLightColor(moPCD.BackColor))
		moPCD.Line(enuLineFlags.B, fX2Dev - 3, fY2Dev - 3, fX2Dev + 3, fY2Dev + 3, HighLightColor(moPCD.BackColor))
		moPCD.LineStyle = nLineStyleOrig
		moPCD.LineWidth = nPenWidthOrig
		moPCD.DrawMode = nDrawModeOrig
	End Sub

	''' <summary>
	''' Copies only the look (color, style, width and the across-timeframes flag) from the defaults;
	''' positions, period and tag stay as they are.
	''' </summary>
	Private Sub SetDefaultSettings(ByRef abySettings As Byte())
		Dim oSettings As New CDrawSettingsCycleLines
		oSettings.LoadFromBinary(abySettings)
		With moSettings
			.lColor = oSettings.lColor
			.lLineStyle = oSettings.lLineStyle
			.lLineWidth = oSettings.lLineWidth
			.bShowAcrossTimeframes = oSettings.bShowAcrossTimeframes
		End With
	End Sub

	''' <summary>
	''' Returns Point1 or Point2 for a click within 3 device pixels of an endpoint box when bBoxes
	''' is True, All for a click near a cycle line, and None otherwise. It relies on mfRec1, mfRec2
	''' and mfDistance from the last Draw.
	''' </summary>
	Private Function DoSelection(x As Single, y As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
		Dim fX1 As Single, fX2 As Single
		Dim fY1 As Single, fY2 As Single
		Dim fLeft As Single, fRight As Single
		Dim fTop As Single, fBottom As Single
		Dim fYDevTop As Single
		Dim nRec As Integer
		Dim nStepWidth As Integer
		Dim nRecEnd As Integer
		DoSelection = enuSelect.enuSelectNone
		' Cycle Lines
		If Not mbRealLine Then
			' Empty
			DoSelection = enuSelect.enuSelectPoint2
		Else
			' Real Line
			fX1 = moPCD.XUserToDev(mfX1, mlScale)
			' Coordinates are compared in device pixels because the mouse position arrives in
			' device units.
			fY1 = moPCD.YUserToDev(mfY1, mlScale)
			fX2 = moPCD.XUserToDev(mfX2, mlScale)
			fY2 = moPCD.YUserToDev(mfY2, mlScale)
			fLeft = fOri_X
			fTop = fOri_Y
			fRight = fOri_X + fWidth
			fBottom = fOri_Y + fHeight
			' With no distance there are no lines, and a zero loop step would never end.
			If mfDistance = 0 Then Exit Function
			' Min and Max keep the bounds test correct even if width or height is negative.
			If Not (x >= Math.Min(fLeft, fRight) And x <= Math.Max(fLeft, fRight) And y >= Math.Min(fTop, fBottom) And y <= Math.Max(fTop, fBottom)) Then Exit Function
			' Point 1 is tested first, so where both boxes overlap the click selects point 1.
			If bBoxes And (Math.Abs(x - fX1) <= 3) And (Math.Abs(y - fY1) <= 3) Then
				DoSelection = enuSelect.enuSelectPoint1
			ElseIf bBoxes And (Math.Abs(x - fX2) <= 3) And (Math.Abs(y - fY2) <= 3) Then
				DoSelection = enuSelect.enuSelectPoint2
			Else
				' right cycle lines
				fYDevTop = moPCD.YUserToDev(0, mlScale)
				nRecEnd = CInt(mfDistance)
				' Walks lines rightward from point 2's record and stops at the first one lying
				' right of the cursor. fX1 and fX2 are reused here as scratch.
				For nRec = CInt(mfRec2) To moDP.NumRec - 1 Step nRecEnd
					fX2 = ConvertDateToTBO(moDP.Date(nRec), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					fX1 = moPCD.XUserToDev(fX2, mlScale)
					If x < fX1 Then Exit For
					If PointOnLine(x, y, fX1, 0, fX1, fYDevTop, 4) Then
						DoSelection = enuSelect.enuSelectAll
						Exit For
					End If
				Next
				' left cycle lines
				nStepWidth = CInt(-mfDistance)
				' Walks left from mfRec1 and stops at the first line left of the cursor. When
				' point 1 precedes point 2 this is the record where Draw's left loop starts;
				' records 10 and 15 give 10 in both.
				For nRec = CInt(mfRec1) To 0 Step nStepWidth
					fX2 = ConvertDateToTBO(moDP.Date(nRec), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
					fX1 = moPCD.XUserToDev(fX2, mlScale)
					If x > fX1 Then Exit For
					If PointOnLine(x, y, fX1, 0, fX1, fYDevTop, 4) Then
						DoSelection = enuSelect.enuSelectAll
						Exit For
					End If
				Next
			End If
		End If
	End Function

	''' <summary>
	''' Records are found from the rounded X values, and any negative result is clamped to record 0.
	''' Points at records 15 and 10 give distance 5 in either order because of Abs; equal records
	''' give 0, which Draw and DoSelection treat as nothing to draw or hit.
	''' </summary>
	Private Sub CalculateCycleLines()
		mfRec1 = moDP.FindRecordByTBO(CInt(mfX1))
		mfRec2 = moDP.FindRecordByTBO(CInt(mfX2))
		If mfRec1 < 0 Then mfRec1 = 0
		If mfRec2 < 0 Then mfRec2 = 0
		If mfRec1 = mfRec2 Then
			mfDistance = 0
			Exit Sub
		End If
		mfDistance = Math.Abs(mfRec1 - mfRec2)
	End Sub

End Class
