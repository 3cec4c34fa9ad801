Imports System.IO
Imports DrasaDex
Imports OTGeneticAlgorithmSolver2016
Imports Xunit

' The GA strategy block's solver run as its training window runs it: a population evolved against
' the profits of samples made here, and the rules it keeps read back from its knowledge base.
Public Class GeneticAlgorithmTests

    Public Sub New()
        modOTError.InitError(Path.GetTempPath(), "OTVotingEngine2016.Tests.log")
    End Sub

    <Fact>
    Public Sub GeneticAlgorithm_EvolvesToTheMostProfitableRule_AndSavesIt()
        Const nGenes As Integer = 5
        Dim anTarget() As Integer = {2, 0, 1, 2, 1}
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "ga-" & Guid.NewGuid().ToString("N") & ".kb")
        ' As the block's settings dialog makes it: name, gene count and knowledge-base file.
        Dim oGA As New CGeneticAlgorithm("GA1", nGenes, sPath)
        oGA.PopulationSize = 20 : oGA.NoOfRules = 10 : oGA.Discretization = 3
        oGA.ConstraintMinHits = 1 : oGA.ConstraintMinProfit = 9
        Dim abRequired(nGenes - 1) As Boolean
        For g As Integer = 0 To nGenes - 1 : oGA.SetGeneType(g, 2, nGenes, True) : Next

        ' One sample per gene combination (trinary genes: 243); its profit is the number of genes
        ' it shares with the target, 10 on the target itself.
        Dim nRecs As Integer = 243
        Dim afData(nGenes - 1, nRecs - 1) As Single, afProfit(nRecs - 1) As Single, afZero(nRecs - 1) As Single
        Dim anBars(nRecs - 1) As Integer, adDates(nRecs - 1) As Date
        For r As Integer = 0 To nRecs - 1
            Dim nSame As Integer = 0, n As Integer = r
            For g As Integer = 0 To nGenes - 1
                afData(g, r) = n Mod 3 : n \= 3
                If afData(g, r) = anTarget(g) Then nSame += 1
            Next
            afProfit(r) = If(nSame = nGenes, 10, nSame)
            adDates(r) = #1/1/2015#.AddDays(r)
        Next
        Assert.True(oGA.RescaleDataSet(nGenes, nRecs, afData, True))
        oGA.CreateRulesTable(True, nGenes)

        oGA.InitializePopulation(True, nGenes, True, abRequired)
        Dim fBest As Single, nRules As Integer
        For nIteration As Integer = 1 To 300
            oGA.Evolve(True, nGenes, abRequired)
            oGA.CalculateFitness(afData, afProfit, afZero, anBars, afZero, afZero, afZero, afZero, adDates, nRecs, nGenes)
            oGA.OrderByFitness(nRules, True, Date.MinValue, Date.MinValue, nGenes, fBest, abRequired)
            If nRules > 0 Then Exit For
        Next
        Assert.Equal(10.0F, fBest)

        ' Only the target passes the profit constraint; it is the one rule saved.
        Dim atRules(0) As CChromosome
        atRules(0) = New CChromosome
        ReDim atRules(0).Genes(nGenes - 1)
        Assert.True(oGA.LoadRules(True, sPath, nGenes, abRequired, Date.MinValue, atRules))
        Assert.Single(atRules)
        Assert.Equal(anTarget, atRules(0).Genes)
        Assert.Equal(10.0F, atRules(0).Profit)
    End Sub

    <Fact>
    Public Sub OrderByFitness_KeepsTheRuleBelowADuplicate()
        Const nGenes As Integer = 2
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "ga-" & Guid.NewGuid().ToString("N") & ".kb")
        Dim oGA As New CGeneticAlgorithm("GA2", nGenes, sPath)
        oGA.PopulationSize = 2 : oGA.NoOfRules = 2
        Dim abRequired(nGenes - 1) As Boolean
        For g As Integer = 0 To nGenes - 1 : oGA.SetGeneType(g, 1, nGenes, True) : Next
        oGA.InitializePopulation(True, nGenes, True, abRequired)

        ' A scored population: the best rule twice, a second good rule, and a weak one.
        Dim fnRule = Function(anGenes() As Integer, fProfit As Single) New CChromosome With {
            .Genes = anGenes, .Fitness = fProfit, .Profit = fProfit, .Hits = 20, .HitRate = 60}
        Dim atPopulation() As CChromosome = {fnRule({1, 0}, 5), fnRule({1, 0}, 5), fnRule({0, 1}, 3), fnRule({1, 1}, 1)}
        GetType(CGeneticAlgorithm).GetField("matPopulation", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(oGA, atPopulation)

        ' Both good rules pass the default constraints and are kept.
        Dim fBest As Single, nRules As Integer
        oGA.OrderByFitness(nRules, True, Date.MinValue, Date.MinValue, nGenes, fBest, abRequired)
        Assert.Equal(2, nRules)
    End Sub

    <Fact>
    Public Sub SaveDataToTable_ReportsAnInsertThatFails()
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "ga-" & Guid.NewGuid().ToString("N") & ".kb")
        Dim oGA As New CGeneticAlgorithm("GA3", 1, sPath)
        ' Two samples of one gene sent after DeleteSamples, with no samples table made again: every
        ' INSERT fails. (Under Mono only a save without the table avoids GetDataSetSize's OleDb.)
        oGA.DeleteSamples()
        Dim afData(1, 1) As Single, abFilter(1) As Boolean, asInfo(3, 1) As String, afLong(6, 1) As Single, afShort(6, 1) As Single, anTypes(1) As Integer
        For r As Integer = 0 To 1 : asInfo(0, r) = "ABC" : asInfo(1, r) = "01/05/2015" : asInfo(2, r) = "01/06/2015" : asInfo(3, r) = "01/06/2015" : Next
        Assert.ThrowsAny(Of Exception)(Sub() oGA.SaveDataToTable(afData, abFilter, abFilter, asInfo, afLong, afShort, anTypes))
    End Sub

    <Fact>
    Public Sub GetTrainedDates_StaticRunLogsNoError()
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "ga-" & Guid.NewGuid().ToString("N") & ".kb")
        Dim oGA As New CGeneticAlgorithm("GA4", 1, sPath)
        ' A static run's long knowledge base: its grid and one iteration's info row, which has no date.
        Dim dtInfo As New DataTable
        dtInfo.Columns.Add("Iteration", GetType(Integer)) : dtInfo.Columns.Add("AvgFitness", GetType(Double)) : dtInfo.Columns.Add("RulesFound", GetType(Integer))
        dtInfo.Rows.Add(1, 5.0, 3)
        oGA.CreateGridTable(True)
        oGA.CopyKBs(Nothing, Nothing, dtInfo, Nothing, Nothing, Nothing, 1, 1)
        Dim adDates() As Date = Nothing
        Assert.False(oGA.GetTrainedDates("GA4", adDates))
        Assert.False(modOTError.ErrorOccurred())
    End Sub

End Class
