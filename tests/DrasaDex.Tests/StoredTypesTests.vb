Imports System.IO
Imports Xunit

Public Class StoredTypesTests

    <Fact>
    Public Sub HotStrategyFinderRunResultsSurviveTheBinaryField()
        ' atBinStats and atBins are left unset here and must come back as Nothing.
        Dim t As New TypeHotStrategyFinderRunResults With {.dBTEndDate = #3/4/2020#, .adDate = {#1/2/2020#, #1/3/2020#}, .abPlot = {True}}
        t.atResults = {New TypeHotStrategyFinderResults With {.sStrategy = "S1", .nRank = 2, .afBinStatValues = {1.5F}}}
        t.atResults(0).tCumulativeStats.nNT = 7
        Dim oStream As New MemoryStream
        t.ToBinary(New BinaryWriter(oStream))
        oStream.Position = 0
        Dim r As New TypeHotStrategyFinderRunResults
        r.FromBinary(New BinaryReader(oStream))
        Assert.Equal(t.dBTEndDate, r.dBTEndDate)
        Assert.Equal(t.adDate, r.adDate)
        Assert.Equal("S1", r.atResults(0).sStrategy)
        Assert.Equal(7, r.atResults(0).tCumulativeStats.nNT)
        Assert.Equal({1.5F}, r.atResults(0).afBinStatValues)
        Assert.Null(r.atResults(0).atBinStats)
        Assert.Null(r.atBins)
        ' The reader stops exactly at the stream's end, so the reader reads neither more nor fewer
        ' bytes than the writer wrote.
        Assert.Equal(oStream.Length, oStream.Position)
    End Sub

    <Fact>
    Public Sub LastBarComparesDayOnlyWhenAsked()
        Dim t1 As New TypeBarInfo With {.dDate = #1/2/2020 9:30:00 AM#}
        Dim t2 As New TypeBarInfo With {.dDate = #1/2/2020 4:00:00 PM#}
        t1.tQuote.fClose = 10 : t2.tQuote.fClose = 10
        ' The same close on the same day compares equal when only the day counts, but 9:30 against
        ' 16:00 differs otherwise; a different close is unequal even by day.
        Assert.Equal(0, t1.CompareTo(t2, True))
        Assert.NotEqual(0, t1.CompareTo(t2, False))
        t2.tQuote.fClose = 11
        Assert.NotEqual(0, t1.CompareTo(t2, True))
    End Sub

End Class
