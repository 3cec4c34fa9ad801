Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Imports Xunit

' The analysis run in the running program (part of the start's tests): a data file's symbol put on a new profile's
' focus list as File > Import Data File does, a strategy voting with the Turtle plug-in's dual SMA (2/4), and
' the To Do list's analysis (RunTestsAndSignals) running the symbol's analysis (goAnalyzeServer's CAnalyze) over the file's bars
' and writing its signal into the focus lists.
Partial Public Class StartTests

    ' bBest False: right after the strategy is ticked, the new profile has no best strategy
    <Theory, InlineData(True), InlineData(False)>
    Public Sub G_AnalysisRunGivesTheFocusListSymbolItsStrategysSignals(ByVal bBest As Boolean)
        Dim sName As String = "A" & Guid.NewGuid.ToString("N").Substring(0, 8)
        modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, sName, enuProcessRequire.None)
        Assert.True(WaitFor(Function() modUtilityMain.goProfile IsNot Nothing AndAlso modUtilityMain.goProfile.Name = sName))
        Dim oStrategy As CStrategyMain = DualSMAOnFocusList("AZX", "Dual SMA " & sName)
        If bBest Then modUtilityMain.goVote.BestStrategy = oStrategy.Name
        ' View > To Do List's Run with "Analyze the focus list" ticked
        DrasaDex.modMain.goOTWalkForward.RunToDo(False, False, False, False, False, False, True, False, False, False, False, False, True)

        Dim atFL() As tSymbol = Nothing
        modUtilityMain.goProfile.GetProfileListSymbols("", atFL)
        Dim oAnalyze As OTProcess2016.CAnalyze = OTProcess2016.modMain.goAnalyzeServer.GetReference("AZX", atFL(0).sCountry, atFL(0).sExchange, CType(atFL(0).nSymbolType, enuSymbolType), Nothing)
        Dim anSignal() As Integer = Nothing, anIndex() As Integer = Nothing
        Assert.Equal(1, oAnalyze.SignalsPC(oStrategy.Name, enuPeriodicity.enuPeriodDaily, 1).VotedSignals(enuPeriodicity.enuPeriodDaily, 1, anSignal, anIndex))
        Assert.Equal(CInt(enuSignals.enuSignalsLong), anSignal(0))
        Assert.Equal(7, anIndex(0))
        ' the signal written into the focus list's row and the strategy's focus list of the daily period
        For Each sTable As String In If(bBest, {"FocusList", "FocusList_" & oStrategy.Name & "_2_1"}, {"FocusList_" & oStrategy.Name & "_2_1"})
            Dim rs As dao.Recordset = modUtilityMain.goGlobals.gdbProfile.OpenRecordset("SELECT [Sig] FROM [" & sTable & "] WHERE [Symbol] = 'AZX'")
            Assert.Equal(CInt(enuSignal.OTLong), CInt(rs.Fields("Sig").Value))
        Next
    End Sub

    ' A data file's symbol put on the open profile's focus list and a strategy voting with the Turtle plug-in's dual SMA
    ' (2/4) over it: falling closes, then rising, the fast average crosses above the slow one on bar 7
    Friend Shared Function DualSMAOnFocusList(ByVal sSymbol As String, ByVal sStrategy As String) As CStrategyMain
        Dim asLines As New List(Of String) From {"Date,Open,High,Low,Close,Volume,OpenInt"}
        Dim afClose() As Single = {10, 9, 8, 7, 6, 5, 6, 7, 8, 9, 10, 11}
        For i As Integer = 0 To afClose.Length - 1
            asLines.Add(String.Format("{0:MM/dd/yyyy},{1},{1},{1},{1},1000,0", #1/5/2015#.AddDays(i), afClose(i)))
        Next
        IO.File.WriteAllLines(IO.Path.Combine(modAppUtils.AppPath(), sSymbol & ".csv"), asLines)
        Assert.True(modUtilityMain.goOTProcessCallback.frmFocusListSymbolExists(sSymbol, True, ""))

        Dim oBlock As New CSystemBlock With {.Name = "Dual SMA", .UniqueID = "A", .ProgId = "OTTurtle2016.CTurtleDualSMA"}
        oBlock.Parameters.AddRange({2, 4})
        Dim oStrategy As New CStrategyMain With {.Name = sStrategy, .Threshold = 1}
        oStrategy.GetVotingTree().AddChild(New CVotingTree(oBlock))
        CType(modUtilityMain.goVote, CStrategyManager).AddStrategy(oStrategy)
        Return oStrategy
    End Function

End Class
