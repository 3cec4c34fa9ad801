Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

<ComClass("E0A06920-769F-4F8F-9AE6-3641D552E2BE", "8C393F8D-489D-41DE-BA50-EDB4C2AC1B09")> Partial Public Class CRTData
	Implements DrasaDex.IOTRTData

	Implements IOTDataNotify
	' *****************************************************************************
	'   NAME:
	'       UpdateDPWithBars()
	'
	'   PURPOSE:
	'       Update data for a particular period/compression.
	'
	'   PARAMETERS:
	'       nIndex - Index into PC array of what we're updating.
	'       nNumRecs - the number of data elements passed
	'       nStartRec - the start index for the input elements
	'       dMaxDate - Maximum date to replace
	'       adDateTime() - The date element
	'       afOpen() - Open data inputs
	'       afHigh() - High data inputs
	'       afLow() - Low data inputs
	'       afClose() - Close data inputs
	'       afVolume() - Volume data inputs
	'       afOpenInt() - OpenInt data inputs
	'
	'   RETURNS:
	'       Number of records updated, -1 for error.
	'
	'
	' *****************************************************************************
	Private Function UpdateDPWithBars(ByVal nIndex As Integer, ByVal nNumRecs As Integer, _
									  ByVal nStartRec As Integer, ByVal dMaxDate As Date, _
									  ByRef adDateTime() As Date, _
									  ByRef afOpen() As Single, ByRef afHigh() As Single, _
									  ByRef afLow() As Single, ByRef afClose() As Single, _
									  ByRef afVolume() As Single, ByRef afOpenInt() As Single) As Integer

		Dim dDate As Date
		Dim nIndexOrig As Integer
		Dim nIndexMax As Integer
		Dim nNewIndexMax As Integer

		'Set the last requested value for this period/compression so we don't call the
		'data server again.
		With maryPCS(nIndex)

			' Set before any other check, so an empty response also counts as a request.
			.dRequested = Now
			If ((nNumRecs > 0) And (.oDP.NumRec > 0)) Then
				' For daily and longer bars (and any symbol type but 11), the first incoming bar
				' is mapped to its trade date before it is compared with the last stored bar, so a
				' different time zone on the incoming bars does not stop the match.
				If Not (OTUtility2016.CPeriod.IsIntradayPeriodicity(.oPeriod.BasePeriodicity) Or (mnSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeForex)) Then
					If .oTradePeriodPC.HasOvernightSessions Then
						' With overnight sessions, the lookup uses midnight of the bar's day plus
						' 1443 minutes (24 h 3 min), which is 00:03 of the following day.
						.oTradePeriodPC.AdjustDailyDate(adDateTime(0).Date.AddMinutes(1443), False, dDate)
					Else
						.oTradePeriodPC.AdjustDailyDate(adDateTime(0), False, dDate)
					End If
				Else
					dDate = adDateTime(0)
				End If
				' If the first incoming bar falls on the same date as the last stored bar, the
				' stored bar is deleted so the incoming one replaces it and no duplicate date is
				' left.
				If (dDate = .oDP.Date(.oDP.NumRec - 1)) Then
					'Added this so the last historical
					'bar won't get erased/overwritten
					'by 'Current' bar if the time zones
					'differ.
					.oDP.DeleteData(.oDP.NumRec - 1)
				End If
			ElseIf ((.oDP.NumRec = 0) AndAlso Not .InitialDataLoaded) Then
				.InitialDataLoaded = True
			End If

			' A forex symbol does not let zero-volume bars be reused.
			Dim bAllowReuseOfVolumeZeroBars As Boolean = (Me.mnSymbolType <> DrasaDex.enuSymbolType.enuSymbolTypeForex)
			nIndexOrig = .oDP.AddBarsToDP(nNumRecs, afOpen, afHigh, afLow, afClose, afVolume, adDateTime, afOpenInt, bAllowReuseOfVolumeZeroBars)
			' Date.MaxValue means there is no upper date limit.
			If (dMaxDate <> Date.MaxValue) Then
				' Make sure we remove unwanted bars after the initial
				' date-restricted data load:
				nIndexMax = .oDP.FindRecordByDate(dMaxDate)
				' A negative index means no bar matched dMaxDate, and nothing is deleted.
				If (nIndexMax >= 0) Then
					.oDP.DeleteData(nIndexMax)
				End If
				' After trimming, the return value is the remaining bar count. Otherwise it is
				' whatever AddBarsToDP returned.
				nNewIndexMax = .oDP.NumRec
			Else
				nNewIndexMax = nIndexOrig
			End If
			UpdateDPWithBars = nNewIndexMax

		End With

	End Function
	Private Sub SaveDP(ByVal oDP As DrasaDex.IOTDP, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer, ByVal dStartDateRequested As Date)

		Dim nNumBarsSaveCheck As Integer
		Dim oLoadSave As DrasaDex.INSLoadSave

		' A composite symbol is never saved.
		If (mnSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeComposite) Then
			Return
		End If
		'Never save fewer bars than the max # of bars to be saved,
		'to avoid data loss.
		nNumBarsSaveCheck = nNumBars
		' With nNumBars = 500 and MaxBarsSaved = 2000, the save uses 2000.
		If (nNumBarsSaveCheck < goDataServer.MaxBarsSaved) Then
			nNumBarsSaveCheck = goDataServer.MaxBarsSaved
		End If

		' The ReadOnly check below must stay behind AndAlso, because oLoadSave may be Nothing.
		oLoadSave = goDataServer.goRTLoadSave

		'We probably want to save the historical data from force to disk so as to
		'avoid having to load it from the data server the next time.
		If (((Not oLoadSave Is Nothing) And (oDP.NumRec > 0)) AndAlso (Not oLoadSave.ReadOnly)) Then
			' Save off historical data for the past year/past number of bars (NumBars)
			oLoadSave.SaveData(msSymbol, msCountry, oDP.TradePeriodPC.Exchange, mnSymbolType, msSymbol, _
							   msDataPath, If(goProfile Is Nothing, DrasaDex.enuProfileMode.enuEOD, goProfile.ProfileMode), nPeriodicity, nCompression, _
							   False, oDP.NumRec, oDP.ArrDate, oDP.ArrOpen, oDP.ArrHigh, _
							   oDP.ArrLow, oDP.ArrClose, oDP.ArrVolume, oDP.ArrOpenInt, nNumBarsSaveCheck, dStartDateRequested)
		End If
	End Sub
	Private Sub CreateDP_RT(ByVal nIndex As Integer, ByVal bLoadFromLowerTimeframes As Boolean, ByVal bNotify As Boolean)

		Const sPROCEDURE As String = "CreateDP_RT"

		' If the update was a means to load historical data, update the DP with this data
		' and adjust StartDate accordingly:
		Dim dEndDateRequested As Date
		Dim bDataIsOld As Boolean
		Dim eBasePeriodicity As DrasaDex.enuPeriodicity
		Dim nBaseCompression As Short
		Dim nPCRec As Integer

		Dim oTradePeriodPCBase As DrasaDex.INSTradePeriodPC
		Dim nMinRecsBase As Integer

		Dim dNow As Date
		Dim dFullStartDateAdjusted As Date
		Dim oNotify As IOTDataNotify
		Dim dEndDateRequestedAdjusted As Date

		'Validate base PC
		With maryPCS(nIndex)

			' With no base periodicity, intraday with compression 1 is used for the trade period
			' and date arithmetic.
			If (.oPeriod.BasePeriodicity = DrasaDex.enuPeriodicity.enuPeriodInvalid) Then
				eBasePeriodicity = DrasaDex.enuPeriodicity.enuPeriodMinutes
				nBaseCompression = 1
			Else
				eBasePeriodicity = .oPeriod.BasePeriodicity
				nBaseCompression = .oPeriod.BaseCompression
			End If

			' A calculated period needs its base period in the array. If the base is missing, the
			' sub exits without a DP, without setting InitialDataLoaded, and without notifying.
			If (.oPeriod.Calculated And (.oPeriod.BasePeriodicity <> DrasaDex.enuPeriodicity.enuPeriodInvalid)) Then
				'This is a calculated period/compression (such as Weekly or Monthly. Get it from
				'the PC arrays.
				nPCRec = PCRecordIndex(eBasePeriodicity, nBaseCompression)
				If (nPCRec < 0) Then
					Exit Sub
				End If
				oTradePeriodPCBase = maryPCS(nPCRec).oTradePeriodPC
				nMinRecsBase = maryPCS(nPCRec).MinRecs
			Else
				If (.oPeriod.TimeBased) Then
					'This is an aggegated PC such as daily tick. Get the information
					'from here.
					oTradePeriodPCBase = maryPCS(nIndex).oTradePeriodPC
					nMinRecsBase = maryPCS(nIndex).MinRecs
				Else
					'Get trade period information from trade period object.
					oTradePeriodPCBase = goTradePeriodMgr.GetReference(msSymbol, msCountry, msExchange, _
								 eBasePeriodicity, nBaseCompression, DrasaDex.enuNSTimeZone.enuTZInvalid, Nothing)
					nMinRecsBase = maryPCS(nIndex).MinRecs
				End If
			End If


			' Get the current time to determine the start date:
			dNow = DataNow()

			' Set the full start date to fill the DP:
			dFullStartDateAdjusted = oTradePeriodPCBase.DateBarsAfter(dNow, -nMinRecsBase)
			' Saved data has already been pre-processed, so load it and see if it's
			' up to date.  If it is, then just load live data from the start of the current
			' bar/tick.  If it's not, then load historical data as well:
			If (.oPeriod.BasePeriodicity <> DrasaDex.enuPeriodicity.enuPeriodInvalid) Then
				' Only a period that has a base periodicity loads stored data. Otherwise
				' bDataIsOld stays False, and the data is taken as up to date.
				Call LoadRTData(eBasePeriodicity, nBaseCompression, _
								dFullStartDateAdjusted, maryPCS(nIndex).MinRecs, _
								maryPCS(nIndex).oDP, maryPCS(nIndex).oTradePeriodPC.Exchange, _
								bLoadFromLowerTimeframes, bDataIsOld, _
								.dLastSaved, .dStartDateRequested)
			End If
			.bDataSavedUpToDate = Not bDataIsOld

			If (.oDP.NumRec > 0) Then
				' If the last stored bar is earlier than the start of the MinRecs window, the DP
				' is rebuilt empty so no gap is left inside it. Test profiles keep their data.
				If (Not goWorld.IsTestProfile AndAlso (.oDP.Date(.oDP.NumRec - 1) < dFullStartDateAdjusted)) Then
					' The last date in the RT data object precedes the full start date
					' requested.
					' This is the case in which we've booted up with a RT profile for
					' the current day a few hours into the past (OEP, mostly). If we've got data
					' for the current day from OEP, and the last known closing date is in the
					' previous day, then we would have a data gap between maxdate in the DP
					' and mindate in the loaded data to fill from OEP (dFullStartDateAdjusted defined above).
					' We fix this by reinitializing our data, as some gap might exist in the DP too.
					.oDP = New CDP
					Call InitializeDP(.oDP, .oPeriod)
				End If
			Else
				'Initialize the DP.
				.oDP = New CDP
				Call InitializeDP(.oDP, .oPeriod)
			End If
			If (.oDP Is Nothing) Then
				.oDP = New CDP
				Call InitializeDP(.oDP, .oPeriod)
			End If


			If (Me.mnSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeOption) Then
				'Set to not call again.
				.DataLoadIsPending = False

			ElseIf (.oDP.NumRec <= 0) Then
				'We will set this to be not pending data in the logic below.
				.DataLoadIsPending = True

			ElseIf (Not goSecurity.AuthorizedRT) Then
				' Without RT permission, the flag is cleared only when the last bar already
				' reaches the current trade date. Otherwise it keeps its value.
				If (.oDP.Date(.oDP.NumRec - 1) >= oTradePeriodPCBase.MakeTradeDate(dNow)) Then
					'Indication that if we don't have permission to load RT data, then do
					'not re-load it. The check is made against the date of the trade session,
					'rather than NOW, to avoid the calls querying the data server (and
					'returning empty data when the market is closed) every tick.
					.DataLoadIsPending = False
				End If

			Else
				'Adjust start date to prevent overlapping of responses,
				'incidences of No data received, etc.

				dEndDateRequested = oTradePeriodPCBase.DateBarsAfter(dNow, -.MinRecs + 1)
				dEndDateRequestedAdjusted = dEndDateRequested

				' Intraday: 15 minutes past now. Other periodicities: the trade date of now.
				Dim dNextBar As Date = OTUtility2016.modUtility.TIIf(eBasePeriodicity = DrasaDex.enuPeriodicity.enuPeriodMinutes, dNow.AddMinutes(15), oTradePeriodPCBase.MakeTradeDate(dNow))
				' #1/1/1900# means the data has never been saved, and then no adjustment is made.
				If (.dLastSaved <> #1/1/1900#) Then
					' Adjust the start date to account for RT data adjustments:
					dEndDateRequestedAdjusted = AdjustStartDate(.oDP.Date(.oDP.NumRec - 1), .dLastSaved, oTradePeriodPCBase)
				End If

				If ((Not goProfile Is Nothing) AndAlso goProfile.IsEODProfile) Then
					.DataLoadIsPending = False

				Else

					' Stays pending only if the adjusted end date is not after dNextBar, the
					' periodicity has history, and the global mode is not EOD.
					.DataLoadIsPending = Not ((dEndDateRequestedAdjusted > dNextBar) _
																 OrElse Not HaveHistory(maryPCS(nIndex).oPeriod.Periodicity) _
																 OrElse (goGlobals.Mode = DrasaDex.enuMode.EOD_MODE))
				End If


				If (.DataLoadIsPending = False) Then


					TraceInfo("{0}:{1} {2}/{3}: " & sPROCEDURE & " - Saved data up-to-date. Now={4}, StartDate={5}, StartDateAdjusted={6}, LastSaved={7}", _
							  msExchange, msSymbol, CInt(.oPeriod.Periodicity), .oPeriod.Compression, _
							  dNow, dEndDateRequested, dEndDateRequestedAdjusted, .dLastSaved)

				End If

			End If

			' Make sure any trendlines are attached to the DP:
			Call AttachTrendLineToDP(.oDP)
			' Set even while a load is still pending.
			.InitialDataLoaded = True

			If (bNotify) Then
				' The lock is held for every listener call. Nothing entries are skipped.
				SyncLock Me.mcolNotify
					For Each oNotify In mcolNotify
						If Not (oNotify Is Nothing) Then
							oNotify.NotifyChange(Me, enuDataChangedType.enuRTData_Initialize, .oPeriod.Periodicity, .oPeriod.Compression)
						End If
					Next oNotify
				End SyncLock
			End If

		End With

	End Sub

	Private Sub CreateDP_EOD(ByVal nIndex As Integer, ByVal bNotify As Boolean)

		Dim nTickSize As Double
		Dim dLoadedStartDate As Date
		Dim bLoadedAdjustNumRec As Boolean
		Dim oDPLoaded As CDP

		Dim ePrice As Single
		Dim eHigh As Single
		Dim eLow As Single
		Dim eOpen As Single
		Dim eVolumePrinted As Single
		Dim dStartDate As Date
		Dim nDPFinalNumRec As Integer
		Dim dDPFinalDate As Date
		Dim dUpdated As Date
		Dim oSymbol As DrasaDex.INSSymbol
		Dim oNotify As IOTDataNotify
		Dim dDate As Date

		If (OTUtility2016.CPeriod.IsIntradayPeriodicity(maryPCS(nIndex).oPeriod.Periodicity)) Then
			Exit Sub
		End If
		If (OTUtility2016.CPeriod.IsIntradayPeriodicity(maryPCS(nIndex).oPeriod.BasePeriodicity)) Then
			Exit Sub
		End If

		' The shared data symbol object is reset and pointed at this symbol. Its "Updated" field
		' is read and written further down.
		goDataSymbolObject.Reset()
		goDataSymbolObject.SymType = mnSymbolType
		goDataSymbolObject.SetSymbol(msSymbol, "CRTData.CreateDP_EOD")
		' A CSymbol is built only for these symbol types. For other types oSymbol stays Nothing
		' and nTickSize stays 0.
		If ((mnSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeIndex) Or (mnSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeStockSpread) Or (mnSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeForex) Or (mnSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeOptionSpreadIndex)) Then
			oSymbol = New CSymbol
			oSymbol.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, "CRTData.CreateDP_EOD")
			nTickSize = oSymbol.TickSize
		End If

		With maryPCS(nIndex)

			If (Not mbCallLoadOTData) Then

				'If the indicator is not using a future contract, get the dp based
				'on the contract ticker.
				If (goGlobals.Mode <> DrasaDex.enuMode.COT_MODE) _
									AndAlso goGlobals.OnDemand _
									AndAlso (Len(goDataSymbolObject.PathName) = 0) Then
					' The global symbol is set only outside COT mode, in on-demand mode, and when
					' the symbol object has no path.
					goDataServer.SetGlobalSymbol(Me.msSymbol, Me.mnSymbolType)
				End If

				'Resolve WM contract problem
				dDate = .oTradePeriodPC.MakeTradeDate(DataNow())

				oDPLoaded = CType(goOTProcessCallback.LoadOTDataNET(goDataSymbolObject, dDate, _
														CType(-1, DrasaDex.enuSymbolType), .oPeriod, _
														bLoadedAdjustNumRec, dLoadedStartDate), CDP)
				If (oDPLoaded Is Nothing) Then
					' The host served no bars: the daily bars are read from the data files through the load/save object.
					Dim bDataIsOld As Boolean, dLastSaved, dRequested As Date
					LoadRTData(DrasaDex.enuPeriodicity.enuPeriodDaily, 1, Date.MinValue, 0, oDPLoaded, msExchange, False, bDataIsOld, dLastSaved, dRequested)
					If (oDPLoaded IsNot Nothing) AndAlso (oDPLoaded.NumRec = 0) Then oDPLoaded = Nothing
				End If

				' With no loaded data, an empty DP is kept so that later requests find one.
				If (oDPLoaded Is Nothing) Then
					'Create a dp and save it in the RT cache. We do have all info needed next time
					'we get a request for this DP.
					'This is a problem with the contract roll mechanism to be fixed. Should see if
					'the last month (or D minus something) is in. If so, use it.
					.oDP = New CDP
					InitializeDP(.oDP, .oPeriod)

				Else
					Me.mbAdjustNumRec = bLoadedAdjustNumRec
					mdStartDate = dLoadedStartDate

					' The option data of the DP being replaced is unloaded before the new DP takes
					' its place.
					If (Not .oDP Is Nothing) Then If (Not .oDP.OptionData Is Nothing) Then goOptionsDataManager.UnloadOptionable(.oDP.OptionData)
					If .oPeriod.Periodicity = DrasaDex.enuPeriodicity.enuPeriodDaily Then
						.oDP = oDPLoaded
					Else
						' For non-daily periods, the loaded daily bars are added into the existing
						' DP rather than replacing it.
						SetWeeklyDPFromLoadOTData(oDPLoaded, .oDP)
						SetWeeklyDPFields(.oDP, .oDP.GetDPMgr, goDataSymbolObject, bLoadedAdjustNumRec, dLoadedStartDate)
					End If
				End If

				If (.oDP.ProfitData Is Nothing) Then
					Call SetProfitData(.oDP, oSymbol)
				End If

				'Set the price factor of the created DP.
				If (.oDP.SymbolType = DrasaDex.enuSymbolType.enuSymbolTypeStockSpread) Then
					' Spread DPs always use a price factor of 1.
					.oDP.ProfitData.PriceFactor = 1
				End If

				If (.oDP.OptionData Is Nothing) Then
					.oDP.OptionData = goGlobals.goOptionsDataManager.LoadOptionable(msSymbol, msCountry, msExchange, mnSymbolType)
				End If
				.oDP.Name = msName
				.oDP.Group = msGroup

				' Set even when the load returned Nothing, so LoadOTDataNET is tried only once per
				' instance. Later calls take the Else branch.
				mbCallLoadOTData = True ' Make sure we only do this once!

				nDPFinalNumRec = .oDP.NumRec
				If nDPFinalNumRec > 0 Then
					dDPFinalDate = .oDP.Date(nDPFinalNumRec - 1)
					'Update 'Updated' field to the latest date found in the DP to avoid false-
					'-data-out-of-date logic in LoadDPNET.
					dUpdated = goDataSymbolObject.GetFieldDate("Updated")
					' Moves "Updated" forward to the last bar's date when that date is later.
					If (dDPFinalDate > dUpdated) Then
						goDataSymbolObject.SetField("Updated", dDPFinalDate)
					ElseIf (dDPFinalDate = dUpdated) Then
						eOpen = .oDP.ArrOpen(nDPFinalNumRec - 1)
						eHigh = .oDP.ArrHigh(nDPFinalNumRec - 1)
						eLow = .oDP.ArrLow(nDPFinalNumRec - 1)
						ePrice = .oDP.ArrClose(nDPFinalNumRec - 1)
						eVolumePrinted = .oDP.ArrVolume(nDPFinalNumRec - 1)
						If Not (eOpen = goDataSymbolObject.GetFieldSingle("Open")) Or _
							Not (eHigh = goDataSymbolObject.GetFieldSingle("High")) Or _
							Not (eLow = goDataSymbolObject.GetFieldSingle("Low")) Or _
							Not (ePrice = goDataSymbolObject.GetFieldSingle("Close")) Or _
							Not (eVolumePrinted = goDataSymbolObject.GetFieldSingle("Volume")) Then
							goDataSymbolObject.SetField("Updated", goGlobals.OT_Now)
						End If
					End If
				End If

			Else
				If (.oDP Is Nothing) Then
					.oDP = New CDP
					.oDP.Initialize(msSymbol, msCountry, msExchange, _
					   mnSymbolType, nTickSize, .oPeriod, .oTradePeriodPC, New CDPMgr, Nothing, Nothing, True)
				End If
				If (.oDP.NumRec = 0) Then
					SetWeeklyDPByDPW(.oDP)
				End If

				.oDP.Name = msName
				.oDP.Group = msGroup

			End If

			.DataLoadIsPending = False
			'Set the flag to indicate that the initial data loading has been completed.
			.InitialDataLoaded = True

			'Address delayed updates to the eod cache file and to the quote server.
			dStartDate = GetPreviousCloseDate(goGlobals.OT_Now, .oTradePeriodPC)

			' Outdated when the previous close cannot be found (GetPreviousCloseDate returned
			' Nothing), when "Updated" is older than that close, or when the DP is empty.
			.DataOutdated = (dStartDate = Date.MinValue) Or _
				  (goDataSymbolObject.GetFieldDate("Updated") < dStartDate) Or _
				  (If((Not .oDP Is Nothing), (.oDP.NumRec = 0), False))

			If (bNotify) Then

				SyncLock Me.mcolNotify
					For Each oNotify In mcolNotify
						If Not (oNotify Is Nothing) Then
							' Charts get the initialize notice only while the DP holds no more
							' than MinRecs bars. Other listeners always get it.
							If Not (oNotify.IsChart) OrElse (.oDP.NumRec <= .MinRecs) Then
								oNotify.NotifyChange(Me, enuDataChangedType.enuRTData_Initialize, .oPeriod.Periodicity, .oPeriod.Compression)
							End If
						End If
					Next oNotify
				End SyncLock
			End If
		End With

		' oSymbol is Nothing for the other symbol types, hence the null-conditional call.
		oSymbol?.Dispose()

	End Sub

