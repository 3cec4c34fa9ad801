Imports DrasaDex
Imports OTIndi2016
Imports Xunit

Public Class IndicatorTests

    ' Five daily bars: highs 11 12 14 13 16, lows 9 10 12 11 13, closes 10 11 13 12 15,
    ' volumes 100 200 150 300 250.
    Private Shared Function MakeDP() As CNSDPBase
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(5, New Single() {10, 11, 13, 12, 15}, New Single() {11, 12, 14, 13, 16}, New Single() {9, 10, 12, 11, 13},
                        New Single() {10, 11, 13, 12, 15}, New Single() {100, 200, 150, 300, 250},
                        New Date() {#1/5/2015#, #1/6/2015#, #1/7/2015#, #1/8/2015#, #1/9/2015#}, Nothing)
        Return oDP
    End Function

    <Fact>
    Public Sub Averages_SimpleAndExponential()
        ' SMA(3) of the last three closes (13 + 12 + 15) / 3; the indicator runs as a chart runs it.
        Dim oSMA As New CSimpleMovAvg, afLong(), afShort() As Single, sErr As String = ""
        oSMA.ParameterValue(0) = 3
        Assert.True(oSMA.Calculate(MakeDP(), New CIndicatorLib, afLong, afShort, sErr))
        Assert.Equal(13.3333F, afLong(4), 3)
        ' EMA(3), k = 0.5, starting from the mean of the first three closes (11.333):
        ' 11.333 + 0.5 * (12 - 11.333) = 11.667, then 11.667 + 0.5 * (15 - 11.667) = 13.333.
        Dim afEMA() As Single
        Assert.True(New CIndicatorLib().indExpMovAvg(0, 5, MakeDP().ArrClose, 3, afEMA))
        Assert.Equal(11.6667F, afEMA(3), 3)
        Assert.Equal(13.3333F, afEMA(4), 3)
    End Sub

    <Fact>
    Public Sub Oscillators_RSIAndWilliamsR()
        ' Changes +1 +2 -1 +3, RSI(2): after two bars up 1.5 / down 0; then up 0.75 / down 0.5 -> 60;
        ' then up 1.875 / down 0.25 -> 88.235.
        Dim afRSI() As Single
        Assert.True(New CIndicatorLib().indRelStrengthIndex(0, 5, MakeDP().ArrClose, 2, afRSI))
        Assert.Equal(100.0F, afRSI(2), 3)
        Assert.Equal(60.0F, afRSI(3), 3)
        Assert.Equal(88.235F, afRSI(4), 2)
        ' %R(3) at the last bar: highest high 16, lowest low 11, close 15 -> -100 * 1 / 5.
        Dim oWillR As New CWILLR, afLong(), afShort() As Single, sErr As String = ""
        oWillR.ParameterValue(0) = 3
        Assert.True(oWillR.Calculate(MakeDP(), New CIndicatorLib, afLong, afShort, sErr))
        Assert.Equal(-20.0F, afLong(4), 3)
        Assert.Equal(-50.0F, afLong(3), 3)
        oWillR.ParameterValue(0) = 1
        Assert.False(oWillR.Calculate(MakeDP(), New CIndicatorLib, afLong, afShort, sErr))
    End Sub

    <Fact>
    Public Sub Bands_Bollinger()
        ' Closes 13 12 15: mean 13.333, population deviation sqrt(4.6667 / 3) = 1.2472; two deviations.
        Dim afUpper(), afWidth(), afMiddle(), afLower() As Single
        Assert.True(New CIndicatorLib().indBollingerBands(0, 5, MakeDP().ArrClose, 3, 2, afUpper, afWidth, afMiddle, afLower))
        Assert.Equal(13.3333F, afMiddle(4), 3)
        Assert.Equal(15.8277F, afUpper(4), 3)
        Assert.Equal(10.8389F, afLower(4), 3)
        Assert.Equal(4.9889F, afWidth(4), 3)
    End Sub

    <Fact>
    Public Sub Volume_OnBalanceVolume()
        ' Up 200, up 150, down 300, up 250 from 0.
        Dim oOBV As New COnBalanceVolume, afLong(), afShort() As Single, sErr As String = ""
        Assert.True(oOBV.Calculate(MakeDP(), New CIndicatorLib, afLong, afShort, sErr))
        Assert.Equal(New Single() {0, 200, 350, 50, 300}, afLong)
    End Sub

    <Fact>
    Public Sub CleanData_ReplacesWhatIsNoNumber()
        Dim af() As Single = {1, Single.NaN, Single.PositiveInfinity}
        Assert.False(CIndicatorLib.CleanData(af))
        Assert.Equal(New Single() {1, 0, 0}, af)
        Assert.True(CIndicatorLib.CleanData(af))
        Assert.False(CIndicatorLib.CleanData(Nothing))
    End Sub

End Class
