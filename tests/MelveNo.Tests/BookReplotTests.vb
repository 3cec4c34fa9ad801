Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' A chart of the running program drawn again after an analysis (its indicator, the signals strip below it), and the chart book of a profile opened in Real mode
' (the Chart Book toolbar shown). In the chart book tests' collection (after the tests that want no program's window open).
<Collection("Book.MenuTests")>
Public Class BookReplotTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Function Chart(ByVal sSymbol As String) As frmChart
        Return StartTests.moMain.MdiChildren.OfType(Of frmChart).FirstOrDefault(Function(f) f.Symbol = sSymbol AndAlso f.Visible)
    End Function

    Private Shared Sub Run(ByVal nCommand As enuCommandId, ByVal vParam As Object)
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(nCommand, vParam, enuProcessRequire.None)
        OTUtility2016.modUtilityMain.goOTProcessCallback.ProcessCommands(True, True)
        Application.DoEvents()
    End Sub

    ' A new profile whose focus list holds sSymbol (40 daily bars rising then falling) with its chart open, and a
    ' strategy of one Dual SMA block (not yet handed to the strategy manager).
    Private Shared Function ChartAndStrategy(ByVal sPrefix As String, ByVal sSymbol As String) As OTVotingEngine2016.CStrategyMain
        Dim sName As String = sPrefix & Guid.NewGuid.ToString("N").Substring(0, 8)
        Run(enuCommandId.enuNewProfile, sName)
        Dim asLines As New List(Of String) From {"Date,Open,High,Low,Close,Volume,OpenInt"}
        For i As Integer = 0 To 39
            asLines.Add(String.Format("{0:MM/dd/yyyy},{1},{1},{1},{1},1000,0", #1/5/2015#.AddDays(i), 30 - Math.Abs(20 - i)))
        Next
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), sSymbol & ".csv"), asLines)
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('" & sSymbol & "', 'US', 'NYSE', 1)")
        Run(enuCommandId.enuFL_SetQuickChart, sSymbol)
        Dim oBlock As New OTVotingEngine2016.CSystemBlock With {.Name = "Dual SMA", .UniqueID = "A", .ProgId = "OTTurtle2016.CTurtleDualSMA"}
        oBlock.Parameters.AddRange({2, 4})
        Dim oStrategy As New OTVotingEngine2016.CStrategyMain With {.Name = "Dual SMA " & sName, .Threshold = 1}
        oStrategy.GetVotingTree().AddChild(New OTVotingEngine2016.CVotingTree(oBlock))
        Return oStrategy
    End Function

    ' The To Do list's analysis of the symbol of an open chart: the analyzer tells the chart, which draws its indicator
    ' (added from the chart menu) again, handing it the strategy's signals.
    <Fact>
    Public Sub AnalysisRunDrawsTheOpenChartsIndicatorAgain()
        Dim oStrategy As OTVotingEngine2016.CStrategyMain = ChartAndStrategy("R", "QZR")
        Chart("QZR").Chart.ChartMenuClick("mnuAddIndicator", "Simple Moving Average")
        CType(OTUtility2016.modUtilityMain.goVote, OTVotingEngine2016.CStrategyManager).AddStrategy(oStrategy)
        OTUtility2016.modUtilityMain.goVote.BestStrategy = oStrategy.Name
        DrasaDex.modMain.goOTWalkForward.RunToDo(False, False, False, False, False, False, True, False, False, False, False, False, True)
        Dim oPlot As IOTSystemPlotEx = Chart("QZR").Chart.Plots.Single(Function(p) p.Name = "Simple Moving Average")
        Assert.NotEmpty(CType(oPlot, CSystemPlotBase).Items)
    End Sub

    ' A strategy made while a chart is open, then the To Do list's analysis: the chart's strip lists the strategy and
    ' shows its voted signals.
    <Fact>
    Public Sub AnalysisRunListsTheNewStrategysSignalsBelowTheOpenChart()
        Dim oStrategy As OTVotingEngine2016.CStrategyMain = ChartAndStrategy("S", "QZS")
        ' Written and loaded from its file, as the To Do list's New does
        Dim sPath As String = IO.Path.Combine(OTVotingEngine2016.CStrategyManager.StrategyFolder, oStrategy.Name & OTVotingEngine2016.CStrategyManager.STRATEGY_EXT)
        oStrategy.SaveSettings(sPath, False)
        CType(OTUtility2016.modUtilityMain.goVote, OTVotingEngine2016.CStrategyManager).AddStrategy(sPath)
        DrasaDex.modMain.goOTWalkForward.RunToDo(False, False, False, False, False, False, True, False, False, False, False, False, True)
        Dim oSID As MelveNo.ctlSID = Chart("QZS").oSID
        Assert.Equal(1, oSID.ItemCount)
        ' The vote strip (the top 20 pixels) draws the short signal's red arrow.
        Using bmp As New Drawing.Bitmap(oSID.Width, 20)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oSID, {New PaintEventArgs(g, New Drawing.Rectangle(0, 0, oSID.Width, 20))})
            End Using
            Assert.Contains(Enumerable.Range(0, bmp.Width * 20).Select(Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width)), Function(c) c.R > 150 AndAlso c.G < 80 AndAlso c.B < 80)
        End Using
    End Sub

    ' A profile opened with the Chart Book toolbar shown (as in Real mode): its book is built (the toolbar's tabs emptied
    ' and filled again) without asking for a new tab's label, and its first page is selected.
    <Fact>
    Public Sub ProfileOpenedWithTheChartBookToolbarShownAsksNoLabelForANewTab()
        Dim sName As String = "L" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Run(enuCommandId.enuNewProfile, sName)
        OTToolbars2016.modMain.goToolBars.Activate("Chart Book", 400)
        Dim nAsked As Integer
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Text = "Label Tab").ToArray()
                                     nAsked += 1
                                     frm.DialogResult = DialogResult.Cancel
                                 Next
                             End Sub
        tmr.Start()
        Run(enuCommandId.enuOpenProfile, sName)
        tmr.Dispose()
        Assert.Equal(0, nAsked)
        Assert.Equal(1, CType(GetType(CBook).Assembly.GetType("MelveNo.modMain").GetField("goChartBook").GetValue(Nothing), CBook).CurrentTab)
    End Sub

End Class