#Region "Real-Time - Create and Set DPs"
	Private Sub SetWeeklyDPFields(ByRef oDp As CDP, ByVal oDPMgr As DrasaDex.IOTDPMgr, _
								  ByVal oSymbol As CSymbol, ByVal bAdjustNumRec As Boolean, _
								  ByVal dStartDate As Date)
		Dim dtStartD As Date
		Dim dtEndD As Date
		Dim nNumRec As Integer

		nNumRec = oDp.NumRec
		If nNumRec = 0 Then Exit Sub
		' The symbols are compared case-insensitively. On a mismatch, nothing is written.
		If StrComp(oSymbol.Symbol, oDp.Symbol, CompareMethod.Text) <> 0 Then
			Log("Symbols don't match for DP and Symbol object")
			Exit Sub
		End If
		If nNumRec > 0 Then
			' The first bar's day goes to "Start" and the last bar's day goes to "End". DateSerial
			' drops the time of day.
			dtEndD = oDp.Date(0)
			dtEndD = DateSerial(Year(dtEndD), Month(dtEndD), Day(dtEndD))
			dtStartD = oDp.Date(nNumRec - 1)
			dtStartD = DateSerial(Year(dtStartD), Month(dtStartD), Day(dtStartD))
		End If
		oSymbol.SetField("Start", IIf(nNumRec > 0, dtEndD, Nothing))
		oSymbol.SetField("End", IIf(nNumRec > 0, dtStartD, Nothing))

		If (nNumRec > 0) Then
			SetDPWithProfitDataNET(False, oDp, oSymbol.SymType, oDp.TradePeriodPC, oDPMgr)
			If bAdjustNumRec Then AdjustDPStartDate(oDp, dStartDate)
		End If
	End Sub
	Private Sub AdjustDPStartDate(ByRef oDP As CDP, ByVal dStartDate As Date)
		' The DP is reprocessed only when ReduceDataByStartDate reports True.
		If oDP.ReduceDataByStartDate(dStartDate) Then oDP.ProcessDP(True, True, 0, False)
	End Sub
	Private Sub SetWeeklyDPFromLoadOTData(ByVal oDPD As CDP, ByRef oDPW As CDP)
		With oDPD
			' An empty daily DP leaves the weekly DP unchanged.
			If .NumRec > 0 Then
				oDPW.AddBarsToDP(oDPD.NumRec, oDPD.ArrOpen, oDPD.ArrHigh, oDPD.ArrLow, oDPD.ArrClose, oDPD.ArrVolume, oDPD.ArrDate, oDPD.ArrOpenInt, Me.mnSymbolType <> DrasaDex.enuSymbolType.enuSymbolTypeForex)
				oDPW.SetSeasonalityData(oDPD.SeasonalityData)
				oDPW.SetCOTCmdtyData(oDPD.COTCmdtyData)
				oDPW.OptionData = oDPD.OptionData
			End If
		End With
	End Sub
	Private Sub SetWeeklySpreadDp(ByVal oDpD As CDP, ByRef oDPW As CDP)
		' Only spread and option spread DPs are handled here.
		If oDpD.SymbolType <> DrasaDex.enuSymbolType.enuSymbolTypeStockSpread And oDpD.SymbolType <> DrasaDex.enuSymbolType.enuSymbolTypeOptionSpread Then Exit Sub

		Dim oCRTdp1, oCRTdp2 As CRTData
		Dim oD1, oDpW1, oD2, oDpW2 As CDP
		oD1 = oDpD.PairDP1
		If oD1 Is Nothing Then Exit Sub
		oCRTdp1 = goDataServer.GetReference(oD1.Symbol, oD1.Country, oD1.Exchange, oD1.SymbolType, Nothing)
		oDpW1 = oCRTdp1.DPObject(oDPW.Periodicity, oDPW.Compression)
		oD2 = oDpD.PairDP2
		goDataServer.FreeReference(oCRTdp1, Nothing)
		If oD2 Is Nothing Then Exit Sub
		oCRTdp2 = goDataServer.GetReference(oD2.Symbol, oD2.Country, oD2.Exchange, oD2.SymbolType, Nothing)
		oDpW2 = oCRTdp2.DPObject(oDPW.Periodicity, oDPW.Compression)
		goDataServer.FreeReference(oCRTdp2, Nothing)

		If oD1 Is Nothing Or oD2 Is Nothing Then Exit Sub
		If oD1.NumRec = 0 Then Exit Sub
		If oD2.NumRec = 0 Then Exit Sub

		SetWeeklyDPFromLoadOTData(oD1, oDpW1)
		SetWeeklyDPFromLoadOTData(oD2, oDpW2)

		'We now have the DPs for the pairs. Create the spread from there.
		oDPW = OTVotingEngine2016.CDP.CreateSpreadDP(oDpW1, oDpW2, oDpD.Symbol, oDpD.SymbolType, oDPW.Periodicity, oDpD.SpreadOperation, oDpD.RightEdgePairWeight1, oDpD.RightEdgePairWeight2, oDpD.GetDPMgr)
		oDPW.SetSeasonalityData(oDpD.SeasonalityData)
		oDPW.SetCOTCmdtyData(oDpD.COTCmdtyData)
		oDPW.ProfitData = oDpD.ProfitData
	End Sub
	Private Sub SetWeeklyDPByDPW(ByRef oDPW As CDP)
		Dim nNDX As Integer
		Dim oDPD As CDP

		'Set the prices.
		nNDX = PCRecord(DrasaDex.enuPeriodicity.enuPeriodDaily, 1)
		' The weekly DP is filled from the daily, compression 1 DP.
		oDPD = maryPCS(nNDX).oDP
		If oDPD.SymbolType = DrasaDex.enuSymbolType.enuSymbolTypeStockSpread Or oDPD.SymbolType = DrasaDex.enuSymbolType.enuSymbolTypeOptionSpread Then
			SetWeeklySpreadDp(oDPD, oDPW)
		Else
			SetWeeklyDPFromLoadOTData(oDPD, oDPW)
		End If
	End Sub
	Private Sub SetWeeklyDPByDPD(ByVal oDPD As CDP)
		Dim nNDX As Integer
		Dim oDPW As CDP

		'Set the prices.
		nNDX = PCRecord(DrasaDex.enuPeriodicity.enuPeriodWeekly, 1)
		' Appends the given daily bars to the weekly, compression 1 DP.
		oDPW = maryPCS(nNDX).oDP
		SetWeeklyDPFromLoadOTData(oDPD, oDPW)
	End Sub
