Imports System.IO
Imports System.Windows.Forms
Imports DrasaDex
Imports OTVotingEngine2016
Imports Xunit

' The DSS signal ranks as the settings control keeps them: loaded from their folder (with its settings
' file and an installed read-only rank), a new rank added and saved, and read back from its file; the
' market filter edit dialog.
Public Class DSSSettingsTests

    Public Sub New()
        modOTError.InitError(Path.GetTempPath(), "OTVotingEngine2016.Tests.log")
    End Sub

    <Fact>
    Public Sub SignalRank_SavedAndLoaded_KeepsReadOnlyRanksAndSettings()
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "dss-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sPath)
        File.WriteAllText(Path.Combine(sPath, "Settings.sr.txt"), "<Settings SignalRankFileVersion=""1"" />")
        File.WriteAllText(Path.Combine(sPath, "Installed.sr.txt"), "<SignalRank ReadOnly=""True"" LongsFormula=""MACrossOverCount(3, 3)"" ShortsFormula=""MACrossOverCount(5, 5)"" SortLongsAscending=""False"" SortShortsAscending=""True"">" &
            "<Conditions><Condition Type=""1"" Name=""APR"" SigsBack=""4"" Comparison=""1"" CompareValue=""12.5"" /></Conditions></SignalRank>")
        Dim oManager As CDSSSignalRankManager = CDSSSignalRankManager.Instance
        oManager.Load(sPath)
        Assert.Equal({"Installed"}, oManager.SignalRanks.Select(Function(r) r.Name).ToArray())

        Dim oInstalled As CDSSSignalRank = Nothing
        Assert.True(oManager.TryGetSignalRank("Installed", oInstalled))
        Dim oRank As New CDSSSignalRank("Momentum")
        oRank.LongsFormula = "MACrossOverCount(2, 2)" : oRank.ShortsFormula = "MACrossOverCount(4, 4)"
        oRank.AddCondition(oInstalled.Conditions(0))
        oManager.AddSignalRank(oRank)
        oManager.Save()
        Assert.True(File.Exists(Path.Combine(sPath, "Installed.sr.txt")))
        Assert.True(File.Exists(Path.Combine(sPath, "Settings.sr.txt")))

        Dim oLoaded As New CDSSSignalRank
        oLoaded.Load(oManager.GetSignalRankFileName("Momentum"))
        Assert.Equal("Momentum", oLoaded.Name)
        Assert.Equal("MACrossOverCount(4, 4)", oLoaded.ShortsFormula)
        Dim oCondition As CDSSSignalRankCondition = Assert.Single(oLoaded.Conditions)
        Assert.IsType(Of CDSSSignalRankConditionAPR)(oCondition)
        Assert.Equal(12.5F, oCondition.CompareValue)
        Assert.True(oManager.Compile())
    End Sub

    <Fact>
    Public Sub MarketFilter_EditDialog_ShowsAndReturnsTheFormula()
        Dim oFilter As New CDSSMarketFilter("Trend") With {.Symbol = "SPY", .Formula = "Close > Open"}
        Using oForm As New frmDSSMarketFilter With {.MarketFilterEdit = oFilter}
            oForm.Show()
            Assert.Equal("Close > Open", oForm.GetMarketFilterFromUI().Formula)
        End Using
    End Sub

End Class
