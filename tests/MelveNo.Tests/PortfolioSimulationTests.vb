Imports DrasaDex
Imports MelveNo
Imports OTReportingEngine2016
Imports OTUtility2016
Imports Xunit

' A simulation method that keeps each trade's own size (the simulation sizes a trade only from the symbol's data).
Public Class KeepTradeSize
    Inherits CSimulationMethodBase
    Public Sub New()
        Name = "Keep Trade Size"
    End Sub
    Public Overrides Function CalculateInvestment(oDP As CNSDPBase, oParameters As CEquityParameters, oEquityRunDetails As CEquityRunDetails, aoEquityOrder() As CEquityOrder, dMargin As Double, aoAllEquityOrder() As CEquityOrder) As Double
        Return 0
    End Function
    Public Overrides ReadOnly Property PositionUnit As enuPositionUnit
        Get
            Return enuPositionUnit.enuShares
        End Get
    End Property
End Class

Public Class PortfolioSimulationTests

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
        modUtilityMain.goGlobals = New CGlobals
        modUtilityMain.goProfile = New CProfile
        ' the chart the simulation takes its bars from draws them (with the pattern engine's marks, no brokerage)
        moPatternEngine = New OTPatternEngine2016.CPatternEngineLib
        modUtilityMain.goBrokerManager = CType(New BackTest2015(GetType(IBrokerManager)).GetTransparentProxy(), IBrokerManager)
    End Sub

    Private Shared moPatternEngine As OTPatternEngine2016.CPatternEngineLib

    ' The profile's analysis settings (a fixed back test over 2015); any other member answers its type's default.
    Private Class BackTest2015
        Inherits Runtime.Remoting.Proxies.RealProxy
        Public Sub New(ByVal oType As Type)
            MyBase.New(oType)
        End Sub
        Public Overrides Function Invoke(ByVal oMsg As Runtime.Remoting.Messaging.IMessage) As Runtime.Remoting.Messaging.IMessage
            Dim oCall As Runtime.Remoting.Messaging.IMethodCallMessage = CType(oMsg, Runtime.Remoting.Messaging.IMethodCallMessage)
            Dim aoArgs() As Object = oCall.Args
            If oCall.MethodName = "GetAnalyzeSettings" Then aoArgs(2) = New TypeAnalyzeSettings With {.dBTFixedStartDate = #1/1/2015#, .dBTFixedEndDate = #12/31/2015#}
            Dim oType As Type = CType(oCall.MethodBase, Reflection.MethodInfo).ReturnType
            Return New Runtime.Remoting.Messaging.ReturnMessage(If(oType.IsValueType AndAlso oType IsNot GetType(Void), Activator.CreateInstance(oType), Nothing), aoArgs, aoArgs.Length, oCall.LogicalCallContext, oCall)
        End Function
    End Class

    Private Shared Sub AddTrade(rs As dao.Recordset, nType As enuTradeTypes, dEntry As Date, fEntry As Double, dExit As Date, fExit As Double)
        rs.AddNew()
        rs.Fields("Symbol").Value = "ABC" : rs.Fields("TradeType").Value = CInt(nType) : rs.Fields("Quantity").Value = 10 : rs.Fields("Commission").Value = 0
        rs.Fields("EntryDate").Value = dEntry : rs.Fields("EntryPrice").Value = fEntry : rs.Fields("ExitDate").Value = dExit : rs.Fields("ExitPrice").Value = fExit
        rs.Fields("Periodicity").Value = CInt(enuPeriodicity.enuPeriodDaily) : rs.Fields("Compression").Value = 1
        rs.Update()
    End Sub

    ' A chart over 60 daily bars of 2015, the simulation's days
    Private Shared Function BarsChart() As IOTGraph
        Dim ad(59) As Date, af(59) As Single
        For i As Integer = 0 To 59 : ad(i) = #1/5/2015#.AddDays(i) : af(i) = 100 : Next
        Dim oBars As New OTVotingEngine2016.CDP
        oBars.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New CPeriod(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing, Nothing)
        oBars.SetPriceArr(60, af, af, af, af, af, ad, Nothing)
        Dim oCtl As New ctlChart
        oCtl.Chart.SetData(oBars)
        Return oCtl.Chart
    End Function

    ' A portfolio simulation of a profile's trades from 10,000: the back test's long gain (+100) and short loss
    ' (-60) make its equity, the 2016 trade outside the back test does not; each counts at its exit, so the short,
    ' closed while the long is open, loses off the starting balance.
    <Fact>
    Public Sub SimulationEquityIsTheBackTestsTrades()
        Dim sProfile As String = "PS" & Guid.NewGuid.ToString("N")
        Call New CUtility().InitializeResults(sProfile)
        Dim oDB As dao.Database = goDBResults()
        oDB.Execute("CREATE TABLE [Orders_All Strategies] ([Symbol] TEXT(20), [TradeType] SHORT, [EntryDate] DATETIME, [EntryPrice] DOUBLE, [ExitDate] DATETIME, [ExitPrice] DOUBLE, [Quantity] DOUBLE, [Commission] DOUBLE, [Periodicity] SHORT, [Compression] SHORT)")
        Dim rs As dao.Recordset = oDB.OpenRecordset("SELECT * FROM [Orders_All Strategies]", dao.RecordsetTypeEnum.dbOpenDynaset)
        AddTrade(rs, enuTradeTypes.enuLongs, #2/2/2015#, 100, #2/20/2015#, 110)
        AddTrade(rs, enuTradeTypes.enuShorts, #2/5/2015#, 120, #2/10/2015#, 126)
        AddTrade(rs, enuTradeTypes.enuLongs, #2/1/2016#, 100, #2/10/2016#, 200)
        rs.Close()

        Dim sPortfolio As String = IO.Path.Combine(IO.Path.GetTempPath(), sProfile & ".otp")
        Dim oParameters As New CEquityParameters With {.nPeriodicity = enuPeriodicity.enuPeriodDaily, .nCompression = 1, .nTestPeriod = enuSimulationPeriod.enuBackTest, .dblStartingBalance = 10000, .nLeverage = 1, .sStrategy = "", .sSymbol = "", .sList = "", .sAccount = "", .sProfile = ""}
        Dim dtMethods As New DataTable
        dtMethods.Columns.Add("Method", GetType(String)) : dtMethods.Columns.Add("Enabled", GetType(Boolean)) : dtMethods.Columns.Add("Parameters", GetType(String))
        dtMethods.Rows.Add(GetType(KeepTradeSize).FullName, True, "")
        Dim oIni As New CIni(sPortfolio, "Ini")
        Call New CEquity(oDB).SaveEquityParameters(oIni, "EquityParameters", oParameters, dtMethods)
        oIni.Dispose()

        Dim oChart As IOTGraph = BarsChart()
        Dim aoChart() As IOTGraph = {oChart, oChart}
        Dim aoPeriods() As CPeriod = {New CPeriod(enuPeriodicity.enuPeriodDaily, 1)}
        Dim oSignalWatch As IOTSignalWatch = CType(New BackTest2015(GetType(IOTSignalWatch)).GetTransparentProxy(), IOTSignalWatch)
        Assert.True(New CPortfolioSimulation().RunAnalysis(sPortfolio, sProfile, Nothing, oSignalWatch, aoChart, aoPeriods, Nothing))

        Dim oEquity As New CEquity(oDB)
        oIni = New CIni(sPortfolio, "Ini")
        oEquity.LoadEquityParameters(oIni, "EquityParameters", Nothing)
        oIni.Dispose()
        Dim aoPlots() As CEquityRunDetails = Nothing, aoStats() As CEquityStatistics = Nothing
        Assert.Equal(1, oEquity.LoadEquityResults(oDB, oEquity.SimulationMethods, aoPlots, aoStats))
        Assert.Equal(2, aoStats(0).nNumberOfTrades)
        Assert.Equal(40.0, aoStats(0).dblNetProfit, 6)
        Assert.Equal(10040.0, aoPlots(0).dCurrentEquity, 6)
        Assert.Equal(CSng(60 / 10000), aoStats(0).fMaxDrawDownPercent, 5)
    End Sub

    ' The simulation window over a portfolio that names no simulation method yet (charts one a method the libraries
    ' offer and one for all trades, as the main window hands them) runs those methods: Keep Trade Size makes the
    ' back test's two trades, also when it runs a second time.
    <Fact>
    Public Sub NewPortfolioRunsTheMethodsOffered()
        Dim sProfile As String = "PS" & Guid.NewGuid.ToString("N")
        Call New CUtility().InitializeResults(sProfile)
        Dim oDB As dao.Database = goDBResults()
        oDB.Execute("CREATE TABLE [Orders_All Strategies] ([Symbol] TEXT(20), [TradeType] SHORT, [EntryDate] DATETIME, [EntryPrice] DOUBLE, [ExitDate] DATETIME, [ExitPrice] DOUBLE, [Quantity] DOUBLE, [Commission] DOUBLE, [Periodicity] SHORT, [Compression] SHORT)")
        Dim rs As dao.Recordset = oDB.OpenRecordset("SELECT * FROM [Orders_All Strategies]", dao.RecordsetTypeEnum.dbOpenDynaset)
        AddTrade(rs, enuTradeTypes.enuLongs, #2/2/2015#, 100, #2/20/2015#, 110)
        AddTrade(rs, enuTradeTypes.enuShorts, #3/2/2015#, 120, #3/10/2015#, 126)
        rs.Close()
        Dim sPortfolio As String = IO.Path.Combine(IO.Path.GetTempPath(), sProfile & ".otp")
        Dim oIni As New CIni(sPortfolio, "Ini")
        Call New CEquity(oDB).SaveEquityParameters(oIni, "EquityParameters", New CEquityParameters With {.nPeriodicity = enuPeriodicity.enuPeriodDaily, .nCompression = 1, .dblStartingBalance = 10000, .nLeverage = 1}, Nothing)
        oIni.Dispose()

        GetType(ctlChart).Assembly.GetType("MelveNo.modMain").GetField("goSecurity", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, New CSecurity)
        Dim oSimulation As New CPortfolioSimulation
        Dim aoChart() As IOTGraph = Enumerable.Range(0, oSimulation.NumSimulationMethods() + 1).Select(Function(n) BarsChart()).ToArray
        oSimulation.Initialize(sPortfolio, sProfile, New String() {}, New String() {}, New String() {}, New tSymbol() {}, New CPeriod() {New CPeriod(enuPeriodicity.enuPeriodDaily, 1)}, Nothing,
                               CType(New BackTest2015(GetType(IOTSignalWatch)).GetTransparentProxy(), IOTSignalWatch), aoChart, Nothing, Nothing, IntPtr.Zero, 0, 0, 800, 600, False)
        Dim oForm As Object = GetType(CPortfolioSimulation).GetProperty("GetForm", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oSimulation)
        For n As Integer = 1 To 2
            Assert.True(CBool(oForm.GetType.GetMethod("RunAnalysis", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oForm, New Object() {True, False})))
        Next
        oSimulation.Hide()

        Dim oEquity As New CEquity(oDB)
        oIni = New CIni(sPortfolio, "Ini")
        oEquity.LoadEquityParameters(oIni, "EquityParameters", Nothing)
        oIni.Dispose()
        Dim aoPlots() As CEquityRunDetails = Nothing, aoStats() As CEquityStatistics = Nothing
        oEquity.LoadEquityResults(oDB, oEquity.SimulationMethods, aoPlots, aoStats)
        Assert.Equal(2, aoStats(oEquity.SimulationMethods.FindIndex(Function(o) TypeOf o Is KeepTradeSize)).nNumberOfTrades)
    End Sub

    ' Run Analysis in the simulation window of a new profile, whose portfolio sets no period yet (the charts have no data
    ' for period 0): the error is logged and the run answers False, as the To Do list's run does, instead of ending the program.
    <Fact>
    Public Sub RunWithNoPeriodIsLogged()
        Dim sProfile As String = "PS" & Guid.NewGuid.ToString("N")
        Call New CUtility().InitializeResults(sProfile)
        GetType(ctlChart).Assembly.GetType("MelveNo.modMain").GetField("goSecurity", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, New CSecurity)
        Dim oSimulation As New CPortfolioSimulation
        Dim aoChart() As IOTGraph = Enumerable.Range(0, oSimulation.NumSimulationMethods() + 1).Select(Function(n) BarsChart()).ToArray
        oSimulation.Initialize(IO.Path.Combine(IO.Path.GetTempPath(), sProfile & ".otp"), sProfile, New String() {}, New String() {}, New String() {}, New tSymbol() {}, New CPeriod() {New CPeriod(enuPeriodicity.enuPeriodDaily, 1)}, Nothing,
                               CType(New BackTest2015(GetType(IOTSignalWatch)).GetTransparentProxy(), IOTSignalWatch), aoChart, Nothing, Nothing, IntPtr.Zero, 0, 0, 800, 600, False)
        Dim oForm As Object = GetType(CPortfolioSimulation).GetProperty("GetForm", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oSimulation)
        ' On its summary tab the window hands out (for the user's chart view) the chart template of its last chart, the
        ' one for all trades.
        Assert.Same(CType(aoChart(aoChart.Length - 1), INSChart).Template, oSimulation.GetActiveChartTemplate())
        modOTError.ResetError()
        Assert.False(CBool(oForm.GetType.GetMethod("RunAnalysis", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oForm, New Object() {True, False})))
        Assert.True(modOTError.ErrorOccurred())
        oSimulation.Hide()
    End Sub

End Class
