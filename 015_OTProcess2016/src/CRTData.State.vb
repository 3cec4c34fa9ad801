Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

' The rest of CRTData: the symbol, its bar series by period/compression (maryPCS), the listeners,
' and the members the data server, the data managers and the analyses call.
Partial Public Class CRTData

	' One period/compression of the symbol: its bars (oDP), trade period, load state and the ticks not yet in the bars.
	Friend Class TypePC
		Public oPeriod As IPeriod
		Public oDP As CDP
		Public oTradePeriodPC As INSTradePeriodPC
		Public MinRecs As Integer
		Public InitialDataLoaded As Boolean
		Public DataLoadIsPending As Boolean
		Public DataOutdated As Boolean
		Public bDataSavedUpToDate As Boolean
		Public dRequested As Date
		Public dLastSaved As Date = #1/1/1900#
		Public dStartDateRequested As Date
		Public dLastTick As Date
		Public dLastTickNotified As Date
		Public dNextBar As Date
		Public fLastUpdated As Single
		Public nTicks As Integer
		Public nMaxTicks As Integer
		Public adTimes(-1) As Date
		Public afPrices(-1) As Single
		Public afVolume(-1) As Single
	End Class

	Private maryPCS(-1) As TypePC
	Private mnPCCount As Integer
	Private msSymbol As String = ""
	Private msCountry As String = ""
	Private msExchange As String = ""
	Private mnSymbolType As enuSymbolType
	Private msName As String = ""
	Private msGroup As String = ""
	Private msDataPath As String = ""
	Private mnHandle As Integer
	Private mbCallLoadOTData As Boolean
	Private mbAdjustNumRec As Boolean
	Private mdStartDate As Date
	Private ReadOnly mcolNotify As New List(Of IOTDataNotify)

	Friend Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
		msSymbol = sSymbol : msCountry = sCountry : msExchange = sExchange : mnSymbolType = nSymbolType
		msName = sSymbol
	End Sub

	Public ReadOnly Property Symbol() As String
		Get
			Return msSymbol
		End Get
	End Property

	Public ReadOnly Property Country() As String
		Get
			Return msCountry
		End Get
	End Property

	Public ReadOnly Property Exchange() As String
		Get
			Return msExchange
		End Get
	End Property

	Public ReadOnly Property SymbolType() As enuSymbolType
		Get
			Return mnSymbolType
		End Get
	End Property

	Public Property Handle() As Integer Implements IOTRTData.Handle
		Get
			Return mnHandle
		End Get
		Friend Set(ByVal Value As Integer)
			mnHandle = Value
		End Set
	End Property

	Friend Sub AddNotify(ByVal oNotify As IOTDataNotify)
		SyncLock mcolNotify
			If Not mcolNotify.Contains(oNotify) Then mcolNotify.Add(oNotify)
		End SyncLock
	End Sub

	Friend Sub RemoveNotify(ByVal oNotify As IOTDataNotify)
		SyncLock mcolNotify
			mcolNotify.Remove(oNotify)
		End SyncLock
	End Sub

	' True while some period still waits for its bars.
	Friend ReadOnly Property DataLoadIsPending() As Boolean
		Get
			For i As Integer = 0 To mnPCCount - 1
				If maryPCS(i).DataLoadIsPending Then Return True
			Next
			Return False
		End Get
	End Property

	' The trade period of the period/compression.
	Public ReadOnly Property TP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC
		Get
			' a period the profile doesn't hold (the market date's minute period) gets no record, only its trade period
			If PCRecordIndex(nPeriodicity, nCompression) < 0 AndAlso CProfile.GetPeriod(nPeriodicity, nCompression) Is Nothing Then Return goTradePeriodMgr.GetReference(msSymbol, msCountry, msExchange, nPeriodicity, nCompression, enuNSTimeZone.enuTZInvalid, Nothing)
			Return maryPCS(PCRecord(nPeriodicity, nCompression)).oTradePeriodPC
		End Get
	End Property

	' True once every period has its bars.
	Public ReadOnly Property DataLoadDone() As Boolean
		Get
			For i As Integer = 0 To mnPCCount - 1
				If Not maryPCS(i).InitialDataLoaded OrElse maryPCS(i).DataLoadIsPending Then Return False
			Next
			Return mnPCCount > 0
		End Get
	End Property

	' Groups are their own class, funds trade as ETFs, the rest are plain symbols.
	Public ReadOnly Property SymbolClass() As enuSymbolClass
		Get
			If mnSymbolType = enuSymbolType.enuSymbolTypeGroup Then Return enuSymbolClass.enuGroup
			If mnSymbolType = enuSymbolType.enuSymbolTypeFund Then Return enuSymbolClass.enuETF
			Return enuSymbolClass.enuDefault
		End Get
	End Property

	Public ReadOnly Property IsETFSymbol() As Boolean
		Get
			Return (SymbolClass And enuSymbolClass.enuETF) <> 0
		End Get
	End Property

	' The symbol the group statistics compare with: the symbol's index.
	Public ReadOnly Property RelativeSymbol() As String
		Get
			Dim oSymbol As New CSymbol
			oSymbol.SymType = mnSymbolType
			oSymbol.SetSymbol(msSymbol, "CRTData.RelativeSymbol")
			Return oSymbol.GetFieldString("IndexSymbol")
		End Get
	End Property

	' Writes the last daily bar to the symbol's price fields.
	Public Sub UpdateSymbolPriceData(ByVal oSymbol As CSymbol)
		Dim i As Integer = PCRecordIndex(enuPeriodicity.enuPeriodDaily, 1)
		If i < 0 OrElse maryPCS(i).oDP Is Nothing OrElse maryPCS(i).oDP.NumRec = 0 Then Exit Sub
		Dim oDP As CDP = maryPCS(i).oDP, n As Integer = maryPCS(i).oDP.NumRec - 1
		oSymbol.SetField("Open", oDP.Open(n)) : oSymbol.SetField("High", oDP.High(n)) : oSymbol.SetField("Low", oDP.Low(n))
		oSymbol.SetField("Close", oDP.Close(n)) : oSymbol.SetField("Volume", oDP.Volume(n)) : oSymbol.SetField("Updated", oDP.Date(n))
	End Sub

	' ---- periods ----

	' The record of the period/compression, -1 when the symbol has none.
	Private Function PCRecordIndex(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
		For i As Integer = 0 To mnPCCount - 1
			If maryPCS(i).oPeriod.Periodicity = nPeriodicity AndAlso maryPCS(i).oPeriod.Compression = nCompression Then Return i
		Next
		Return -1
	End Function

	' The record of the period/compression, added (with no bars yet) when the symbol has none.
	Private Function PCRecord(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
		Dim i As Integer = PCRecordIndex(nPeriodicity, nCompression)
		If i >= 0 Then Return i
		Dim oPC As New TypePC
		oPC.oPeriod = CProfile.GetPeriod(nPeriodicity, nCompression)
		oPC.oTradePeriodPC = goTradePeriodMgr.GetReference(msSymbol, msCountry, msExchange, nPeriodicity, nCompression, enuNSTimeZone.enuTZInvalid, Nothing)
		oPC.MinRecs = If(oPC.oPeriod.NumBarsToLoad > 0, oPC.oPeriod.NumBarsToLoad, goDataServer.MaxBarsSaved)
		oPC.nMaxTicks = 25
		ReDim oPC.adTimes(oPC.nMaxTicks) : ReDim oPC.afPrices(oPC.nMaxTicks) : ReDim oPC.afVolume(oPC.nMaxTicks)
		' A calculated period (weekly ...) is built from its base, which is added first.
		If oPC.oPeriod.Calculated AndAlso oPC.oPeriod.BasePeriodicity <> enuPeriodicity.enuPeriodInvalid Then PCRecord(oPC.oPeriod.BasePeriodicity, oPC.oPeriod.BaseCompression)
		ReDim Preserve maryPCS(mnPCCount)
		maryPCS(mnPCCount) = oPC
		mnPCCount += 1
		Return mnPCCount - 1
	End Function

	Private Sub InitializeDP(ByVal oDP As CDP, ByVal oPeriod As IPeriod)
		Dim i As Integer = PCRecordIndex(oPeriod.Periodicity, oPeriod.Compression)
		oDP.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, 0, oPeriod, If(i >= 0, maryPCS(i).oTradePeriodPC, Nothing), New CDPMgr, Nothing, Nothing, True)
		' Futures and cash carry their commodity's COT reports, as CDPMgr.CreateDP hands them on.
		If goCOTData IsNot Nothing AndAlso (mnSymbolType = enuSymbolType.enuSymbolTypeFuture OrElse mnSymbolType = enuSymbolType.enuSymbolTypeCash) Then
			Dim oSymbol As INSSymbol = New CSymbol()
			oSymbol.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, "CRTData.InitializeDP")
			oDP.SetCOTCmdtyData(goCOTData.Item(oSymbol.Commodity, True))
			oSymbol.Dispose()
		End If
		oDP.Name = msName
		oDP.Group = msGroup
	End Sub

	Public ReadOnly Property DPObject(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTRTData.DPObject
		Get
			Dim i As Integer = PCRecord(nPeriodicity, nCompression) ' (first: it may grow maryPCS)
			Return maryPCS(i).oDP
		End Get
	End Property

	' The bars of the period, loaded first when they are not yet.
	Public ReadOnly Property DP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTRTData.DP
		Get
			Dim i As Integer = PCRecord(nPeriodicity, nCompression)
			If Not maryPCS(i).InitialDataLoaded Then LoadPC(i)
			Return maryPCS(i).oDP
		End Get
	End Property

	Public Function DataRequestedPC(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean Implements IOTRTData.DataRequestedPC
		Dim i As Integer = PCRecordIndex(nPeriodicity, nCompression)
		Return i >= 0 AndAlso maryPCS(i).dRequested <> Date.MinValue
	End Function

	Public Function DataLoadDonePC(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean Implements IOTRTData.DataLoadDonePC
		Dim i As Integer = PCRecordIndex(nPeriodicity, nCompression)
		Return i >= 0 AndAlso maryPCS(i).InitialDataLoaded AndAlso Not maryPCS(i).DataLoadIsPending
	End Function

	' ---- loading ----

	' Loads the bars of every period not yet loaded (sPathName: the symbol's data folder, when it has one).
	Public Sub LoadData(ByVal sPathName As String, ByVal nPathIndex As Short) Implements IOTRTData.LoadData
		If sPathName <> "" Then msDataPath = sPathName
		For i As Integer = 0 To mnPCCount - 1
			If Not maryPCS(i).InitialDataLoaded Then LoadPC(i)
		Next
	End Sub

	' Loads every period again.
	Friend Sub Reload()
		mbCallLoadOTData = False
		For i As Integer = 0 To mnPCCount - 1
			maryPCS(i).oDP = Nothing
			maryPCS(i).InitialDataLoaded = False
			LoadPC(i)
		Next
	End Sub

	' An end-of-day profile gets its daily and longer bars from the host (CreateDP_EOD); the others
	' read the stored bars through the data server's load/save object (CreateDP_RT).
	Private Sub LoadPC(ByVal nIndex As Integer)
		Dim oPeriod As IPeriod = maryPCS(nIndex).oPeriod
		If oPeriod.Calculated AndAlso oPeriod.BasePeriodicity <> enuPeriodicity.enuPeriodInvalid Then
			Dim nBase As Integer = PCRecord(oPeriod.BasePeriodicity, oPeriod.BaseCompression)
			If Not maryPCS(nBase).InitialDataLoaded Then LoadPC(nBase)
		End If
		If goProfile IsNot Nothing AndAlso goProfile.IsEODProfile AndAlso goOTProcessCallback IsNot Nothing AndAlso Not CPeriod.IsIntradayPeriodicity(oPeriod.Periodicity) Then
			CreateDP_EOD(nIndex, True)
		Else
			CreateDP_RT(nIndex, False, True)
		End If
	End Sub

	' No feed can be had: the missing bars are what the data files hold.
	Public Sub RequestAllMissingData(ByVal bIntraday As Boolean, ByVal nDays As Integer, ByVal bRealTime As Boolean, ByVal bWait As Boolean) Implements IOTRTData.RequestAllMissingData
		For i As Integer = 0 To mnPCCount - 1
			With maryPCS(i)
				If .DataLoadIsPending AndAlso (bIntraday OrElse Not CPeriod.IsIntradayPeriodicity(.oPeriod.Periodicity)) Then
					.dRequested = Now
					.DataLoadIsPending = False
				End If
			End With
		Next
	End Sub

	' Reads the stored bars of the base period from dStartDate on into oDP (made when Nothing);
	' bDataIsOld when the last stored bar is before the last completed trade bar.
	Private Sub LoadRTData(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal nMinRecs As Integer, ByRef oDP As CDP, ByVal sExchange As String, ByVal bLoadFromLowerTimeframes As Boolean, ByRef bDataIsOld As Boolean, ByRef dLastSaved As Date, ByRef dStartDateRequested As Date)
		Dim adDate() As Date = Nothing, afOpen() As Single = Nothing, afHigh() As Single = Nothing, afLow() As Single = Nothing
		Dim afClose() As Single = Nothing, afVolume() As Single = Nothing, afOpenInt() As Single = Nothing
		Dim oLoadSave As INSLoadSave = goDataServer.goRTLoadSave
		Dim oTP As INSTradePeriodPC = goTradePeriodMgr.GetReference(msSymbol, msCountry, sExchange, nPeriodicity, nCompression, enuNSTimeZone.enuTZInvalid, Nothing)
		Dim nNumRec As Integer

		dStartDateRequested = dStartDate
		bDataIsOld = True
		If oLoadSave Is Nothing Then Exit Sub
		nNumRec = oLoadSave.LoadData(msSymbol, msCountry, sExchange, mnSymbolType, msDataPath, If(goProfile Is Nothing, enuProfileMode.enuEOD, goProfile.ProfileMode), nPeriodicity, Date.MaxValue, nCompression, nMinRecs, adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt, oTP, Nothing)
		If oDP Is Nothing Then
			oDP = New CDP
			InitializeDP(oDP, CProfile.GetPeriod(nPeriodicity, nCompression))
		End If
		If nNumRec <= 0 Then Exit Sub
		oDP.AddBarsToDP(nNumRec, afOpen, afHigh, afLow, afClose, afVolume, adDate, If(afOpenInt, New Single(nNumRec - 1) {}), mnSymbolType <> enuSymbolType.enuSymbolTypeForex)
		dLastSaved = adDate(nNumRec - 1)
		bDataIsOld = oTP IsNot Nothing AndAlso dLastSaved < oTP.PrevTradeDate(oTP.MakeTradeDate(DataNow()))
	End Sub

	Private Function DataNow() As Date
		Return If(goGlobals Is Nothing, Now, goGlobals.OT_Now)
	End Function

	' The first bar to ask for: the one after the earlier of the last stored and the last saved bar.
	Private Function AdjustStartDate(ByVal dLastBar As Date, ByVal dLastSaved As Date, ByVal oTP As INSTradePeriodPC) As Date
		Return oTP.DateBarsAfter(If(dLastSaved < dLastBar, dLastSaved, dLastBar), 1)
	End Function

	' Only bars up to daily can be asked from a feed; longer ones are built from them.
	Private Function HaveHistory(ByVal nPeriodicity As enuPeriodicity) As Boolean
		Return nPeriodicity = enuPeriodicity.enuPeriodDaily OrElse CPeriod.IsIntradayPeriodicity(nPeriodicity)
	End Function

	' The DP has no member for trend lines (CNSDPBase); the charts draw goGraphicalObjects' own.
	Private Sub AttachTrendLineToDP(ByVal oDP As CDP)
	End Sub

	Private Sub TraceInfo(ByVal sFormat As String, ByVal ParamArray aoArgs() As Object)
		If gtsDebugRealTime.TraceInfo Then Trace.WriteLine(String.Format(sFormat, aoArgs))
	End Sub

	Private Sub SetProfitData(ByVal oDP As CDP, ByVal oSymbol As INSSymbol)
		SetDPWithProfitDataNET(oSymbol IsNot Nothing, oDP, mnSymbolType, oDP.TradePeriodPC, oDP.GetDPMgr)
	End Sub

	' The DP's profit data (price factor, margin) from the symbol database.
	Private Sub SetDPWithProfitDataNET(ByVal bFromSymbol As Boolean, ByVal oDP As CDP, ByVal nSymbolType As enuSymbolType, ByVal oTP As INSTradePeriodPC, ByVal oDPMgr As IOTDPMgr)
		Dim fPriceFactor As Double = 1, fMargin As Double, fTypical As Double
		If bFromSymbol OrElse goDataSymbolObject IsNot Nothing Then
			Dim oSymbol As New CSymbol
			Try
				oSymbol.SymType = nSymbolType
				oSymbol.SetSymbol(msSymbol, "CRTData.SetDPWithProfitDataNET")
				oSymbol.GetPriceFactorAndMargin(fPriceFactor, fMargin, fTypical)
			Finally
				oSymbol.Dispose()
			End Try
		End If
		Dim oProfit As New CProfitData
		oProfit.SymbolType = nSymbolType
		oProfit.PriceFactor = If(fPriceFactor = 0, 1, fPriceFactor)
		oProfit.DefaultMargin = fMargin
		oDP.ProfitData = oProfit
	End Sub

	' ---- ticks into bars and the listeners ----

	' The last tick's price into the last daily bar.
	Private Function UpdateDailyBar(ByVal nIndex As Integer, ByVal nDailyFields As Integer) As Boolean
		With maryPCS(nIndex)
			If .oDP Is Nothing OrElse .oDP.NumRec = 0 OrElse .nTicks = 0 Then Return False
			Dim fPrice As Single = .afPrices(.nTicks - 1)
			Dim n As Integer = .oDP.NumRec - 1
			Dim afClose() As Single = .oDP.ArrClose, afHigh() As Single = .oDP.ArrHigh, afLow() As Single = .oDP.ArrLow
			afClose(n) = fPrice
			If fPrice > afHigh(n) Then afHigh(n) = fPrice
			If fPrice < afLow(n) Then afLow(n) = fPrice
			Return True
		End With
	End Function

	' A forming bar is reported at most once a bar.
	Private Function MustNotifyFormingBars(ByVal nIndex As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
		With maryPCS(nIndex)
			Return .dLastTick <> .dLastTickNotified
		End With
	End Function

	' The prior bar is complete once a tick reaches the next bar's start (nIndex -1: the period's record).
	Public Function MustNotifyPriorBarCompletion(ByVal nIndex As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
		If nIndex < 0 Then nIndex = PCRecordIndex(nPeriodicity, nCompression)
		If nIndex < 0 Then Return False
		With maryPCS(nIndex)
			Return .dNextBar <> Date.MinValue AndAlso .dLastTick >= .dNextBar
		End With
	End Function

	Public Sub SetPriorBarCompletionStats(ByVal nIndex As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
		If nIndex < 0 Then nIndex = PCRecordIndex(nPeriodicity, nCompression)
		If nIndex < 0 Then Exit Sub
		maryPCS(nIndex).dNextBar = Date.MinValue
	End Sub

	Private Sub SetDataStatus()
		For i As Integer = 0 To mnPCCount - 1
			maryPCS(i).DataOutdated = maryPCS(i).oDP Is Nothing OrElse maryPCS(i).oDP.NumRec = 0
		Next
	End Sub

	Private Sub NotifyBarsByIndex(ByVal nIndex As Integer, ByVal nNumBars As Integer)
		With maryPCS(nIndex)
			SyncLock mcolNotify
				For Each oNotify As IOTDataNotify In mcolNotify
					oNotify.NotifyBars(Me, .oPeriod.Periodicity, .oPeriod.Compression, nNumBars)
				Next
			End SyncLock
		End With
	End Sub

	' ---- IOTDataNotify: what another data object (a spread's legs) tells this one, passed on ----

	Private ReadOnly Property IOTDataNotify_Name() As String Implements IOTDataNotify.Name
		Get
			Return msSymbol
		End Get
	End Property

	Private ReadOnly Property IOTDataNotify_IsChart() As Boolean Implements IOTDataNotify.IsChart
		Get
			Return False
		End Get
	End Property

	Private Sub IOTDataNotify_NotifyTick(ByVal oData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick
		SyncLock mcolNotify
			For Each oNotify As IOTDataNotify In mcolNotify
				oNotify.NotifyTick(Me, bTrade, bLastTick)
			Next
		End SyncLock
	End Sub

	Private Sub IOTDataNotify_NotifyBars(ByVal oData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
		Dim i As Integer = PCRecordIndex(nPeriodicity, nCompression)
		If i >= 0 Then NotifyBarsByIndex(i, nNumBars)
	End Sub

	Private Sub IOTDataNotify_NotifyChange(ByVal oData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange
		SyncLock mcolNotify
			For Each oNotify As IOTDataNotify In mcolNotify
				oNotify.NotifyChange(Me, nMessage, nPeriodicity, nCompression)
			Next
		End SyncLock
	End Sub

End Class
