Imports DrasaDex
Imports OTStrategyWizard2016
Imports Xunit

<Collection("The program's globals")>
Public Class WizardTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTStrategyWizard2016.Tests.log")
    End Sub

    ' A custom value list that is not the last parameter carries over to the next one like a range does.
    <Fact>
    Public Sub ExhaustiveSearchVisitsEveryCombination()
        Dim aoParam() As CParam = {
            New CParam With {.asParam = {"Trend", "MA", "Period"}, .nMethod = enuOptimizationMethod.enuCustom, .sCustomValues = "5,7,9", .fMin = 0, .fMax = 2, .fIncrement = 1},
            New CParam With {.asParam = {"Trend", "MA", "Weight"}, .nMethod = enuOptimizationMethod.enuLinear, .fMin = 1, .fMax = 2, .fIncrement = 1}}
        Dim oMgr As New OTVotingEngine2016.CStrategyManager
        Dim oSearch As New COptimizerExhaustive
        Dim colSeen As New List(Of String)
        oSearch.Initialize(aoParam, oMgr)
        Do
            colSeen.Add(aoParam(0).fValue & "/" & aoParam(1).fValue)
        Loop While oSearch.SelectNewParameters(aoParam, oMgr, colSeen.Count, 6) AndAlso colSeen.Count < 20
        Assert.Equal({"5/1", "7/1", "9/1", "5/2", "7/2", "9/2"}, colSeen.ToArray)
    End Sub

    ' A paused search resumes on the saved step: for a custom list that is the list's entry, not its position.
    <Fact>
    Public Sub ExhaustiveSearchResumesOnTheSavedListEntry()
        Dim aoParam() As CParam = {New CParam With {.nMethod = enuOptimizationMethod.enuCustom, .sCustomValues = "5,7,9", .fMin = 0, .fMax = 2, .fIncrement = 1, .nMultiplier = 1}}
        Dim oIni As New OTUtility2016.CIni(IO.Path.GetTempFileName(), "Ini")
        Dim oSearch As New COptimizerExhaustive
        oSearch.SaveSettings(oIni, aoParam, 1)
        aoParam(0).nMultiplier = 0
        oSearch.LoadSettings(oIni, aoParam, 1)
        Assert.Equal(7.0F, aoParam(0).fValue)
    End Sub

    ' The licence check refuses, so the option to name the output file automatically is not offered.
    <Fact>
    Public Sub AutoNameOptionStaysBehindTheLicence()
        Using oForm As New Form
            Dim oCtl As New ctlOutputSettings
            oForm.Controls.Add(oCtl)
            oForm.Show()
            Dim oOption As Control = oCtl.Controls.Find("chkAutomatic", True)(0)
            Assert.True(oOption.Visible)
            oCtl.Initialize("Strategy Wizard", "Trend", "Test1", "out.txt", False, False)
            Assert.False(oOption.Visible)
        End Using
    End Sub
    ' A strategy of one system block (no system: its parameters go by number) saved in the program's Strategies folder.
    Private Shared Function SaveStrategy(ByVal sName As String) As OTVotingEngine2016.CStrategyManager
        Dim oStrategy As New OTVotingEngine2016.CStrategyMain With {.Name = sName}
        Dim oBlock As New OTVotingEngine2016.CSystemBlock With {.Name = "Block", .UniqueID = "B1"}
        oBlock.Parameters.AddRange({10, 3})
        oStrategy.GetVotingTree().AddChild(New OTVotingEngine2016.CVotingTree(oBlock))
        Dim oMgr As New OTVotingEngine2016.CStrategyManager
        oMgr.AddStrategy(oStrategy)
        Return oMgr
    End Function

    Private Shared Function ResultRow(ByVal ParamArray afValues() As Single) As DataRowView
        Dim dt As New DataTable
        For i As Integer = 0 To afValues.Length - 1
            dt.Columns.Add("Param " & i, GetType(Single))
        Next
        dt.Rows.Add(afValues.Cast(Of Object).ToArray)
        Return dt.DefaultView(0)
    End Function

    ' A result row becomes a new strategy: a copy of the tested one with the row's values, saved under a free name.
    <Fact>
    Public Sub CreateStrategySavesTheRowsValuesAsANewStrategy()
        Dim sName As String = "SW" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim oMgr As OTVotingEngine2016.CStrategyManager = SaveStrategy(sName)
        Dim oExperiment As New CExperiment With {.Strategy = sName}
        oExperiment.maoParameters = {New CParam With {.asParam = {sName, "Block", "#2"}}, New CParam With {.asParam = {sName, "Block", "Weight"}}}
        oExperiment.CreateStrategy(oMgr, ResultRow(7, 0.5))

        Dim oCopy As New OTVotingEngine2016.CStrategyMain
        oCopy.LoadSettings(IO.Path.Combine(OTVotingEngine2016.CStrategyManager.StrategyFolder, sName & " 2.ots"))
        Dim oBlock = CType(CType(oCopy.GetVotingTree.GetTreeCollection()("B1"), OTVotingEngine2016.CVotingTree).moBlock, OTVotingEngine2016.CSystemBlock)
        Assert.Equal(sName & " 2", oCopy.Name)
        Assert.Equal({10.0!, 7.0!}, oBlock.Parameters.ToArray)
        Assert.Equal(0.5!, oBlock.Weight)
        Assert.Equal(3.0!, CType(CType(oMgr.GetStrategy(sName).GetVotingTree.GetTreeCollection()("B1"), OTVotingEngine2016.CVotingTree).moBlock, OTVotingEngine2016.CSystemBlock).Parameters(1))
    End Sub

    ' With the timeframe swept, the profile copy for the row's timeframe stays behind the licence check.
    <Fact>
    Public Sub CreateStrategyLeavesTheProfileCopyBehindTheLicence()
        Dim sName As String = "SW" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim sProfiles As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PROFILES")
        IO.Directory.CreateDirectory(sProfiles)
        Dim nProfiles As Integer = IO.Directory.GetFiles(sProfiles).Length
        Dim oExperiment As New CExperiment With {.Strategy = sName}
        oExperiment.maoParameters = {New CParam With {.asParam = {sName, "Block", "#1"}}, New CParam With {.asParam = {"Timeframe"}, .bTimeframe = True}}
        oExperiment.maoPeriods = {New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodWeekly, 1)}
        oExperiment.CreateStrategy(SaveStrategy(sName), ResultRow(12, 0))
        Assert.True(IO.File.Exists(IO.Path.Combine(OTVotingEngine2016.CStrategyManager.StrategyFolder, sName & " 2.ots")))
        Assert.Equal(nProfiles, IO.Directory.GetFiles(sProfiles).Length)
    End Sub

    ' The results table offers the Profit Factor and Timeframe columns only behind the licence check.
    <Fact>
    Public Sub ProfitFactorColumnsStayBehindTheLicence()
        Dim oExperiment As New CExperiment
        oExperiment.maoParameters = {New CParam With {.asParam = {"S", "B", "#1"}}, New CParam With {.asParam = {"Timeframe"}, .bTimeframe = True}}
        oExperiment.InitializeDataTables()
        Assert.True(oExperiment.mdtStatistics.Columns.Contains("Param 1"))
        Assert.DoesNotContain(oExperiment.mdtStatistics.Columns.Cast(Of DataColumn), Function(c) c.ColumnName.Contains("Profit Factor") OrElse c.ColumnName = "Timeframe")
    End Sub

    ' A profile that keeps no PeriodSettings table has its data periods in the program's (goVote): a new experiment file takes them.
    <Fact>
    Public Sub NewExperimentTakesTheProfilesDataPeriods()
        Dim sName As String = "SW" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim sBase As String = IO.Path.Combine(IO.Path.GetTempPath(), sName)
        IO.Directory.CreateDirectory(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PROFILES"))
        OTUtility2016.modUtilityMain.goGlobals = New OTUtility2016.CGlobals With {.goIni = New OTUtility2016.CIni(sBase & ".ini", "INI")}
        OTUtility2016.modUtilityMain.goGlobals.goIni.SaveData("Strategy Wizard", "ResultsPath", sBase & ".otd")
        OTUtility2016.modUtilityMain.goProfile = New OTUtility2016.CProfile With {.Name = sName}
        Dim oVote As New OTVotingEngine2016.CStrategyManager
        oVote.AddPeriod(New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodWeekly, 1))
        OTUtility2016.modUtilityMain.goVote = oVote
        Dim oExperiment As New CExperiment With {.Optimizer = New COptimizerExhaustive}
        oExperiment.LoadExperiment()
        Assert.Equal(enuPeriodicity.enuPeriodWeekly, oExperiment.maoPeriods.Single.Periodicity)
    End Sub

    ' The CSV log's header names each swept parameter, separated by "; " as the rows' values are.
    <Fact>
    Public Sub LogHeaderSeparatesTheParameterNames()
        Dim sPath As String = IO.Path.GetTempFileName()
        CExperiment.LogStatisticsHeader(sPath, False, "Trend", False, {New CParam With {.asParam = {"Trend", "MA", "Period"}}, New CParam With {.asParam = {"Trend", "MA", "Weight"}}})
        Assert.EndsWith("Trend.MAPeriod; Trend.MAWeight", IO.File.ReadAllLines(sPath)(1))
    End Sub

End Class
