Imports DrasaDex
Imports OTStrategyWizard2016
Imports OTVotingEngine2016
Imports Xunit

<Collection("The program's globals")>
Public Class MakerTests

    Private ReadOnly msBase As String = "SM" & Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly msOther As String = msBase & "O"
    Private ReadOnly moMgr As New CStrategyManager
    Private ReadOnly moExperiment As New CMakerExperiment

    ' Two strategies with the same two kinds of block (Trend, Osc), parameters 1/2 and 10/20; an experiment file of its
    ' own, its block sets pairing each base block with the other strategy's block of that kind.
    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTStrategyWizard2016.Tests.log")
        IO.Directory.CreateDirectory(OTUtility2016.modAppUtils.AppPath() & CMakerExperiment.SMDIR & "\Strategies")
        OTUtility2016.modUtilityMain.goGlobals = New OTUtility2016.CGlobals With {.goIni = New OTUtility2016.CIni(IO.Path.GetTempFileName(), "Ini")}
        moMgr.AddStrategy(MakeStrategy(msBase, "A", 1, "B", 2))
        moMgr.AddStrategy(MakeStrategy(msOther, "A2", 10, "B2", 20))
        moExperiment.SetPath(OTUtility2016.modAppUtils.AppPath() & CMakerExperiment.SMDIR & "\" & msBase & ".otd")
        moExperiment.LoadExperiment()
        moExperiment.Strategy = msBase
        moExperiment.AddBlock(msBase, "A", msOther, "A2", "A")
        moExperiment.AddBlock(msBase, "B", msOther, "B2", "B")
    End Sub

    Private Shared Function MakeStrategy(ByVal sName As String, ByVal sTrendID As String, ByVal fTrend As Single, ByVal sOscID As String, ByVal fOsc As Single) As CStrategyMain
        Dim oStrategy As New CStrategyMain With {.Name = sName}
        Dim oTrend As New CSystemBlock With {.Name = "Trend", .UniqueID = sTrendID}
        Dim oOsc As New CSystemBlock With {.Name = "Osc", .UniqueID = sOscID}
        oTrend.Parameters.Add(fTrend)
        oOsc.Parameters.Add(fOsc)
        oStrategy.GetVotingTree().AddChild(New CVotingTree(oTrend))
        oStrategy.GetVotingTree().AddChild(New CVotingTree(oOsc))
        Return oStrategy
    End Function

    Private Function Blocks() As CBlock()
        Return Enumerable.Range(0, moExperiment.Count).Select(Function(i) moExperiment(i)).ToArray
    End Function

    ' The Trend and Osc parameters of a strategy, as the manager's parameter list gives them.
    Private Shared Function Values(ByVal oMgr As CStrategyManager, ByVal sStrategy As String) As String
        Dim colList As New SortedList
        oMgr.GetParameterList(colList)
        Dim colBlocks As SortedList = CType(colList(sStrategy), SortedList)
        Return CType(colBlocks("Trend"), SortedList)("#1") & "/" & CType(colBlocks("Osc"), SortedList)("#1")
    End Function

    ' The exhaustive search puts every combination of the block sets' entries in the base strategy's places.
    <Fact>
    Public Sub ExhaustiveSearchBuildsEveryBlockCombination()
        Dim aoBlocks() As CBlock = Blocks()
        Dim oSearch As New CMakerOptimizerExhaustive
        Dim colSeen As New List(Of String)
        Assert.Equal({2, 2}, aoBlocks.Select(Function(b) b.NumSteps).ToArray)
        oSearch.Initialize(msBase, aoBlocks, moMgr)
        Do
            colSeen.Add(Values(moMgr, msBase))
        Loop While oSearch.SelectNewBlocks(msBase, aoBlocks, moMgr, colSeen.Count, 4) AndAlso colSeen.Count < 10
        Assert.Equal({"1/2", "10/2", "1/20", "10/20"}, colSeen.ToArray)
    End Sub

    ' A result row becomes a new strategy: the Maker's copy of the base strategy with the row's blocks, saved under a free name.
    <Fact>
    Public Sub CreateStrategySavesTheRowsBlocks()
        moMgr.GetStrategy(msBase).SaveSettings(OTUtility2016.modAppUtils.AppPath() & CMakerExperiment.SMDIR & "\Strategies\" & msBase & ".ots", False)
        moExperiment.InitializeDataTables()
        Dim oRow As DataRow = moExperiment.mdtStatistics.NewRow
        oRow("Strategy 0") = msBase : oRow("Block 0") = "A"
        oRow("Strategy 1") = msOther : oRow("Block 1") = "B2"
        moExperiment.mdtStatistics.Rows.Add(oRow)
        moExperiment.CreateStrategy(moMgr, moExperiment.mdtStatistics.DefaultView(0))

        Dim oCheck As New CStrategyManager
        oCheck.AddStrategy(IO.Path.Combine(CStrategyManager.StrategyFolder, msBase & " 2.ots"))
        Assert.Equal("1/20", Values(oCheck, msBase & " 2"))
        Assert.Equal("1/2", Values(moMgr, msBase))
    End Sub

    ' The walk-forward engine (its automation object, missing here): the user stops the Maker during its analysis run.
    Private Class WalkForward
        Inherits Runtime.Remoting.Proxies.RealProxy
        Private ReadOnly moExperiment As CMakerExperiment
        Public Sub New(ByVal oExperiment As CMakerExperiment)
            MyBase.New(GetType(IOTWalkForward))
            moExperiment = oExperiment
        End Sub
        Public Overrides Function Invoke(ByVal oMsg As Runtime.Remoting.Messaging.IMessage) As Runtime.Remoting.Messaging.IMessage
            Dim oCall As Runtime.Remoting.Messaging.IMethodCallMessage = CType(oMsg, Runtime.Remoting.Messaging.IMethodCallMessage)
            Dim oRet As Object = Nothing
            If oCall.MethodName = "get_ProfileDBPath" Then oRet = IO.Path.GetTempFileName()
            If oCall.MethodName = "RunToDo" Then moExperiment.Stopped = True
            Return New Runtime.Remoting.Messaging.ReturnMessage(oRet, oCall.Args, oCall.ArgCount, oCall.LogicalCallContext, oCall)
        End Function
    End Class

    ' A run stopped by the user: the strategy it searched is the user's own again, on file and in the manager, not the
    ' Maker's base strategy (here the user's with the Osc parameter 5) that stood in for it during the run.
    <Fact>
    Public Sub StoppedRunGivesTheUsersStrategyBack()
        Dim oVote As OTUtility2016.IStrategyManager = OTUtility2016.modUtilityMain.goVote
        MakeStrategy(msBase, "A", 1, "B", 5).SaveSettings(OTUtility2016.modAppUtils.AppPath() & CMakerExperiment.SMDIR & "\Strategies\" & msBase & ".ots", False)
        DrasaDex.modMain.goProcess = New OTUtility2016.CBusy
        OTUtility2016.modUtilityMain.goVote = moMgr
        GetType(CMakerExperiment).GetMethod("Execute", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(moExperiment, New Object() {moMgr, New WalkForward(moExperiment).GetTransparentProxy(), Nothing, "P", New TypeAnalyzeSettings, enuTradeTypes.enuBoth})
        OTUtility2016.modUtilityMain.goVote = oVote

        Dim oCheck As New CStrategyManager
        oCheck.AddStrategy(IO.Path.Combine(CStrategyManager.StrategyFolder, msBase & ".ots"))
        Assert.Equal("1/2", Values(oCheck, msBase))
        Assert.Equal("1/2", Values(moMgr, msBase))
    End Sub

    ' The licence check refuses, so the results table of the Maker has no Profit Factor columns.
    <Fact>
    Public Sub ProfitFactorStaysBehindTheLicence()
        moExperiment.InitializeDataTables()
        Assert.True(moExperiment.mdtStatistics.Columns.Contains("Block 1"))
        Assert.DoesNotContain(moExperiment.mdtStatistics.Columns.Cast(Of DataColumn), Function(c) c.ColumnName.Contains("Profit Factor"))
    End Sub

    ' Without the licence the search functions stop before Profit Factor, the Maker's default: the settings open on the first one.
    <Fact>
    Public Sub FastSearchSettingsOpenWhenTheStoredFunctionIsNotOffered()
        Dim oCtl As New ctlFastSearchSettings
        Dim tSettings As New ctlFastSearchSettings.TypeFastSearchSettings With {.nFitness = CStatistics.enuFitnessType.enuProfitFactor, .nDeviationFunction = CStatistics.enuFitnessType.enuProfitFactor}
        GetType(ctlFastSearchSettings).GetMethod("Initialize", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oCtl, New Object() {"Strategy Maker", tSettings})
        Assert.Equal(0, CType(oCtl.Controls.Find("cmbFunction", True)(0), ComboBox).SelectedIndex)
    End Sub

End Class
