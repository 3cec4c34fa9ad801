Imports DrasaDex
Imports MelveNo
Imports Xunit
Imports ZalneVo

' The scan library as the program's start creates it and a profile's opening starts it (on the program StartTests starts)
Public Class ScanTests

    ''' <summary>
    ''' Runs before each test; the shared StartTests.moMain check means the program starts only once
    ''' across the classes that use it, and every test here depends on the globals that start sets
    ''' up.
    ''' </summary>
    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ' With no symbols database installed one is made, empty and not entitled: a symbol list is kept and the data
    ' manager (015) finds its symbols, the lists' update stops at the entitlement gate
    <Fact>
    Public Sub NewProfileStartsTheScanLibraryWhoseListsTheDataManagerReads()
        ' Eight hex characters from a new Guid give each run its own profile and list name, so
        ' leftovers from earlier runs cannot match.
        Dim sName As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The test asserts that NewProfile returns True before it relies on goProfile and
        ' goOmniScans below.
        Assert.True(CType(OTUtility2016.modUtilityMain.goOTProcessCallback, CCoreLib).NewProfile(sName))
        Dim oScans As COmniScans = OTProcess2016.modMain.goOmniScans
        Assert.True(oScans.IsInitialized AndAlso oScans.IsInstalled)
        Assert.False(oScans.IsEntitledForOmniScans)

        ' The list is added to its folder and saved before Initialize runs again, so the scan
        ' library reads it from the saved lists.
        Dim oFolder As CSymbolListFolder = goSymbolListManager.Folders.AddFolder(New CSymbolListFolder("My Lists"))
        oFolder.Lists.Add(New CSymbolList(sName, oFolder.FolderID)).AddSymbol(New TypeSymbol With {.sSymbol = "MSFT", .sCountry = "US", .sExchange = "NASDAQ", .nType = enuSymbolType.enuSymbolTypeStock})
        goSymbolListManager.Save()
        oScans.Initialize(OTUtility2016.modUtilityMain.goProfile.ProfileDatabase, enuSymbolType.enuSymbolTypeStock, False)
        ' InList matches by list name, symbol, country and type. IBM below is the negative case,
        ' which shows that only the saved list's own symbol is found.
        Assert.True(ZalneVo.modNSDataMain.goDPMgr.InList(sName, "MSFT", "US", "", enuSymbolType.enuSymbolTypeStock))
        Assert.False(ZalneVo.modNSDataMain.goDPMgr.InList(sName, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock))
        Assert.False(oScans.UpdateLists(enuSymbolType.enuSymbolTypeStock, True, True, False))
    End Sub

    ' A portfolio simulation over a symbol list (Symbol list chosen) takes the trades of the list's stock alone
    <Fact>
    Public Sub PortfolioSimulationOfASymbolListTakesItsStocksTrades()
        Dim sName As String = "P" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Assert.True(CType(OTUtility2016.modUtilityMain.goOTProcessCallback, CCoreLib).NewProfile(sName))
        Dim oFolder As CSymbolListFolder = goSymbolListManager.Folders.AddFolder(New CSymbolListFolder("My Lists"))
        oFolder.Lists.Add(New CSymbolList(sName, oFolder.FolderID)).AddSymbol(New TypeSymbol With {.sSymbol = "QLS", .sCountry = "US", .sExchange = "NYSE", .nType = enuSymbolType.enuSymbolTypeStock})
        goSymbolListManager.Save()
        OTProcess2016.modMain.goOmniScans.Initialize(OTUtility2016.modUtilityMain.goProfile.ProfileDatabase, enuSymbolType.enuSymbolTypeStock, False)
        ' The orders table is created in the results database that CEquity is given below, so the
        ' equity calculation reads the trades written here.
        Dim oDB As dao.Database = OTUtility2016.goDBResults()
        oDB.Execute("CREATE TABLE [Orders_All Strategies] ([Symbol] TEXT(20), [TradeType] SHORT, [EntryDate] DATETIME, [EntryPrice] DOUBLE, [ExitDate] DATETIME, [ExitPrice] DOUBLE, [Quantity] DOUBLE, [Commission] DOUBLE, [Periodicity] SHORT, [Compression] SHORT)")
        Dim rs As dao.Recordset = oDB.OpenRecordset("SELECT * FROM [Orders_All Strategies]", dao.RecordsetTypeEnum.dbOpenDynaset)
        ' Two long trades are written, each entered at 100 and exited 14 days later: QLS exits at
        ' 110 and QLO at 150. Only QLS is on the list, so one trade in the result shows that QLO
        ' was left out.
        For Each a As Object() In {New Object() {"QLS", #2/2/2015#, 110}, New Object() {"QLO", #3/2/2015#, 150}}
            rs.AddNew()
            ' TradeType and Periodicity are enum values cast to Integer because their columns are
            ' SHORT.
            rs.Fields("Symbol").Value = a(0) : rs.Fields("TradeType").Value = CInt(enuTradeTypes.enuLongs) : rs.Fields("EntryDate").Value = a(1) : rs.Fields("EntryPrice").Value = 100
            rs.Fields("ExitDate").Value = CDate(a(1)).AddDays(14) : rs.Fields("ExitPrice").Value = a(2) : rs.Fields("Quantity").Value = 10 : rs.Fields("Commission").Value = 0
            rs.Fields("Periodicity").Value = CInt(enuPeriodicity.enuPeriodDaily) : rs.Fields("Compression").Value = 1
            rs.Update()
        Next
        ' The recordset is closed before the equity engine opens the same table.
        rs.Close()
        ' the list's stock's bars (range 2), on which the Turtle plug-in's fixed risk sizes the trade: 2% of 10,000 over 2 ATRs, 50 shares
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QLS.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt"}.Concat(
            Enumerable.Range(0, 120).Select(Function(n) #1/1/2015#.AddDays(n)).Where(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday).Select(Function(d) d.ToString("MM\/dd\/yyyy") & ",100,101,99,100,1000,0")))
        Dim oEquity As New OTReportingEngine2016.CEquity(oDB)
        ' Only the Turtle Fixed Risk method is kept, so aoStats(0) holds its statistics.
        oEquity.SimulationMethods.RemoveAll(Function(o) o.Name <> "Turtle Fixed Risk")
        Dim aoStats() As CEquityStatistics = Nothing
        ' Daily bars with compression 1 match the orders' Periodicity and Compression. The
        ' starting balance of 10,000 is the base the fixed-risk sizing takes its 2% from.
        oEquity.CalculateEquityCurve(New CEquityParameters With {.nPeriodicity = enuPeriodicity.enuPeriodDaily, .nCompression = 1, .nBasePeriodicity = enuPeriodicity.enuPeriodDaily, .nBaseCompression = 1, .dblStartingBalance = 10000, .nTradeSource = enuSymbolSource.enuSymbolList,
                                     .sList = sName, .dBTStartDate = #1/1/2015#, .dBTEndDate = #12/31/2015#}, ZalneVo.modNSDataMain.goDPMgr, Nothing, Nothing, Nothing, Nothing, aoStats, True)
        Assert.Equal(1, aoStats(0).nNumberOfTrades)
        ' The expected profit is 50 shares times (110 - 100) with zero commission, which gives
        ' 500. The Quantity of 10 in the row does not set it.
        Assert.Equal(500.0, aoStats(0).dblNetProfit, 6)
    End Sub

    ' A symbol's fundamentals history in the symbols database, read by the data manager for the dates asked
    <Fact>
    Public Sub TheDataManagerReadsFundamentalsFromTheSymbolsDatabase()
        Dim sSymbol As String = "F" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Assert.True(CType(OTUtility2016.modUtilityMain.goOTProcessCallback, CCoreLib).NewProfile(sSymbol))
        Dim oDB As CClientDatabase = goDBCD.GetSymbolsDatabase("US", enuSymbolType.enuSymbolTypeStock)
        Using oConn As New OTUtility2016.CADOConnection("Data Source=" & oDB.Path)
            ' The PARAMETERS clause declares typed placeholders, and the three values that follow
            ' fill them in the same order.
            oConn.Execute("PARAMETERS pSymbol Text, pDate DateTime, pEPS Double; INSERT INTO [FundamentalsHistory] ([Symbol], [Date], [EPS]) VALUES (pSymbol, pDate, pEPS)", sSymbol, #1/2/2020#, 1.5)
        End Using
        oDB.FundamentalsHistoryLastUpdated = Now
        ' One row dated 1/2/2020 has EPS 1.5. For 1/1, 1/2 and 1/3 the result is 0 before the row,
        ' 1.5 on its date and 1.5 carried forward to the day after. The last argument, 3, is the
        ' count of dates asked.
        Assert.Equal(New Single() {0, 1.5F, 1.5F}, ZalneVo.modNSDataMain.goDPMgr.GetFundamentalsSingle(sSymbol, "US", "", enuSymbolType.enuSymbolTypeStock,
            enuFundamentalHistoricalField.enuBasicEPS, {#1/1/2020#, #1/2/2020#, #1/3/2020#}, 3))
    End Sub

End Class
