Imports System.IO
Imports System.Windows.Forms
Imports DrasaDex
Imports OTVotingEngine2016
Imports Xunit

' The DSS signal ranks as the settings control keeps them: loaded from their folder (with its settings
' file and an installed read-only rank), a new rank added and saved, and read back from its file; the
' market filter and signal rank edit dialogs.
Public Class DSSSettingsTests

    Public Sub New()
        ' Runs before every test, so each one writes to the same log in the temp folder.
        modOTError.InitError(Path.GetTempPath(), "OTVotingEngine2016.Tests.log")
    End Sub

    <Fact>
    Public Sub SignalRank_SavedAndLoaded_KeepsReadOnlyRanksAndSettings()
        ' A new folder for each run, so the shared manager loads only the files written here.
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "dss-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sPath)
        ' Holds only a file version. Only "Installed" is expected in the list below, so this file
        ' is not read as a rank.
        File.WriteAllText(Path.Combine(sPath, "Settings.sr.txt"), "<Settings SignalRankFileVersion=""1"" />")
        ' A read-only rank with one APR condition looking 4 signals back and comparing against
        ' 12.5.
        File.WriteAllText(Path.Combine(sPath, "Installed.sr.txt"), "<SignalRank ReadOnly=""True"" LongsFormula=""MACrossOverCount(3, 3)"" ShortsFormula=""MACrossOverCount(5, 5)"" SortLongsAscending=""False"" SortShortsAscending=""True"">" &
            "<Conditions><Condition Type=""1"" Name=""APR"" SigsBack=""4"" Comparison=""1"" CompareValue=""12.5"" /></Conditions></SignalRank>")
        ' Instance is one shared manager, and Load points it at this test's folder.
        Dim oManager As CDSSSignalRankManager = CDSSSignalRankManager.Instance
        oManager.Load(sPath)
        Assert.Equal({"Installed"}, oManager.SignalRanks.Select(Function(r) r.Name).ToArray())

        Dim oInstalled As CDSSSignalRank = Nothing
        Assert.True(oManager.TryGetSignalRank("Installed", oInstalled))
        Dim oRank As New CDSSSignalRank("Momentum")
        oRank.LongsFormula = "MACrossOverCount(2, 2)" : oRank.ShortsFormula = "MACrossOverCount(4, 4)"
        ' The new rank reuses the installed rank's only condition.
        oRank.AddCondition(oInstalled.Conditions(0))
        oManager.AddSignalRank(oRank)
        oManager.Save()
        ' Saving the new rank must leave the read-only rank's file and the settings file on disk.
        Assert.True(File.Exists(Path.Combine(sPath, "Installed.sr.txt")))
        Assert.True(File.Exists(Path.Combine(sPath, "Settings.sr.txt")))

        Dim oLoaded As New CDSSSignalRank
        ' The rank is read back through a fresh object from the file name the manager gives, apart
        ' from the manager's own copy.
        oLoaded.Load(oManager.GetSignalRankFileName("Momentum"))
        Assert.Equal("Momentum", oLoaded.Name)
        Assert.Equal("MACrossOverCount(4, 4)", oLoaded.ShortsFormula)
        Dim oCondition As CDSSSignalRankCondition = Assert.Single(oLoaded.Conditions)
        ' The condition's concrete class comes back from the file, together with its compare value
        ' of 12.5.
        Assert.IsType(Of CDSSSignalRankConditionAPR)(oCondition)
        Assert.Equal(12.5F, oCondition.CompareValue)
        ' All loaded ranks, the read-only one and the new one, must compile.
        Assert.True(oManager.Compile())
    End Sub

    <Fact>
    Public Sub MarketFilter_EditDialog_ShowsAndReturnsTheFormula()
        Dim oFilter As New CDSSMarketFilter("Trend") With {.Symbol = "SPY", .Formula = "Close > Open"}
        Using oForm As New frmDSSMarketFilter With {.MarketFilterEdit = oFilter}
            oForm.Show()
            ' GetMarketFilterFromUI builds a filter from the dialog's controls, so the formula
            ' must have gone through them.
            Assert.Equal("Close > Open", oForm.GetMarketFilterFromUI().Formula)
        End Using
    End Sub

    <Fact>
    Public Sub SignalRank_EditDialog_KeepsTheFormulas()
        Dim oRank As New CDSSSignalRank("Momentum") With {.LongsFormula = "Close > Open", .ShortsFormula = "Close < Open"}
        Using oForm As New frmDSSSignalRank With {.SignalRankEdit = oRank}
            oForm.Show()
            ' The UI is written back into the same object the dialog was given, so checking oRank
            ' checks what the edit controls held.
            oForm.FillSignalRankFromUI(oForm.SignalRankEdit)
            Assert.Equal({"Close > Open", "Close < Open"}, {oRank.LongsFormula, oRank.ShortsFormula})
        End Using
    End Sub

    <Fact>
    Public Sub MarketFilter_CancelAfterAFailedSave_RecompilesTheMarketFilters()
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "dss-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sPath)
        ' The &gt; is the XML escape for > inside the attribute, so the stored formula is "Close >
        ' Open".
        File.WriteAllText(Path.Combine(sPath, "Trend.mf.txt"), "<MarketFilter Symbol=""SPY"" Formula=""Close &gt; Open"" Timeframe=""0"" MaxLongs=""5"" MaxShorts=""5"" MaxLongsPerc=""1"" MinLongsPerc=""0"" />")
        Dim oManager As CDSSMarketFilterManager = CDSSMarketFilterManager.Instance
        oManager.Load(sPath)
        Dim oFilter As CDSSMarketFilter = Nothing
        Assert.True(oManager.TryGetMarketFilter("Trend", oFilter))

        ' Save with a formula that does not compile (its message answered), then Cancel; shown modeless, the
        ' Click handlers run before any close, in the order of the modal dialog under .NET
        Dim oForm As New frmDSSMarketFilter With {.MarketFilterEdit = oFilter}
        oForm.Show()
        ' The timer ticks on the UI thread every 200 ms. Each tick answers a message box with its
        ' first button once one shows, and does nothing otherwise.
        Dim oTimer As New Timer With {.Interval = 200}
        Dim fAnswer As Func(Of Boolean) = StrategyDialogTests.Clicks("MessageBoxForm", Function(f) f.Controls.OfType(Of Button).First())
        AddHandler oTimer.Tick, Sub() fAnswer()
        oTimer.Start()
        ' The formula editor is the first child of pnlVBAFormula. "Close >" is an incomplete
        ' expression, so the save fails and shows a message.
        oForm.Controls.Find("pnlVBAFormula", True)(0).Controls(0).Text = "Close >"
        CType(oForm.Controls.Find("btnOK", True)(0), Button).PerformClick()
        CType(oForm.Controls.Find("btnCancel", True)(0), Button).PerformClick()
        ' The timer is disposed before the form, so no later message box is answered by it.
        oTimer.Dispose()
        oForm.Dispose()

        Dim sErr As String = Nothing
        ' Compiling the market filter project must succeed after the Cancel, so the formula that
        ' failed is no longer compiled in. sErr is shown as the failure message.
        Assert.True(OTVBA2016.CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileDSSMarketFilters, "", False, False, False, False, Date.Now, sErr), sErr)
    End Sub

End Class
