Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' A system that goes long on bar 3 and short on bar 8 (the strategies below vote with it).
Public Class LongThreeShortEight
    Inherits CSystemBase
    Public Overrides Sub CreatePlot(oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotBase)
    End Sub
    ''' <summary>
    ''' Adds a long signal at record 3 and a short at record 8 whatever range is asked for, so any
    ''' run over more than eight bars ends on the short.
    ''' </summary>
    Public Overrides Sub CreateSignals(nStartRec As Integer, nEndRec As Integer, oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase)
        oSignals.AddSignal(enuSignals.enuSignalsLong, 3)
        oSignals.AddSignal(enuSignals.enuSignalsShort, 8)
    End Sub
    ''' <summary>
    ''' No warm-up bars are asked for, so signals may fall from the first bar on.
    ''' </summary>
    Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer
        Return 0
    End Function
End Class

Public Class FinderTests


    ''' <summary>
    ''' Runs once before the class's first test, so errors raised by the code under test go to a log
    ''' in the temp folder.
    ''' </summary>
    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
    End Sub

    ''' <summary>
    ''' Builds nBars daily bars from 5 Jan 2015, passing the one array for every price argument, so
    ''' each bar's values are 10 + i. For example, Bars(12) gives 10 to 21, dated 5 to 16 Jan.
    ''' </summary>
    Friend Shared Function Bars(ByVal nBars As Integer) As CNSDPBase
        Dim ad(nBars - 1) As Date, af(nBars - 1) As Single
        For i As Integer = 0 To nBars - 1 : ad(i) = #1/5/2015#.AddDays(i) : af(i) = 10 + i : Next
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(nBars, af, af, af, af, af, ad, Nothing)
        Return oDP
    End Function

    Friend Shared Function Strategy(ByVal sName As String) As OTVotingEngine2016.CStrategyMain
        ' Threshold 1 lets the single system's vote decide the strategy's signal.
        Dim oStrategy As New OTVotingEngine2016.CStrategyMain With {.Name = sName, .Threshold = 1}
        ' The block's ProgId is LongThreeShortEight's full type name, and the strategy's tree
        ' holds only this one block.
        oStrategy.GetVotingTree().AddChild(New OTVotingEngine2016.CVotingTree(New OTVotingEngine2016.CSystemBlock With {.Name = "L3S8", .UniqueID = "A", .ProgId = GetType(LongThreeShortEight).FullName}))
        Return oStrategy
    End Function

    ' The tree beside a chart lists the profile's strategy with the signals it votes over the chart's bars; the
    ' vote line holds the best strategy's (its last signal short).
    <Fact>
    Public Sub SIDListsTheStrategiesSignalsOverTheChartsBars()
        ' A fresh temp folder per run keeps this strategy apart from the program's Strategies
        ' folder. It is cleared again at the end.
        OTVotingEngine2016.CStrategyManager.StrategyFolder = IO.Path.Combine(IO.Path.GetTempPath(), "sid-" & Guid.NewGuid.ToString("N"))
        Dim oVote As New OTVotingEngine2016.CStrategyManager
        oVote.AddStrategy(Strategy("Swing")) : oVote.BestStrategy = "Swing"
        ' The program's global manager is kept so it can be put back after the test. The swap lets
        ' the control read the test's manager through the global.
        Dim oProgramVote As OTUtility2016.IStrategyManager = OTUtility2016.modUtilityMain.goVote
        OTUtility2016.modUtilityMain.goVote = oVote
        Using frm As New Form With {.Width = 400, .Height = 300}
            frm.Show()
            Dim oSID As New ctlSID
            oSID.Initialize(frm.Handle, Nothing) : oSID.AddSIDToGraph() : oSID.Dock = DockStyle.Fill
            ' Twelve bars with 11 as the last index cover both signals (3 and 8). The current
            ' signal is then the short, which reads back as -2.
            oSID.ListStrategies(Bars(12), 11)
            Assert.Equal(1, oSID.ItemCount)
            Assert.Equal("Swing", CType(oSID.Controls(0), TreeView).Nodes(0).Text)
            Assert.Equal(-2, oSID.CurrentMaskSignal())
        End Using
        OTUtility2016.modUtilityMain.goVote = oProgramVote
        OTVotingEngine2016.CStrategyManager.StrategyFolder = ""
    End Sub


End Class

' The finder runs in the started program, after its profile is opened (the start's tests run by name).
Partial Public Class StartTests

    ' The program's signal watch (its automation object, missing here): the finder's profile opens, the back test is 2015.
    Private Class SignalWatch
        Inherits Runtime.Remoting.Proxies.RealProxy
        Public Sub New(ByVal oType As Type)
            MyBase.New(oType)
        End Sub
        ''' <summary>
        ''' Answers every call made on the proxied interface. OpenProfile returns True,
        ''' MainWindowDetails hands back a nested proxy for IWindowInfo, and GetAnalyzeSettings
        ''' fills its third argument with a 2015 back test. Other calls get a default value for a
        ''' value-type return and Nothing otherwise.
        ''' </summary>
        Public Overrides Function Invoke(ByVal oMsg As Runtime.Remoting.Messaging.IMessage) As Runtime.Remoting.Messaging.IMessage
            Dim oCall As Runtime.Remoting.Messaging.IMethodCallMessage = CType(oMsg, Runtime.Remoting.Messaging.IMethodCallMessage)
            Dim aoArgs() As Object = oCall.Args, oRet As Object = Nothing, oType As Type = CType(oCall.MethodBase, MethodInfo).ReturnType
            If oCall.MethodName = "OpenProfile" Then oRet = True
            If oCall.MethodName = "MainWindowDetails" Then aoArgs(0) = New SignalWatch(GetType(IWindowInfo)).GetTransparentProxy()
            If oCall.MethodName = "GetAnalyzeSettings" Then aoArgs(2) = New TypeAnalyzeSettings With {.dBTFixedStartDate = #1/1/2015#, .dBTFixedEndDate = #12/31/2015#}
            ' Void is a value type too, so it is excluded here rather than instanced.
            If oRet Is Nothing AndAlso oType.IsValueType AndAlso oType IsNot GetType(Void) Then oRet = Activator.CreateInstance(oType)
            ' The argument array goes back in the message, so the values written into it reach the
            ' caller's ByRef parameters.
            Return New Runtime.Remoting.Messaging.ReturnMessage(oRet, aoArgs, aoArgs.Length, oCall.LogicalCallContext, oCall)
        End Function
    End Class

    ' (after the start's profile test) The hot strategy finder over the open profile's strategy, run (its Run Analysis button) on a chart of daily bars made
    ' here: the 2015 back test's trade days fall into its five bins, the newest ending on the back test's last day.
    <Fact>
    Public Sub G_HotStrategyFinderRunBinsTheBackTestsDays()
        ' The program's own Strategies folder is used, so the strategy saved here is the one
        ' LoadStrategies finds.
        OTVotingEngine2016.CStrategyManager.StrategyFolder = IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "Strategies")
        Call New OTVotingEngine2016.CStrategyManager().AddStrategy(FinderTests.Strategy("Swing"))
        ' The profile's settings name Swing as its strategy and the back test as the finder's test
        ' period, before the strategies are reloaded.
        OTUtility2016.modUtilityMain.goProfileIni.SaveData("Strategies", "Swing", True)
        OTUtility2016.modUtilityMain.goProfileIni.SaveData("Strategy Finder Settings", "Test Period", CInt(enuSimulationPeriod.enuBackTest))
        OTUtility2016.modUtilityMain.goVote.LoadStrategies(OTUtility2016.modUtilityMain.goProfile.ProfileDatabase)
        Dim sName As String = OTUtility2016.modUtilityMain.goProfile.Name

        Dim oBars As New OTVotingEngine2016.CDP
        oBars.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1), OTUtility2016.modUtilityMain.goTradePeriodMgr.DefaultTP(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing)
        Dim oCtl As New ctlChart
        oCtl.Chart.SetData(oBars)
        Dim oChart As IOTGraph = oCtl.Chart, anSettings() As Byte = Nothing, hWnd As IntPtr
        Dim oFinder As New CHotStrategyFinder
        ' hWnd comes back through its ByRef parameter, and anSettings starts as Nothing.
        Assert.True(oFinder.Initialize(OTUtility2016.modAppUtils.AppPath() & "\PROFILES", sName, CType(New SignalWatch(GetType(IOTSignalWatch)).GetTransparentProxy(), IOTSignalWatch), New OTUtility2016.CUtility, oChart, anSettings, CType(OTUtility2016.modUtilityMain.goOTProcessCallback, INSGenericCallback), moMain.Handle, 0, 0, 800, 500, hWnd))
        ' The finder's form and its Run Analysis button are private, so they are reached by
        ' reflection. PerformClick runs the analysis before the next line reads its results.
        Dim oForm As Form = CType(GetType(CHotStrategyFinder).GetProperty("moStrategyFinderUI", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oFinder), Form)
        CType(oForm.GetType().GetProperty("cmdRunAnalysis", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm), Button).PerformClick()

        Dim tRun As TypeHotStrategyFinderRunResults = CType(oForm.GetType().GetField("mtRunResults", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm), TypeHotStrategyFinderRunResults)
        Assert.Equal("Swing", tRun.atResults(0).sStrategy)
        Assert.Equal(5, tRun.atBins.Length)
        ' Bin 0 is the newest, ending on the back test's last day.
        Assert.Equal(#12/31/2015#, tRun.atBins(0).dDateEnd)
        ' Begin dates fall going up the bins, so bin 4 is the oldest yet still starts inside 2015.
        Assert.True(tRun.atBins(4).dDateBegin > #1/1/2015# AndAlso tRun.atBins(4).dDateBegin < tRun.atBins(3).dDateBegin)
        oFinder.Hide()
    End Sub

End Class
