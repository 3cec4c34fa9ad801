Imports System.Windows.Forms
Imports MelveNo
Imports OTUtility2016.modUtilityMain
Imports Xunit

' The chart's signal strip (ctlSID) in the running program (on the program StartTests starts)
Public Class SignalStripTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ' The Chart Date toolbar's bar a step back draws the chart up to the bar before the last; the strip below it ends at
    ' that bar too, not at the latest, and is painted at once, not only when another window is dragged across it
    <Fact>
    Public Sub StripEndsAtTheBarTheChartDateToolbarSets()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSD"), bPainted As Boolean
        Assert.Equal(2, frm.oSID.RightTBO)
        OTToolbars2016.modMain.goToolBars.Activate("Chart Date", 400)
        Application.DoEvents()
        AddHandler frm.oSID.Paint, Sub() bPainted = True
        CType(Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = "frmTBChartDate").Controls.Find("hscDate", True)(0), HScrollBar).Value = 1
        Application.DoEvents()
        Assert.Equal(1, frm.Chart.EndRec)
        Assert.Equal(frm.Chart.DP.TBO(1), frm.oSID.RightTBO)
        Assert.True(bPainted)
    End Sub

    ' Weekly chosen in the Periodicity toolbar (added with Edit > Data Periods) draws the chart in weekly bars; the strip
    ' below it lists those bars too, not the daily ones
    <Fact>
    Public Sub StripFollowsThePeriodThePeriodicityToolbarSets()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSW")
        OTToolbars2016.modMain.goToolBars.Activate("Periodicity", 400)
        Dim cmb As ComboBox = Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = "frmTBPeriodicity").Controls.Find("ctlCmbPC1", True)(0).Controls.OfType(Of ComboBox).Single()
        EditMenuTests.Answering(New Dictionary(Of String, Action(Of Form)) From {{"Add Data Period", Sub(f)
                                                                                                       f.Controls.OfType(Of ComboBox).First().SelectedItem = DrasaDex.enuPeriodicity.enuPeriodWeekly
                                                                                                       CType(f.AcceptButton, Button).PerformClick()
                                                                                                   End Sub}},
                                Sub() OTUtility2016.modUtilityMain.goOTProcessCallback.ViewDataPeriod())
        cmb.SelectedIndex = 1
        Try
            Assert.Same(frm.Chart.DP, frm.oSID.DP)
            Assert.Equal(frm.Chart.DP.TBO(0), frm.oSID.RightTBO)
        Finally
            cmb.SelectedIndex = 0
        End Try
    End Sub

    ' With the tree's margin fitted to its captions, a profile of 26 strategies is listed at once, a row each, and a
    ' system goes under the last of them at once too
    <Fact>
    Public Sub StripFitsItsMarginToManyStrategiesAtOnce()
        Dim sFolder As String = OTVotingEngine2016.CStrategyManager.StrategyFolder, oVote As New OTVotingEngine2016.CStrategyManager
        OTVotingEngine2016.CStrategyManager.StrategyFolder = IO.Path.Combine(IO.Path.GetTempPath(), "sid-" & Guid.NewGuid.ToString("N"))
        For i As Integer = 1 To 26 : oVote.AddStrategy(FinderTests.Strategy("Swing" & i)) : Next
        Dim oProgramVote As OTUtility2016.IStrategyManager = goVote
        goVote = oVote
        Using frm As New Form With {.Width = 400, .Height = 300}
            frm.Show()
            Dim oSID As New ctlSID
            oSID.Initialize(frm.Handle, Nothing) : oSID.AddSIDToGraph() : oSID.Dock = DockStyle.Fill
            oSID.AutoAdjustMargin = True
            Dim oWatch As Stopwatch = Stopwatch.StartNew()
            oSID.ListStrategies(FinderTests.Bars(12), 11)
            oSID.AddSystem("L3S8", "L3S8", "Swing26", "A", 0, New Integer() {}, New Integer() {}, DrasaDex.enuPeriodicity.enuPeriodDaily, 1, Drawing.Color.White)
            Assert.Equal(27, oSID.ItemCount)
            Assert.True(oWatch.Elapsed.TotalSeconds < 5)
        End Using
        goVote = oProgramVote
        OTVotingEngine2016.CStrategyManager.StrategyFolder = sFolder
    End Sub

    ' A chart opened in a lab session is drawn up to the lab date, not to its latest bar; its strip ends there too
    <Fact>
    Public Sub ChartOpenedInLabModeEndsAtTheLabDate()
        goGlobals.LabMarketDate = #1/6/2021#
        goGlobals.LabModeBegin = True
        Try
            Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSL")
            Assert.Equal(#1/6/2021#, frm.ChartDate)
            Assert.Equal(frm.Chart.DP.TBO(1), frm.oSID.RightTBO)
        Finally
            goGlobals.LabModeBegin = False
        End Try
    End Sub

    ' A chart drawing two of its three bars has a strip of two slots, the first under the chart's first drawn bar; the
    ' wheel's zoom out to three bars gives it three
    <Fact>
    Public Sub StripHasASlotForEachBarTheChartDraws()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QSS")
        frm.ChartDays = 2
        Assert.Equal(frm.Chart.DP.TBO(frm.Chart.StartRec), frm.oSID.RightTBO - CInt(frm.oSID.NumDays))
        frm.Chart.MouseScroll(False, 0, 0, 0, 0, 0)
        Assert.Equal(frm.Chart.DP.TBO(frm.Chart.StartRec), frm.oSID.RightTBO - CInt(frm.oSID.NumDays))
    End Sub

    ' A strip listing nStrategies strategies (each a row) in a form of its own, as StripFitsItsMarginToManyStrategiesAtOnce
    Private Shared Sub WithStrip(ByVal nStrategies As Integer, ByVal oTest As Action(Of ctlSID))
        Dim sFolder As String = OTVotingEngine2016.CStrategyManager.StrategyFolder, oVote As New OTVotingEngine2016.CStrategyManager
        OTVotingEngine2016.CStrategyManager.StrategyFolder = IO.Path.Combine(IO.Path.GetTempPath(), "sid-" & Guid.NewGuid.ToString("N"))
        For i As Integer = 1 To nStrategies : oVote.AddStrategy(FinderTests.Strategy("Swing" & i)) : Next
        Dim oProgramVote As OTUtility2016.IStrategyManager = goVote
        goVote = oVote
        Try
            Using frm As New Form With {.Width = 400, .Height = 300}
                frm.Show()
                Dim oSID As New ctlSID
                oSID.Initialize(frm.Handle, Nothing) : oSID.AddSIDToGraph() : oSID.Dock = DockStyle.Fill
                oSID.ListStrategies(FinderTests.Bars(12), 11)
                oTest(oSID)
            End Using
        Finally
            goVote = oProgramVote
            OTVotingEngine2016.CStrategyManager.StrategyFolder = sFolder
        End Try
    End Sub

    ' Listing the strategies again (as each chart redraw does) gives back the picture buffers of the rows it replaces
    <Fact>
    Public Sub ListingTheStrategiesAgainKeepsOneBufferARow()
        WithStrip(2, Sub(oSID)
                         Dim oBuffers As IDictionary = CType(GetType(OTUtility2016.CGDIPlus).GetField("moBuffers", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(CType(oSID, DrasaDex.IOTGraph).PictureObject), IDictionary)
                         Dim nBuffers As Integer = oBuffers.Count
                         oSID.ListStrategies(FinderTests.Bars(12), 11)
                         Assert.Equal(nBuffers, oBuffers.Count)
                     End Sub)
    End Sub

    ' A highlighted print bands every other row gray; the strip drawn on screen after it (twice, a row each time) is not
    <Fact>
    Public Sub StripOnScreenIsNotBandedAfterAHighlightedPrint()
        WithStrip(1, Sub(oSID)
                         oSID.PrintSIDItems(0, True)
                         Dim tv As TreeView = oSID.Controls.OfType(Of TreeView).Single()
                         For i As Integer = 1 To 2
                             Using bmp As New Drawing.Bitmap(tv.Width, tv.Height)
                                 tv.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, tv.Width, tv.Height))
                                 Assert.NotEqual(Drawing.Color.Gray.ToArgb, bmp.GetPixel(2, 2).ToArgb)
                             End Using
                         Next
                     End Sub)
    End Sub

    ' A system of 5-minute bars on a chart of 3-minute bars is confirmed 2 chart bars on (6 minutes cover its 5), not 3
    <Fact>
    Public Sub ConfirmBarCoversTheSystemsBarInWholeChartBars()
        Dim oDP As DrasaDex.CNSDPBase = FinderTests.Bars(3)
        oDP.SetPeriod(DrasaDex.enuPeriodicity.enuPeriodMinutes, 3)
        Using oSID As New ctlSID
            Assert.Equal(2, CInt(GetType(ctlSID).GetMethod("GetConfirmTBOs", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oSID, {oDP, CInt(DrasaDex.enuPeriodicity.enuPeriodMinutes), 5})))
        End Using
    End Sub

End Class
