Imports DrasaDex
Imports OTReportingEngine2016
Imports OTUtility2016
Imports Xunit

Public Class ReportingTests

    ''' <summary>
    ''' Runs before each test, so both tests log to the temp folder.
    ''' </summary>
    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTReportingEngine2016.Tests.log")
    End Sub

    <Fact>
    Public Sub OrderAndEquityStatisticsFromTrades()
        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "ore_" & Guid.NewGuid.ToString("N") & ".otr")
        Dim oDB As dao.Database = New dao.DBEngineClass().OpenDatabase(sPath)
        ' The table name is "Orders_" followed by the strategy name, which is why Initialize below
        ' is given "All Strategies".
        oDB.Execute("CREATE TABLE [Orders_All Strategies] ([Symbol] TEXT(50), [Periodicity] SHORT, [Compression] SHORT, [TradeType] SHORT, [EntryDate] DATETIME, [EntryPrice] DOUBLE, [ExitDate] DATETIME, [ExitPrice] DOUBLE, [Quantity] DOUBLE, [Commission] DOUBLE)")
        Dim rs As dao.Recordset = oDB.OpenRecordset("SELECT * FROM [Orders_All Strategies]", dao.RecordsetTypeEnum.dbOpenDynaset)
        ' Four trades: AAA long in January (+10%, 10 shares), BBB short in February (50 to 55,
        ' -10%, 20 shares), AAA long in August (+20%), and CCC with no exit date. The asserts
        ' treat TradeType 2 as long and 1 as short.
        For Each a As Object() In {New Object() {"AAA", 2, #1/2/2020#, 100, #1/12/2020#, 110, 10}, New Object() {"BBB", 1, #2/1/2020#, 50, #2/11/2020#, 55, 20},
                                   New Object() {"AAA", 2, #8/1/2020#, 100, #8/11/2020#, 120, 5}, New Object() {"CCC", 2, #8/1/2020#, 10, DBNull.Value, 0, 1}}
            rs.AddNew()
            rs.Fields("Symbol").Value = a(0) : rs.Fields("TradeType").Value = a(1) : rs.Fields("EntryDate").Value = a(2) : rs.Fields("EntryPrice").Value = a(3)
            rs.Fields("ExitDate").Value = a(4) : rs.Fields("ExitPrice").Value = a(5) : rs.Fields("Quantity").Value = a(6)
            rs.Fields("Periodicity").Value = enuPeriodicity.enuPeriodDaily : rs.Fields("Compression").Value = 1 : rs.Fields("Commission").Value = 0
            rs.Update()
        Next
        rs.Close()

        Dim oOrders As New COrders(oDB)
        ' With the back-test ending 6/30/2020, the January and February trades fall in the
        ' back-test. Of the August trades only AAA is closed, and it is the single trade counted
        ' outside the back-test.
        oOrders.Initialize("All Strategies", New TypeAnalyzeSettings With {.dBTEndDate = #6/30/2020#}, "")
        oOrders.LoadOrders(enuPeriodicity.enuPeriodDaily, 1)
        Assert.Equal(2, oOrders.NumberofTrades("", True, enuTradeTypes.enuBoth))
        Assert.Equal(1, oOrders.NumberofTrades("", True, enuTradeTypes.enuShorts))
        ' Hit rate 50: the AAA win and the BBB loss. Average loss -10: the BBB short rising from
        ' 50 to 55.
        Assert.Equal(50.0, oOrders.AverageHitRate("", True, enuTradeTypes.enuBoth))
        Assert.Equal(-10.0, oOrders.AverageLoss("", True, enuTradeTypes.enuBoth), 6)
        ' The expected worst drawdown works out to 10.
        Assert.Equal(100 * 0.11 / 1.1, oOrders.WorstWDD("", True, enuTradeTypes.enuBoth), 6)
        Assert.Equal(1, oOrders.NumberofTrades("", False, enuTradeTypes.enuBoth))
        ' AAA from 100 to 120 gives (120 - 100) / 100 = 20%.
        Assert.Equal(20.0, oOrders.AverageNetProfitPct("", False, enuTradeTypes.enuBoth), 6)

        Dim oIni As New CIni(sPath, "INI")
        Dim dt As DataTable = Nothing
        Dim oEquity As New CEquity(oDB)
        ' The first load has to come first: it fills dt, which is still Nothing before this call,
        ' with the simulation-method table that the next line adds a row to.
        oEquity.LoadEquityParameters(oIni, "EquityParameters", dt)
        dt.Rows.Add(GetType(OTTurtle2016.CFixedRiskSimMethod).FullName, True, "1;2;14")
        ' Save and then load again, so the asserts check the round trip through the ini.
        oEquity.SaveEquityParameters(oIni, "EquityParameters", New CEquityParameters With {.dblStartingBalance = 10000, .nPeriodicity = enuPeriodicity.enuPeriodDaily, .nCompression = 1,
                                     .nTestPeriod = enuSimulationPeriod.enuBackTest, .dBTStartDate = #1/1/2020#, .dBTEndDate = #6/30/2020#}, dt)
        Dim oParams As CEquityParameters = oEquity.LoadEquityParameters(oIni, "EquityParameters", dt)
        Assert.Equal(10000.0, oParams.dblStartingBalance)
        Dim aoStats() As CEquityStatistics = Nothing
        ' aoStats is filled through the ByRef argument.
        Assert.True(oEquity.CalculateEquityCurve(oParams, Nothing, Nothing, Nothing, Nothing, Nothing, aoStats, True))

        Dim aoPlots() As CEquityRunDetails = Nothing, aoData() As CEquityStatistics = Nothing
        ' A brand-new CEquity on the same database finds one result, so the run was stored in the
        ' database and not only in oEquity.
        Assert.Equal(1, New CEquity(oDB).LoadEquityResults(oDB, oEquity.SimulationMethods, aoPlots, aoData))
        Assert.Equal(1, oEquity.LoadEquityResults(oDB, oEquity.SimulationMethods, aoPlots, aoData))
        Assert.Equal(2, aoData(0).nNumberOfTrades)
        Assert.Equal(0.5, aoData(0).dblHR)
        ' In the back-test, AAA gains 10 x 10 = 100 and BBB loses 20 x 5 = 100. The profit factor
        ' is 100 / 100 = 1. Equity goes 10000, 10100, 10000, so the drawdown is 100 from a peak of
        ' 10100, and the balance ends at 10000.
        Assert.Equal(1.0!, aoData(0).fProfitFactor)
        Assert.Equal(CSng(100 / 10100), aoData(0).fMaxDrawDownPercent, 5)
        Assert.Equal(10000.0, aoPlots(0).dCurrentEquity)
        oIni.Dispose()
        oDB.Close()
    End Sub
    ' The analysis's voted signals (long on bar 1, short on 3, long on 5) become stop-and-reverse orders that
    ' SaveOrders writes and COrders reads back: two closed trades, the last one still open.
    <Fact>
    Public Sub VotedSignalsOrdersReachTheOrdersReport()
        ' Each run gets its own database file, named by a new GUID.
        Dim oDB As dao.Database = New dao.DBEngineClass().OpenDatabase(IO.Path.Combine(IO.Path.GetTempPath(), "ore_" & Guid.NewGuid.ToString("N") & ".otr"))
        ' The signal bars close at 11 (bar 1), 15 (bar 3) and 12 (bar 5). Filled there, the long
        ' from 11 to 15 and the short from 15 to 12 both win, which the hit rate of 100 below
        ' expects.
        Dim afClose() As Single = {10, 11, 12, 15, 13, 12, 14}
        Dim adDate(afClose.Length - 1) As Date
        For i As Integer = 0 To afClose.Length - 1 : adDate(i) = #1/5/2015#.AddDays(i) : Next
        Dim oDP As New CNSDPBase
        ' The close array serves as open, high, low and close; there is no volume.
        oDP.SetPriceArr(afClose.Length, afClose, afClose, afClose, afClose, Nothing, adDate, Nothing)
        ' Database points SaveOrders at oDB, and Name "S" is the strategy name COrders is later
        ' initialized with.
        Dim oSignals As New CVotingSignalsBase With {.Name = "S", .Symbol = "AAA", .Database = oDB}
        For Each a As Integer() In {New Integer() {enuSignals.enuSignalsLong, 1}, New Integer() {enuSignals.enuSignalsShort, 3}, New Integer() {enuSignals.enuSignalsLong, 5}}
            oSignals.AddVotedSignal(enuPeriodicity.enuPeriodDaily, 1, a(0), a(1))
        Next
        ' AddSignalOrders turns the voted signals into orders; only after that does SaveOrders
        ' have orders to write.
        oSignals.AddSignalOrders(oDP, enuPeriodicity.enuPeriodDaily, 1)
        oSignals.SaveOrders(oDP, "P", enuPeriodicity.enuPeriodDaily, 1, New TypeAnalyzeSettings)

        Dim oOrders As New COrders(oDB)
        ' A back-test end of 12/31/2015 covers every bar, which start on 1/5/2015.
        oOrders.Initialize("S", New TypeAnalyzeSettings With {.dBTEndDate = #12/31/2015#}, "")
        oOrders.LoadOrders(enuPeriodicity.enuPeriodDaily, 1)
        Assert.Equal(2, oOrders.NumberofTrades("", True, enuTradeTypes.enuBoth))
        Assert.Equal(1, oOrders.NumberofTrades("", True, enuTradeTypes.enuShorts))
        Assert.Equal(100.0, oOrders.AverageHitRate("", True, enuTradeTypes.enuBoth))
        oDB.Close()
    End Sub

End Class
