Imports DrasaDex
Imports OTExchangeMgr2016
Imports Xunit

Public Class TradePeriodTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTExchangeMgr2016.Tests.log")
    End Sub

    <Fact>
    Public Sub IntradayBarsFollowTheSessionsAcrossTheWeekend()
        Dim oMgr As New CTradePeriodMgr
        oMgr.Initialize(IO.Path.Combine(IO.Path.GetTempPath(), "exch_" & Guid.NewGuid.ToString("N") & ".otd"), "US", "NYSE", "")
        ' Empty country and exchange; the expected times follow a 9:30–16:00 session cut into
        ' 30-minute bars stamped at their end.
        Dim oTP As INSTradePeriodPC = oMgr.GetReference(Nothing, "", "", enuPeriodicity.enuPeriodMinutes, 30, enuNSTimeZone.enuTZInvalid, Nothing)
        ' 10:05 falls in the bar that ends at 10:30.
        Assert.Equal(#3/3/2021 10:30:00 AM#, oTP.MakeTradeDate(#3/3/2021 10:05:00 AM#))
        ' Saturday noon maps back to Friday's last bar, which ends at 16:00.
        Assert.Equal(#3/5/2021 4:00:00 PM#, oTP.MakeTradeDate(#3/6/2021 12:00:00 PM#))
        Assert.Equal(#3/8/2021 10:00:00 AM#, oTP.NextTradeDate(#3/5/2021 4:00:00 PM#))
        Assert.Equal(#3/5/2021 3:30:00 PM#, oTP.DateBarsAfter(#3/8/2021 10:00:00 AM#, -2))
        ' Wednesday's bars ending 10:30 through 16:00 make 12, and Thursday's 10:00 bar makes 13.
        Assert.Equal(13, oTP.NumTradeBarsBetween(#3/3/2021 10:00:00 AM#, #3/4/2021 10:00:00 AM#))
        oMgr.Terminate()
    End Sub

End Class
