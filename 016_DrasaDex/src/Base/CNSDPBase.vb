' Bar series: holds the bars of one symbol in one periodicity/compression and serves them by record.
Public Class CNSDPBase
    Implements IOTDP

    Protected msSymbol As String = ""
    Protected msCountry As String = ""
    Protected msExchange As String = ""
    Protected mnSymbolType As enuSymbolType
    Protected mdTickSize As Double
    Protected moPeriod As IPeriod
    Protected mnPeriodicity As enuPeriodicity
    Protected mnCompression As Short = 1
    Protected moTradePeriod As INSTradePeriodPC
    Protected moDPMgr As IOTDPMgr
    Protected mnNumRec As Integer
    Protected mafOpen(-1) As Single, mafHigh(-1) As Single, mafLow(-1) As Single, mafClose(-1) As Single
    Protected mafVolume(-1) As Single, mafOpenInt(-1) As Single
    Protected madDate(-1) As Date

    Public Property Name As String = ""
    Public Property Group As String = ""
    Public Property ProfitData As IProfitData
    Public Property OptionData As IOptionable Implements INSDP.OptionData
    Public Property PairDP1 As CNSDPBase
    Public Property PairDP2 As CNSDPBase
    ' A spread's operation and the weights of its two legs (015 builds the weekly spread from them).
    Public Property SpreadOperation As enuSpreadOperation
    Public Property RightEdgePairWeight1 As Single = 1
    Public Property RightEdgePairWeight2 As Single = 1
    Public ReadOnly Property COTCmdtyData As Object
    Public ReadOnly Property SeasonalityData As Object

    Public Overridable Sub Initialize(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, dTickSize As Double, oPeriod As IPeriod, oTradePeriod As INSTradePeriodPC, oDPMgr As IOTDPMgr, oCOT As Object, oSeasonality As Object, Optional bRealTime As Boolean = False) Implements IOTDP.Initialize
        msSymbol = sSymbol : msCountry = sCountry : msExchange = sExchange
        mnSymbolType = nSymbolType : mdTickSize = dTickSize
        moPeriod = oPeriod : moTradePeriod = oTradePeriod : moDPMgr = oDPMgr
        _COTCmdtyData = oCOT : _SeasonalityData = oSeasonality
        If oPeriod IsNot Nothing Then mnPeriodicity = oPeriod.Periodicity : mnCompression = oPeriod.Compression
    End Sub

    Public Function GetDPMgr() As IOTDPMgr
        Return moDPMgr
    End Function

    Public Sub SetCOTCmdtyData(oCOT As Object)
        _COTCmdtyData = oCOT
    End Sub

    Public Sub SetSeasonalityData(oSeasonality As Object)
        _SeasonalityData = oSeasonality
    End Sub

    Public Sub SetPeriod(nPeriodicity As enuPeriodicity, nCompression As Short)
        mnPeriodicity = nPeriodicity : mnCompression = nCompression
    End Sub

    ' Replaces all bars; nNumRec = 0 empties the series.
    Public Overridable Sub SetPriceArr(nNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, adDate() As Date, afOpenInt() As Single)
        mnNumRec = 0
        ReDim mafOpen(-1) : ReDim mafHigh(-1) : ReDim mafLow(-1) : ReDim mafClose(-1) : ReDim mafVolume(-1) : ReDim mafOpenInt(-1) : ReDim madDate(-1)
        If nNumRec > 0 Then AddBarsToDP(nNumRec, afOpen, afHigh, afLow, afClose, afVolume, adDate, afOpenInt, False)
    End Sub

    ' Adds bars in date order: a bar with the date of an existing bar replaces it, a later one is appended.
    ' A series of weeks (months, quarters, years) takes the days it is filled from into the bar of their period, dated
    ' as its trade period dates it: the first day's open, the highest high, the lowest low, the last close, the volumes summed.
    ' Returns the record of the first bar added or replaced.
    Public Overridable Function AddBarsToDP(nNumRecs As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, adDateTime() As Date, afOpenInt() As Single, bAllowReuseOfVolumeZeroBars As Boolean) As Integer
        Dim nFirst As Integer = -1
        Dim bFold As Boolean = moTradePeriod IsNot Nothing AndAlso mnPeriodicity >= enuPeriodicity.enuPeriodWeekly AndAlso mnPeriodicity <= enuPeriodicity.enuPeriodYearly
        For i As Integer = 0 To nNumRecs - 1
            Dim dBar As Date = If(bFold, moTradePeriod.MakeTradeDate(adDateTime(i)), adDateTime(i))
            Dim nRec As Integer = mnNumRec
            If bFold AndAlso mnNumRec > 0 AndAlso madDate(mnNumRec - 1) = dBar Then
                nRec = mnNumRec - 1
                mafHigh(nRec) = Math.Max(mafHigh(nRec), ValueAt(afHigh, i)) : mafLow(nRec) = Math.Min(mafLow(nRec), ValueAt(afLow, i))
                mafClose(nRec) = ValueAt(afClose, i) : mafVolume(nRec) += ValueAt(afVolume, i) : mafOpenInt(nRec) = ValueAt(afOpenInt, i)
                If nFirst < 0 Then nFirst = nRec
                Continue For
            End If
            If mnNumRec > 0 AndAlso dBar <= madDate(mnNumRec - 1) Then
                nRec = FindRecordByDate(dBar)
                If nRec < 0 OrElse madDate(nRec) <> dBar Then
                    nRec = InsertAt(nRec + 1)
                End If
            ElseIf bAllowReuseOfVolumeZeroBars AndAlso mnNumRec > 0 AndAlso mafVolume(mnNumRec - 1) = 0 Then
                nRec = mnNumRec - 1
            Else
                nRec = InsertAt(mnNumRec)
            End If
            mafOpen(nRec) = ValueAt(afOpen, i) : mafHigh(nRec) = ValueAt(afHigh, i) : mafLow(nRec) = ValueAt(afLow, i)
            mafClose(nRec) = ValueAt(afClose, i) : mafVolume(nRec) = ValueAt(afVolume, i) : mafOpenInt(nRec) = ValueAt(afOpenInt, i)
            madDate(nRec) = dBar
            If nFirst < 0 OrElse nRec < nFirst Then nFirst = nRec
        Next
        Return nFirst
    End Function

    Private Shared Function ValueAt(af() As Single, i As Integer) As Single
        If af Is Nothing OrElse i > af.GetUpperBound(0) Then Return 0
        Return af(i)
    End Function

    Private Function InsertAt(nRec As Integer) As Integer
        mnNumRec += 1
        mafOpen = Insert(mafOpen, nRec) : mafHigh = Insert(mafHigh, nRec) : mafLow = Insert(mafLow, nRec) : mafClose = Insert(mafClose, nRec)
        mafVolume = Insert(mafVolume, nRec) : mafOpenInt = Insert(mafOpenInt, nRec) : madDate = Insert(madDate, nRec)
        Return nRec
    End Function

    Private Function Insert(Of T)(a() As T, nRec As Integer) As T()
        Dim b(mnNumRec - 1) As T
        Array.Copy(a, 0, b, 0, nRec)
        Array.Copy(a, nRec, b, nRec + 1, mnNumRec - 1 - nRec)
        Return b
    End Function

    ' Removes the bars from nRec to the end.
    Public Overridable Sub DeleteData(nRec As Integer)
        If nRec < 0 OrElse nRec >= mnNumRec Then Exit Sub
        mnNumRec = nRec
        ReDim Preserve mafOpen(nRec - 1) : ReDim Preserve mafHigh(nRec - 1) : ReDim Preserve mafLow(nRec - 1) : ReDim Preserve mafClose(nRec - 1)
        ReDim Preserve mafVolume(nRec - 1) : ReDim Preserve mafOpenInt(nRec - 1) : ReDim Preserve madDate(nRec - 1)
    End Sub

    ' Drops the bars dated before dStartDate; True when any was dropped.
    Public Function ReduceDataByStartDate(dStartDate As Date) As Boolean Implements IOTDP.ReduceDataByStartDate
        Dim nFirst As Integer = 0
        Do While nFirst < mnNumRec AndAlso madDate(nFirst) < dStartDate : nFirst += 1 : Loop
        If nFirst = 0 Then Return False
        Dim oCopy As CNSDPBase = CopyRange(nFirst, mnNumRec - 1)
        SetPriceArr(oCopy.NumRec, oCopy.mafOpen, oCopy.mafHigh, oCopy.mafLow, oCopy.mafClose, oCopy.mafVolume, oCopy.madDate, oCopy.mafOpenInt)
        Return True
    End Function

    ' Adds the first nTicks ticks (time, price, volume) to the bars: a tick in the last bar's trade date updates
    ' it, a later one starts a bar, an older one is left out. Returns the first record changed, -1 for none.
    Public Function ProcessTicks(adTimes() As Date, afPrices() As Single, afVolume() As Single, nTicks As Integer) As Integer
        Dim nFirst As Integer = -1
        For i As Integer = 0 To nTicks - 1
            Dim dBar As Date = If(moTradePeriod IsNot Nothing, moTradePeriod.MakeTradeDate(adTimes(i)), adTimes(i))
            Dim nRec As Integer = mnNumRec - 1
            If nRec >= 0 AndAlso madDate(nRec) = dBar Then
                mafHigh(nRec) = Math.Max(mafHigh(nRec), afPrices(i)) : mafLow(nRec) = Math.Min(mafLow(nRec), afPrices(i))
                mafClose(nRec) = afPrices(i) : mafVolume(nRec) += afVolume(i)
            ElseIf nRec < 0 OrElse dBar > madDate(nRec) Then
                nRec = AddBarsToDP(1, {afPrices(i)}, {afPrices(i)}, {afPrices(i)}, {afPrices(i)}, {afVolume(i)}, {dBar}, Nothing, False)
            Else
                Continue For
            End If
            If nFirst < 0 OrElse nRec < nFirst Then nFirst = nRec
        Next
        Return nFirst
    End Function

    ' Redoes what a series derives from its bars after they changed from nStartRec on. A plain series derives
    ' nothing (its time offsets are its records), so only series that keep derived data override it.
    Public Overridable Sub ProcessDP(bRecalc As Boolean, bNotify As Boolean, nStartRec As Integer, bRealTime As Boolean) Implements IOTDP.ProcessDP
    End Sub

    ' A series of the same symbol and period holding the first nNumRec bars (all by default).
    Public Function Copy(Optional nNumRec As Integer = Integer.MaxValue) As CNSDPBase Implements IOTDP.Copy
        Return CopyRange(0, Math.Min(nNumRec, mnNumRec) - 1)
    End Function

    Private Function CopyRange(nFrom As Integer, nTo As Integer) As CNSDPBase
        Dim o As CNSDPBase = CType(MemberwiseClone(), CNSDPBase)
        Dim n As Integer = Math.Max(0, nTo - nFrom + 1)
        o.mnNumRec = n
        o.mafOpen = Slice(mafOpen, nFrom, n) : o.mafHigh = Slice(mafHigh, nFrom, n) : o.mafLow = Slice(mafLow, nFrom, n) : o.mafClose = Slice(mafClose, nFrom, n)
        o.mafVolume = Slice(mafVolume, nFrom, n) : o.mafOpenInt = Slice(mafOpenInt, nFrom, n) : o.madDate = Slice(madDate, nFrom, n)
        Return o
    End Function

    Private Shared Function Slice(Of T)(a() As T, nFrom As Integer, n As Integer) As T()
        Dim b(n - 1) As T
        If n > 0 Then Array.Copy(a, nFrom, b, 0, n)
        Return b
    End Function

    Public ReadOnly Property NumRec As Integer Implements IOTDP.NumRec, INSDP.NumRec
        Get
            Return mnNumRec
        End Get
    End Property

    Public ReadOnly Property Symbol As String Implements IOTDP.Symbol
        Get
            Return msSymbol
        End Get
    End Property
    Public ReadOnly Property Country As String Implements IOTDP.Country
        Get
            Return msCountry
        End Get
    End Property
    Public ReadOnly Property Exchange As String Implements IOTDP.Exchange
        Get
            Return msExchange
        End Get
    End Property
    Public ReadOnly Property SymbolType As enuSymbolType Implements IOTDP.SymbolType
        Get
            Return mnSymbolType
        End Get
    End Property
    Public ReadOnly Property TickSize As Single
        Get
            Return CSng(mdTickSize)
        End Get
    End Property
    Public ReadOnly Property Period As IPeriod Implements INSDP.Period
        Get
            Return moPeriod
        End Get
    End Property
    Public ReadOnly Property Periodicity As enuPeriodicity Implements IOTDP.Periodicity
        Get
            Return mnPeriodicity
        End Get
    End Property
    Public ReadOnly Property Compression As Short Implements IOTDP.Compression
        Get
            Return mnCompression
        End Get
    End Property
    Public ReadOnly Property TradePeriodPC As INSTradePeriodPC Implements IOTDP.TradePeriodPC
        Get
            Return moTradePeriod
        End Get
    End Property
    Public ReadOnly Property IsPairTrader As Boolean
        Get
            Return PairDP1 IsNot Nothing AndAlso PairDP2 IsNot Nothing
        End Get
    End Property

    ' Close of the first leg over the close of the second, on the dates of this series.
    Public ReadOnly Property ArrPairRatio As Single()
        Get
            Dim af(mnNumRec - 1) As Single
            If Not IsPairTrader Then Return af
            For i As Integer = 0 To mnNumRec - 1
                Dim n1 As Integer = PairDP1.FindRecordByDate(madDate(i)), n2 As Integer = PairDP2.FindRecordByDate(madDate(i))
                If n1 >= 0 AndAlso n2 >= 0 AndAlso PairDP2.Close(n2) <> 0 Then af(i) = PairDP1.Close(n1) / PairDP2.Close(n2)
            Next
            Return af
        End Get
    End Property

    Public ReadOnly Property ArrOpen As Single() Implements INSDP.ArrOpen
        Get
            Return mafOpen
        End Get
    End Property
    Public ReadOnly Property ArrHigh As Single() Implements INSDP.ArrHigh
        Get
            Return mafHigh
        End Get
    End Property
    Public ReadOnly Property ArrLow As Single() Implements INSDP.ArrLow
        Get
            Return mafLow
        End Get
    End Property
    Public ReadOnly Property ArrClose As Single() Implements INSDP.ArrClose
        Get
            Return mafClose
        End Get
    End Property
    Public ReadOnly Property ArrVolume As Single() Implements INSDP.ArrVolume
        Get
            Return mafVolume
        End Get
    End Property
    Public ReadOnly Property ArrOpenInt As Single() Implements INSDP.ArrOpenInt
        Get
            Return mafOpenInt
        End Get
    End Property
    Public ReadOnly Property ArrDate As Date() Implements INSDP.ArrDate
        Get
            Return madDate
        End Get
    End Property

    Public ReadOnly Property Open(lRec As Integer) As Single Implements INSDP.Open
        Get
            Return mafOpen(lRec)
        End Get
    End Property
    Public ReadOnly Property High(lRec As Integer) As Single Implements INSDP.High
        Get
            Return mafHigh(lRec)
        End Get
    End Property
    Public ReadOnly Property Low(lRec As Integer) As Single Implements INSDP.Low
        Get
            Return mafLow(lRec)
        End Get
    End Property
    Public ReadOnly Property Close(lRec As Integer) As Single Implements INSDP.Close
        Get
            Return mafClose(lRec)
        End Get
    End Property
    Public ReadOnly Property Volume(lRec As Integer) As Single Implements INSDP.Volume
        Get
            Return mafVolume(lRec)
        End Get
    End Property
    Public ReadOnly Property OpenInt(lRec As Integer) As Single Implements INSDP.OpenInt
        Get
            Return mafOpenInt(lRec)
        End Get
    End Property
    Public ReadOnly Property [Date](lRec As Integer) As Date Implements INSDP.Date, IOTDP.Date
        Get
            Return madDate(lRec)
        End Get
    End Property

    ' Average true range of the lPeriods bars ending at lRec (fewer at the start of the series).
    Public ReadOnly Property ATREx(lRec As Integer, lPeriods As Integer) As Single Implements INSDP.ATREx
        Get
            If lRec < 0 OrElse lRec >= mnNumRec OrElse lPeriods < 1 Then Return 0
            Dim fSum As Single, n As Integer
            For i As Integer = Math.Max(0, lRec - lPeriods + 1) To lRec
                Dim fHigh As Single = mafHigh(i), fLow As Single = mafLow(i)
                If i > 0 Then fHigh = Math.Max(fHigh, mafClose(i - 1)) : fLow = Math.Min(fLow, mafClose(i - 1))
                fSum += fHigh - fLow : n += 1
            Next
            Return fSum / n
        End Get
    End Property

    ' Last record dated on or before dDate; -1 when dDate is before the first bar.
    Public Function FindRecordByDate(dDate As Date) As Integer Implements INSDP.FindRecordByDate
        Dim nLo As Integer = 0, nHi As Integer = mnNumRec - 1, nFound As Integer = -1
        Do While nLo <= nHi
            Dim nMid As Integer = (nLo + nHi) \ 2
            If madDate(nMid) <= dDate Then nFound = nMid : nLo = nMid + 1 Else nHi = nMid - 1
        Loop
        Return nFound
    End Function

    ' The time-based offset of a bar is its place on the chart's x axis: the record itself.
    Public ReadOnly Property TBO(lRec As Integer) As Integer
        Get
            Return lRec
        End Get
    End Property
    Public ReadOnly Property ArrTBO As Single()
        Get
            Dim af(mnNumRec - 1) As Single
            For i As Integer = 0 To mnNumRec - 1 : af(i) = i : Next
            Return af
        End Get
    End Property
    Public Function FindRecordByTBO(lTBO As Integer) As Integer
        Return Math.Max(-1, Math.Min(lTBO, mnNumRec - 1))
    End Function

    ' Average spacing of the bars, used to place dates and offsets beyond either end of the series.
    Private ReadOnly Property BarSpan As Double
        Get
            If mnNumRec < 2 Then Return 1
            Return Math.Max((madDate(mnNumRec - 1) - madDate(0)).TotalDays / (mnNumRec - 1), 1.0E-06)
        End Get
    End Property

    Public Function ConvertDateToTBO(dDate As Date, nPeriodicity As enuPeriodicity, nCompression As Short) As Single Implements IOTDP.ConvertDateToTBO
        If mnNumRec = 0 Then Return 0
        If dDate < madDate(0) Then Return CSng(-(madDate(0) - dDate).TotalDays / BarSpan)
        If dDate > madDate(mnNumRec - 1) Then Return CSng(mnNumRec - 1 + (dDate - madDate(mnNumRec - 1)).TotalDays / BarSpan)
        Return FindRecordByDate(dDate)
    End Function

    Public Function ConvertTBOToDate(fTBO As Single, nPeriodicity As enuPeriodicity, nCompression As Short) As Date Implements IOTDP.ConvertTBOToDate
        If mnNumRec = 0 Then Return Date.MinValue
        Dim nRec As Integer = CInt(Math.Floor(fTBO))
        If nRec < 0 Then Return madDate(0).AddDays(fTBO * BarSpan)
        If nRec >= mnNumRec Then Return madDate(mnNumRec - 1).AddDays((fTBO - (mnNumRec - 1)) * BarSpan)
        Return madDate(nRec)
    End Function

    Private Const ATR_PERIODS As Integer = 14

    Public ReadOnly Property ATR(lRec As Integer) As Single Implements INSDP.ATR
        Get
            Return ATREx(lRec, ATR_PERIODS)
        End Get
    End Property

    ' Bars are stamped with the time they close.
    Public ReadOnly Property CloseDate(lRec As Integer) As Date Implements INSDP.CloseDate
        Get
            Return madDate(lRec)
        End Get
    End Property
    Public Function FindRecordByCloseDate(dDate As Date) As Integer Implements INSDP.FindRecordByCloseDate
        Return FindRecordByDate(dDate)
    End Function

    Public ReadOnly Property SupportsOptions As Boolean Implements INSDP.SupportsOptions
        Get
            Return OptionData IsNot Nothing
        End Get
    End Property

    ' The symbol's details (margin, price factor ...) from the data manager; Nothing without one.
    Public Function GetSymbolObject() As INSSymbol Implements IOTDP.GetSymbolObject
        Return If(moDPMgr Is Nothing, Nothing, moDPMgr.GetSymbolObject(Me))
    End Function
    ' Other series come from the data manager; this series' symbol is the reference for relative symbols.
    Public Function GetDPExEx(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, bKeepReference As Boolean) As INSDP Implements INSDP.GetDPExEx
        If moDPMgr Is Nothing Then Return Nothing
        Dim tRef As New tSymbol With {.sSymbol = msSymbol, .sCountry = msCountry, .sExchange = msExchange, .nSymbolType = mnSymbolType}
        Return moDPMgr.GetDPExEx(sSymbol, sCountry, sExchange, nSymbolType, tRef, nPeriodicity, nCompression, False, bKeepReference)
    End Function
    Public Function GetDPEx(sSymbol As String, Optional sCountry As String = "", Optional sExchange As String = "", Optional nSymbolType As enuSymbolType = 0, Optional nPeriodicity As enuPeriodicity = 0, Optional nCompression As Short = 0) As CNSDPBase
        Return TryCast(GetDPExEx(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, False), CNSDPBase)
    End Function
    Private Function INSDP_GetDPEx(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short) As INSDP Implements INSDP.GetDPEx
        Return GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
    End Function
    ' The series of the symbol that confirms this one (its index, sector ...); Nothing when there is none.
    Public Function GetDP(nType As enuDPConfirmation, nPeriodicity As enuPeriodicity, nCompression As Short) As INSDP Implements INSDP.GetDP
        If moDPMgr Is Nothing Then Return Nothing
        Dim sSymbol As String = "", sCountry As String = "", sExchange As String = "", nSymbolType As enuSymbolType
        moDPMgr.GetConfirmingSymbolOT(nType, msSymbol, msCountry, msExchange, mnSymbolType, sSymbol, sCountry, sExchange, nSymbolType)
        If String.IsNullOrEmpty(sSymbol) Then Return Nothing
        Return GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
    End Function

    ' The trading calendar of this symbol in a timeframe: the series' own one for its own timeframe.
    Public ReadOnly Property TradePeriod(nPeriodicity As enuPeriodicity, nCompression As Short) As INSTradePeriodPC Implements INSDP.TradePeriod
        Get
            If nPeriodicity = mnPeriodicity AndAlso nCompression = mnCompression AndAlso moTradePeriod IsNot Nothing Then Return moTradePeriod
            If moDPMgr Is Nothing Then Return Nothing
            Return moDPMgr.GetTradePeriod(msSymbol, msCountry, msExchange, nPeriodicity, nCompression)
        End Get
    End Property

    Private ReadOnly mcolCalculations As New Dictionary(Of String, CCalculationsBase)

    ' The calculation of that type, term and parameters over this series: made on first use, kept after,
    ' and worked out again from the current bars on each call (one whose arrays its owner sets keeps them).
    Public Function GetDPCalculation(ByVal nType As enuDPCalculationType, ByVal nTerm As enuTerm, ByVal afParameters() As Single) As CCalculationsBase
        Dim sKey As String = CInt(nType) & "|" & CInt(nTerm) & "|" & String.Join("|", If(afParameters, New Single() {}))
        Dim oCalc As CCalculationsBase = Nothing
        If Not mcolCalculations.TryGetValue(sKey, oCalc) Then
            ' The option P/L curves are 035's class, found by name among the loaded libraries as a ProgId is.
            Dim t As Type = If(nType <> enuDPCalculationType.enuDPCalculationOptionPLCurve, Nothing, AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType("OTIndi2016.CCalc_OptionPLCurves", False)).FirstOrDefault(Function(x) x IsNot Nothing))
            oCalc = If(t Is Nothing, New CCalculationsBase(nType, nTerm, afParameters), CType(Activator.CreateInstance(t, nType, nTerm, afParameters), CCalculationsBase))
            mcolCalculations(sKey) = oCalc
        End If
        oCalc.Calculate(Me)
        Return oCalc
    End Function

    Private ReadOnly Property IOTDP_TBO(ByVal lRec As Integer) As Integer Implements IOTDP.TBO
        Get
            Return TBO(lRec)
        End Get
    End Property

    Private Function IOTDP_FindRecordByTBO(ByVal lTBO As Integer) As Integer Implements IOTDP.FindRecordByTBO
        Return FindRecordByTBO(lTBO)
    End Function

End Class