#End Region

#Region "Real-Time - DataTable Management"

#Region "Data Management"

#Region "Data Return Utilities"


	Private Function GetPreviousCloseDate(ByVal dStartDate As Date, ByVal oTradePeriodPC As DrasaDex.INSTradePeriodPC) As Date

		Dim oSessionOpen As Date
		Dim oSessionClose As Date

		' Any date before the checked minimum returns Nothing, which is Date.MinValue.
		If (dStartDate < #1/2/1970#) Then
			'Error.
			Return Nothing
		End If

		'Get the month/day/year from the start date. Later test if today is before the start time.
		oSessionOpen = oTradePeriodPC.MakeOpenDate(dStartDate)
		If (oSessionOpen < #1/2/1970#) Then
			'Error.
			Return Nothing
		End If

		oSessionClose = oTradePeriodPC.MakeCloseDate(oSessionOpen)
		If (oSessionClose < #1/2/1970#) Then
			'Error.
			Return Nothing
		End If

		' If today's session closes after the given time, the last close is the previous trade
		' date's close. Otherwise it is today's close.
		If (oSessionClose > dStartDate) Then
			'If the close time for this day is after the current time, then the
			'last close time is the previous day.
			oSessionClose = oTradePeriodPC.PrevTradeDate(oSessionOpen)
			If (oSessionClose < #1/2/1970#) Then
				'Error.
				Return Nothing
			End If

			oSessionClose = oTradePeriodPC.MakeCloseDate(oSessionClose)
			If (oSessionClose < #1/2/1970#) Then
				'Error.
				Return Nothing
			End If
		End If

		Return oSessionClose
	End Function
#End Region

	'*****************************************************************************
	'NAME:
	'    UpdateDPAndNotifyClients
	'
	'PURPOSE:
	'    This event is raised within the Data class when the symbols data arrays
	'    need to be updated.  This is typically triggered by a tick arriving at
	'    the Data Server.  The Symbol looks after processing the data arrays with
	'    the new tick information within the ProcessTick method.
	'
	'    Once the arrays have been processed with the incoming tick information,
	'    this procedure will trigger a UpdateDPAndNotifyClients event which causes
	'    the D
	'
	'INPUT:
	'    bLastTick - Whether or not this is the last tick
	'    nDailyFields - Number of fields in the daily DP.
	'    bUpdateDaily - Whether or not the daily DP needs to be updated. (Only for 30 min).
	'
	'RESULTS:
	'
	'*****************************************************************************
	Private Function UpdateDPAndNotifyClients(ByVal bLastTick As Boolean, ByVal nDailyFields As Integer, ByVal bUpdateDaily As Boolean) As Boolean

		Dim nResult As Integer
		Dim bUpdatesOccurred As Boolean

		Dim nIndex As Integer
		Dim bDataLoadIsPending As Boolean
		Dim nNumRecs As Integer
		Dim bMustNotifyFormingBars As Boolean
		Dim bMustNotifyPriorBarCompletion As Boolean

		bUpdatesOccurred = False

		'Update the graphs for the data lines.
		For nIndex = 0 To mnPCCount - 1

			'Do not process the data if the historical data is being loaded.
			With maryPCS(nIndex)

				' A calculated (not time-based) period also waits on its base period's pending
				' flag. If the base period is not in the array, only its own flag is used.
				If Not .oPeriod.TimeBased And .oPeriod.BasePeriodicity <> DrasaDex.enuPeriodicity.enuPeriodInvalid Then
					If PCRecordIndex(.oPeriod.BasePeriodicity, .oPeriod.BaseCompression) < 0 Then
						bDataLoadIsPending = .DataLoadIsPending
					Else
						bDataLoadIsPending = .DataLoadIsPending OrElse maryPCS(PCRecord(.oPeriod.BasePeriodicity, .oPeriod.BaseCompression)).DataLoadIsPending
					End If
				Else
					bDataLoadIsPending = .DataLoadIsPending
				End If

				' Ticks buffered while a load is pending are not processed here, and the reset at
				' the end of the loop drops them.
				If (Not .oDP Is Nothing) And ((.nTicks > 0) Or bUpdateDaily) And (Not bDataLoadIsPending) Then

					Dim nOldNumRec As Integer
					nNumRecs = .oDP.NumRec
					nOldNumRec = nNumRecs
					nResult = -1
					bMustNotifyFormingBars = False
					bMustNotifyPriorBarCompletion = False

					If (.nTicks > 0) Then
						'Do not call the routine that updates the ArrXXX arrays directly.

						'Process ticks into the DP. First, however, use the array arguments,
						'then resize the array when all the data has been processed (to avoid
						're-dimensioning the arrays for every tick, which would be a performance
						'hog). Then check if we need to restore the size of those arrays (i.e.,
						'the number of ticks in MaxTicks) to avoid the performance hogging issue
						'explained above on the next tick processing:

						' Make 'UpdateDPWithTicks' a function, since the daily DP is processed independently 'UpdateDailyBar':
						nResult = .oDP.ProcessTicks(.adTimes, .afPrices, .afVolume, .nTicks)

						' Optimize arrays for performance: resize them to MaxTicks
						' if NumTicks is too small (i.e., market is highly active).
						If ((nResult >= 0) And (.nTicks < 10) And (.nMaxTicks >= 100)) Then
							' ReDim to 25 keeps indices 0 to 25, which is 26 slots. Buffers of 100
							' or more slots are shrunk only when fewer than 10 ticks came in.
							.nMaxTicks = 25
							ReDim Preserve .adTimes(.nMaxTicks)
							ReDim Preserve .afPrices(.nMaxTicks)
							ReDim Preserve .afVolume(.nMaxTicks)
						End If

					End If

					'Update the Daily bar if the DP is daily or weekly
					'and the update is coming from UpdateLowerTimeFrames (UpdateDaily)
					If ((bUpdateDaily) And ((maryPCS(nIndex).oPeriod.Periodicity = DrasaDex.enuPeriodicity.enuPeriodDaily) Or _
						  (maryPCS(nIndex).oPeriod.Periodicity = DrasaDex.enuPeriodicity.enuPeriodWeekly))) Then
						' A successful daily bar update turns a negative tick result into 0, so
						' the bar still counts as changed.
						If (UpdateDailyBar(nIndex, nDailyFields) And nResult < 0) Then
							'This overwrites the fact that some data are outside the daily data boundaries.
							nResult = 0
						End If
					End If

					' Any non-negative result marks the saved data as stale; only a negative
					' result counts as up to date.
					maryPCS(nIndex).bDataSavedUpToDate = nResult < 0

					bUpdatesOccurred = bUpdatesOccurred Or Not maryPCS(nIndex).bDataSavedUpToDate

					'Notify clients of changes in data.
					If (.oDP.NumRec > 0) Then

						If (bLastTick) Then
							If (maryPCS(nIndex).nTicks > 0) Then
								.dLastTick = .adTimes(.nTicks - 1)
								' The first tick seen becomes the baseline for later
								' notifications.
								If (.dLastTickNotified = Date.MinValue) Then
									.dLastTickNotified = .dLastTick
								End If
								' Start of the bar after the last stored one.
								.dNextBar = .oTradePeriodPC.NextTradeDate(.oDP.Date(.oDP.NumRec - 1))

								'Determine if there is a forming bar during the time spanned by
								'these ticks, so that forming bar notifications are neatly batched.
								If (nResult = 0) Then
									bMustNotifyFormingBars = MustNotifyFormingBars(nIndex, .oPeriod.Periodicity, .oPeriod.Compression)
									bMustNotifyPriorBarCompletion = _
																		MustNotifyPriorBarCompletion(nIndex, .oPeriod.Periodicity, .oPeriod.Compression)
								End If

							End If
						End If
					End If

					' Notify when a positive result changed the bar count, or when a forming bar
					' or prior bar completion must be reported.
					If ((nResult > 0) AndAlso (nOldNumRec <> .oDP.NumRec)) Or bMustNotifyFormingBars _
					  Or bMustNotifyPriorBarCompletion Then

						SetDataStatus()
						'Notify clients of changes in data.
						NotifyBarsByIndex(nIndex, nResult)

						maryPCS(nIndex).dLastTickNotified = maryPCS(nIndex).dLastTick
						maryPCS(nIndex).fLastUpdated = DateAndTime.Timer

						If (bMustNotifyPriorBarCompletion) Then
							Call SetPriorBarCompletionStats(nIndex, .oPeriod.Periodicity, .oPeriod.Compression)
						End If

					End If

				End If

				'Always set to zero to prevent double updating.
				.nTicks = 0

			End With
		Next nIndex

		UpdateDPAndNotifyClients = bUpdatesOccurred


	End Function

#End Region
#End Region

	Private Function GetNetChangeDP() As DrasaDex.CNSDPBase

		'Gets the netchange DP
		Dim nNDX As Integer
		Dim oFullDP As DrasaDex.CNSDPBase

		If (mnPCCount = 0) Then
			Return Nothing
		End If

		' The first daily DP that exists is preferred. Otherwise the first entry's DP is returned,
		' which may be Nothing.
		oFullDP = maryPCS(0).oDP
		For nNDX = 0 To mnPCCount - 1
			With maryPCS(nNDX)
				If (Not .oDP Is Nothing) Then
					If (.oPeriod.Periodicity = DrasaDex.enuPeriodicity.enuPeriodDaily) Then
						oFullDP = .oDP
						Exit For
					End If
				End If
			End With
		Next nNDX
		Return oFullDP

	End Function


End Class
