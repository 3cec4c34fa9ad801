Imports DrasaDex
Imports OTExchangeMgr2016
Imports Xunit

' Edit > Exchange Information's Add: an exchange with its session saved to the exchanges database, read back,
' and its daily trade period following the session (a Tokyo exchange, its times kept in GMT). Part of the
' trade-period tests' class: the exchanges database is the part's one module-level connection.
Partial Public Class TradePeriodTests

    <Fact>
    Public Sub ExchangeSavedWithItsSessionIsReadBackAndTradedOn()
        Dim oMgr As New CTradePeriodMgr
        oMgr.Initialize(IO.Path.Combine(IO.Path.GetTempPath(), "exch_" & Guid.NewGuid.ToString("N") & ".otd"), "US", "NYSE", "")
        Dim oNew As New CExchange With {.Country = "JP", .Name = "TSEX", .Description = "Test", .TimeZone = enuNSTimeZone.enuTZTokyo}
        oNew.AddSession(vbMonday, 9, 0, vbMonday, 15, 0, "Mon")
        oNew.Save()

        Dim oRead As New CExchange
        Assert.True(oRead.Load("JP", "TSEX"))
        Assert.Equal(enuNSTimeZone.enuTZTokyo, oRead.TimeZone)
        Assert.Equal(1, oRead.SessionCount)
        Assert.Equal(vbMonday, oRead.GetSessionStartWDay(0))
        Assert.Equal(TimeSerial(15, 0, 0).TimeOfDay, oRead.GetSessionEndTime(0).TimeOfDay)
        ' Tuesday's date falls back on Monday's close, the one session of the week
        Dim oTP As INSTradePeriodPC = oMgr.GetReference(Nothing, "JP", "TSEX", enuPeriodicity.enuPeriodDaily, 1, enuNSTimeZone.enuTZInvalid, Nothing)
        Assert.Equal(#3/8/2021#, oTP.MakeTradeDate(#3/9/2021 12:00:00 PM#).Date)
        oMgr.Terminate()
    End Sub

End Class
