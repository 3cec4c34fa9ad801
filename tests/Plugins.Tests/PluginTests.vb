Imports DrasaDex
Imports Xunit

' Each plug-in library run on bars made here, through the indicator library the host hands in.
Public Class PluginTests

    Private Shared Function MakeDP(afClose() As Single) As CNSDPBase
        Dim adDate(afClose.Length - 1) As Date
        For i As Integer = 0 To afClose.Length - 1 : adDate(i) = #1/5/2015#.AddDays(i) : Next
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(afClose.Length, afClose, afClose, afClose, afClose, Nothing, adDate, Nothing)
        Return oDP
    End Function

    Private Shared Function Recs(oSignals As CSignalsBase) As String
        Dim s As String = ""
        For i As Integer = 0 To oSignals.NumSignals - 1
            s &= If(oSignals.Signal(i).nSignal = enuSignals.enuSignalsLong, "L", "S") & oSignals.Signal(i).nRec & " "
        Next
        Return s.Trim
    End Function

    ' 001: Bollinger re-entry on closes; the 1.5 multiplier must not be rounded to 2 (which misses the short at bar 7).
    <Fact>
    Public Sub PairTrader_BollingerOnClose_SignalsReentry()
        Dim oSys As New OTPairTrader2016.CSystemBOLOnClose
        oSys.ParameterValue(0) = 4 : oSys.ParameterValue(1) = 1.5
        Dim oSignals As New CSignalsBase
        oSys.RunSignals(MakeDP(New Single() {10, 10.5, 10, 10.5, 10, 10.5, 13, 11, 10.5}), oSignals, New OTIndi2016.CIndicatorLib)
        Assert.Equal("S1 S1 S7 S7", Recs(oSignals))
    End Sub

    ' 005: dual SMA cross (2 over 4) goes long once at bar 7; the warm-up follows the slow period.
    <Fact>
    Public Sub Turtle_DualSMA_CrossAndWarmup()
        Dim oSys As New OTTurtle2016.CTurtleDualSMA
        oSys.ParameterValue(0) = 2 : oSys.ParameterValue(1) = 4
        Dim oSignals As New CSignalsBase
        oSys.RunSignals(MakeDP(New Single() {10, 9, 8, 7, 6, 5, 6, 7, 8, 9, 10, 11}), oSignals, New OTIndi2016.CIndicatorLib)
        Assert.Equal("L7", Recs(oSignals))
        Assert.Equal(4, oSys.WarmupPeriod(New Single() {2, 4}))
        Assert.Equal(30, New OTTurtle2016.CTurtleATRChannel().WarmupPeriod(New Single() {20, 1, 1, 30}))
    End Sub

    ' 025: with no exit found yet the stop scans to the last bar; the drop to 90 breaks the fixed threshold (101 - 8).
    <Fact>
    Public Sub RS1_IntelligentStop_ExitsAtThreshold()
        Dim afClose(99) As Single
        For i As Integer = 0 To 99 : afClose(i) = 100 + (i Mod 2) : Next
        afClose(98) = 90 : afClose(99) = 91
        Dim oStop As New OTRS12016.CRS1IntelligentStop
        oStop.ParameterValue(0) = 5 : oStop.ParameterValue(1) = 3 : oStop.ParameterValue(2) = 8 : oStop.ParameterValue(3) = 14
        Dim tExit As INSStops.TypeExitInfo
        oStop.CalculateExit(True, MakeDP(afClose), New OTIndi2016.CIndicatorLib, 95, 101, False, Nothing, Nothing, tExit)
        Assert.True(tExit.bActive)
        Assert.Equal(98, tExit.nExitBar)
        Assert.Equal(enuStops.enuStopSystemDefined, tExit.nSigExit)
    End Sub

    ' 025: a short trade after a long one anchors its own levels: its fixed stop runs from its entry bar
    ' above the price (101 + 8), not on from the long's threshold (101 - 8) broken at bar 20.
    <Fact>
    Public Sub RS1_IntelligentStop_PlotsEachTradeFromItsOwnEntry()
        Dim afClose(99) As Single
        For i As Integer = 0 To 99 : afClose(i) = 100 + (i Mod 2) : Next
        afClose(20) = 90
        Dim oDP As CNSDPBase = MakeDP(afClose)
        Dim oSignals As New CSignalsBase With {.DP = oDP}
        oSignals.AddSignal(enuSignals.enuSignalsLong, 10) : oSignals.AddSignal(enuSignals.enuSignalsShort, 40)
        Dim oPlot As New CSystemPlotBase
        Call New OTRS12016.CRS1IntelligentStop().Plot(oDP, oSignals, New OTIndi2016.CIndicatorLib, oPlot, Nothing, Nothing)
        Assert.Equal({"11-20 93", "41-99 109"}, oPlot.Items.Where(Function(o) o.nColor = &HFF).Select(Function(o) o.nStartRec & "-" & o.nEndRec & " " & o.fY1).ToArray)
    End Sub

    ' 025: the profit target exits a long on the first close above the average of the last 3 highs,
    ' which the series works out as its calculation (GetDPCalculation).
    <Fact>
    Public Sub RS1_ProfitTargetStop_ExitsAboveTheAverageOfHighs()
        Dim afClose() As Single = {10, 10, 10, 10, 9, 9, 9, 12, 13}
        Dim adDate(afClose.Length - 1) As Date
        For i As Integer = 0 To afClose.Length - 1 : adDate(i) = #1/5/2015#.AddDays(i) : Next
        Dim oDP As New COTDPBase
        oDP.SetPriceArr(afClose.Length, afClose, afClose, afClose, afClose, Nothing, adDate, Nothing)
        Dim oStop As New OTRS12016.CRS1ProfitTargetStop
        oStop.ParameterValue(0) = 3
        Dim tExit As INSStops.TypeExitInfo
        tExit.nExitBar = afClose.Length - 1
        oStop.CalculateExit(True, oDP, New OTIndi2016.CIndicatorLib, 4, 9, False, Nothing, Nothing, tExit)
        Assert.Equal(7, tExit.nExitBar)
        Assert.Equal(enuStops.enuStopSystemDefined, tExit.nSigExit)
    End Sub

    ' 042: over the 3 daily bars before it, 70% of the time spent at each price (no volumes) lies
    ' between 10 and 12 although the range reaches 14; bars without 3 sessions before them get none.
    <Fact>
    Public Sub MoneyZone_IsTheValueAreaOfTheLookbackSessions()
        Dim afHigh() As Single = {14, 11, 11, 11}, afLow() As Single = {10, 10, 10, 10}
        Dim adDate(3) As Date
        For i As Integer = 0 To 3 : adDate(i) = #1/5/2015#.AddDays(i) : Next
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(4, afLow, afHigh, afLow, afLow, Nothing, adDate, Nothing)
        oDP.SetPeriod(enuPeriodicity.enuPeriodDaily, 1)
        Dim oMZ As New OTMoneyZoneTwo2016.CMoneyZone
        oMZ.ParameterValue(1) = enuMoneyZoneUnit.enuMoneyZoneUnitPointsPerIncrement : oMZ.ParameterValue(2) = 3
        Dim afUpper() As Single = Nothing, afLower() As Single = Nothing, bStalled As Boolean
        Assert.True(oMZ.GetEntryFilterDataWithStartRec(oDP, 0, New OTIndi2016.CIndicatorLib, afUpper, afLower, bStalled))
        Assert.Equal(New Single() {0, 0, 0, 12}, afUpper)
        Assert.Equal(New Single() {0, 0, 0, 10}, afLower)
        Assert.False(bStalled)
    End Sub

    ' 004: monthly bars from 1/2019 rising every month but the first (open 105, close 100): in 1/2021 one
    ' of the two Januaries before rose (50%), in 2/2021 both Februaries (100%), in 1/2020 none of one (0).
    <Fact>
    Public Sub SeasonalityTwo_IsTheShareOfEarlierRisesOfTheBarsMonth()
        OTUtility2016.modUtilityMain.goGlobals = New OTUtility2016.CGlobals
        Dim afClose(35) As Single, afOpen(35) As Single, adDate(35) As Date
        For i As Integer = 0 To 35 : afClose(i) = 100 + i : afOpen(i) = 100 + i : adDate(i) = #1/31/2019#.AddMonths(i) : Next
        afOpen(0) = 105
        Dim oDP As New CNSDPBase
        oDP.Initialize("ABC", "US", "", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodMonthly, 1), Nothing, Nothing, Nothing, Nothing)
        oDP.SetPriceArr(36, afOpen, afClose, afClose, afClose, Nothing, adDate, Nothing)
        Dim oSeason As New OTSeasonalityModuleTwo2016.CDirectionalSeasonalityTwo, af(), afShort() As Single, bSeparate As Boolean
        oSeason.ParameterValue(0) = enuSeasonalityPeriodicity.enuSeasonalityMonthly : oSeason.ParameterValue(1) = 10
        Assert.True(oSeason.GetEntryFilterData(oDP, New OTIndi2016.CIndicatorLib, af, afShort, bSeparate))
        Assert.Equal(50.0F, af(24))
        Assert.Equal(100.0F, af(25))
        Assert.Equal(0.0F, af(12))
    End Sub

End Class
