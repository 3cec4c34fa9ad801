Imports System.Windows.Forms
Imports DrasaDex
Imports Xunit

' The signals strip below a chart of the running program after an analysis. In the chart book tests' collection
' (after the tests that want no program's window open).
<Collection("Book.MenuTests")>
Public Class SidSignalsTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = MelveNo.modStart.StartProgram()
    End Sub

    Private Shared Sub Run(ByVal nCommand As enuCommandId, ByVal vParam As Object)
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(nCommand, vParam, enuProcessRequire.None)
        OTUtility2016.modUtilityMain.goOTProcessCallback.ProcessCommands(True, True)
        Application.DoEvents()
    End Sub

    ' A strategy made while a chart is open, then the To Do list's analysis: the chart's strip lists the strategy and
    ' shows its voted signals.
    <Fact>
    Public Sub AnalysisRunListsTheNewStrategysSignalsBelowTheOpenChart()
        Dim sName As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Run(enuCommandId.enuNewProfile, sName)
        Dim asLines As New List(Of String) From {"Date,Open,High,Low,Close,Volume,OpenInt"}
        For i As Integer = 0 To 39
            asLines.Add(String.Format("{0:MM/dd/yyyy},{1},{1},{1},{1},1000,0", #1/5/2015#.AddDays(i), 30 - Math.Abs(20 - i)))
        Next
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QZS.csv"), asLines)
        OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QZS', 'US', 'NYSE', 1)")
        Run(enuCommandId.enuFL_SetQuickChart, "QZS")
        Dim oBlock As New OTVotingEngine2016.CSystemBlock With {.Name = "Dual SMA", .UniqueID = "A", .ProgId = "OTTurtle2016.CTurtleDualSMA"}
        oBlock.Parameters.AddRange({2, 4})
        Dim oStrategy As New OTVotingEngine2016.CStrategyMain With {.Name = "Dual SMA " & sName, .Threshold = 1}
        oStrategy.GetVotingTree().AddChild(New OTVotingEngine2016.CVotingTree(oBlock))
        ' Written and loaded from its file, as the To Do list's New does
        Dim sPath As String = IO.Path.Combine(OTVotingEngine2016.CStrategyManager.StrategyFolder, oStrategy.Name & OTVotingEngine2016.CStrategyManager.STRATEGY_EXT)
        oStrategy.SaveSettings(sPath, False)
        CType(OTUtility2016.modUtilityMain.goVote, OTVotingEngine2016.CStrategyManager).AddStrategy(sPath)
        DrasaDex.modMain.goOTWalkForward.RunToDo(False, False, False, False, False, False, True, False, False, False, False, False, True)
        Dim oSID As MelveNo.ctlSID = StartTests.moMain.MdiChildren.OfType(Of MelveNo.frmChart).First(Function(f) f.Symbol = "QZS" AndAlso f.Visible).oSID
        Assert.Equal(1, oSID.ItemCount)
        ' The vote strip (the top 20 pixels) draws the short signal's red arrow.
        Using bmp As New Drawing.Bitmap(oSID.Width, 20)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oSID, {New PaintEventArgs(g, New Drawing.Rectangle(0, 0, oSID.Width, 20))})
            End Using
            Assert.Contains(Enumerable.Range(0, bmp.Width * 20).Select(Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width)), Function(c) c.R > 150 AndAlso c.G < 80 AndAlso c.B < 80)
        End Using
    End Sub

End Class
