Imports DrasaDex
Imports OTUtility2016
Imports Xunit

Public Class UtilityTests

    Private Shared Function TempDatabase() As String
        ' A new GUID-named file on each call, so no two tests share a database.
        Return IO.Path.Combine(IO.Path.GetTempPath(), "otu_" & Guid.NewGuid.ToString("N") & ".otp")
    End Function

    <Fact>
    Public Sub IniReadsBackTypedValuesAndDefaultsMissingKeys()
        Dim sPath As String = TempDatabase()
        Dim oIni As New CIni(sPath, "INI")
        oIni.SaveData("Chart", "Bars", 250)
        oIni.SaveData("Chart", "Visible", True)
        oIni.SaveData("Chart", "Scale", 1.5!)
        oIni.SaveData("Chart", "Start", #3/4/2021 10:30:00 AM#)
        ' Bars is saved twice, and 300 is expected back, so a second save replaces the first
        ' value.
        oIni.SaveData("Chart", "Bars", 300)
        ' The object is disposed and reopened, so the values below are read from the file, not
        ' from the first object.
        oIni.Dispose()

        oIni = New CIni(sPath, "INI")
        ' Each default has the type of the saved value. The 1.5! is a Single, so the Single comes
        ' back exactly.
        Assert.Equal(300, oIni.LoadData("Chart", "Bars", 0))
        Assert.Equal(True, oIni.LoadData("Chart", "Visible", False))
        Assert.Equal(1.5!, oIni.LoadData("Chart", "Scale", 0!))
        Assert.Equal(#3/4/2021 10:30:00 AM#, oIni.LoadData("Chart", "Start", Date.MinValue))
        Assert.Equal("none", oIni.LoadData("Chart", "Missing", "none"))
        oIni.DeleteSection("Chart")
        ' After DeleteSection, Bars gives its default 7, so the whole section is gone and not just
        ' its values.
        Assert.Equal(7, oIni.LoadData("Chart", "Bars", 7))
        oIni.Dispose()
    End Sub

    <Fact>
    Public Sub TextIniKeepsOtherItemsWhenOneIsRewritten()
        ' A plain text .ini file, written and read only through the Shared methods with no CIni
        ' instance.
        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "otu_" & Guid.NewGuid.ToString("N") & ".ini")
        CIni.SaveStringToIni(sPath, "Colors", "Back", "1")
        CIni.SaveStringToIni(sPath, "Colors", "Text", "2")
        ' Rewriting Back must leave the Text entry of the same section in place.
        CIni.SaveStringToIni(sPath, "Colors", "Back", "3")
        Assert.Equal("3", CIni.LoadStringFromIni(sPath, "Colors", "Back", ""))
        Assert.Equal("2", CIni.LoadStringFromIni(sPath, "Colors", "Text", ""))
        ' An unknown section gives back the default, "x".
        Assert.Equal("x", CIni.LoadStringFromIni(sPath, "Other", "Back", "x"))
    End Sub

    <Fact>
    Public Sub PeriodDescribesItselfAndKeepsItsBase()
        Dim oPeriod As New CPeriod(enuPeriodicity.enuPeriodMinutes, 15)
        ' Periodicity Minutes with compression 15 describes itself as "15 Minutes" and counts as
        ' intraday.
        Assert.Equal("15 Minutes", oPeriod.Description)
        Assert.Equal(enuPeriodicity.enuPeriodMinutes, oPeriod.BasePeriodicity)
        Assert.True(oPeriod.Intraday)

        ' A Renko period on a daily base with parameter "5" is expected as "Renko 5 (Daily)", with
        ' a daily base and not intraday.
        Dim oRenko As New CPeriod(enuPeriodicity.enuPeriodRenko, 1, enuPeriodicity.enuPeriodDaily, 1, "5")
        Assert.Equal("Renko 5 (Daily)", oRenko.Description)
        Assert.Equal(enuPeriodicity.enuPeriodDaily, oRenko.BasePeriodicity)
        Assert.False(oRenko.Intraday)

        Dim nPeriodicity As enuPeriodicity, nCompression As Short, nBase As enuPeriodicity, nBaseCompression As Short, sParameters As String = Nothing
        ' GetTimeframe parses the compact description back into its ByRef outputs. The checks
        ' below show the round trip keeps the periodicity, the base and the parameters.
        Assert.True(CPeriod.GetTimeframe(oRenko.Description, CPeriod.enuCPeriodDescription.Compact, nPeriodicity, nCompression, nBase, nBaseCompression, sParameters))
        Assert.Equal(enuPeriodicity.enuPeriodRenko, nPeriodicity)
        Assert.Equal(enuPeriodicity.enuPeriodDaily, nBase)
        Assert.Equal("5", sParameters)
    End Sub

    <Fact>
    Public Sub PeriodPrefixIsSplitOffColumnNames()
        Dim nPeriodicity As enuPeriodicity, nCompression As Short, sElement As String = Nothing
        ' FieldPrefix builds the prefix for monthly, compression 2. DeductPrefix splits it off
        ' "SIG" and gives back monthly, 2 and the bare element.
        Assert.True(CPeriod.DeductPrefix(CPeriod.FieldPrefix(enuPeriodicity.enuPeriodMonthly, 2) & "SIG", nPeriodicity, nCompression, sElement))
        Assert.Equal(enuPeriodicity.enuPeriodMonthly, nPeriodicity)
        Assert.Equal(2S, nCompression)
        Assert.Equal("SIG", sElement)
        ' A name with no period prefix returns False and leaves the whole name in sElement.
        Assert.False(CPeriod.DeductPrefix("DSSRANK", nPeriodicity, nCompression, sElement))
        Assert.Equal("DSSRANK", sElement)
    End Sub

    <Fact>
    Public Sub ProfileWithoutPeriodTableFallsBackToDailyBase()
        Dim nBase As enuPeriodicity, nBaseCompression As Short, sParameters As String = Nothing
        ' A 5-minute period with no period table falls back to a daily base of compression 1.
        CProfile.GetBasePeriodicity(enuPeriodicity.enuPeriodMinutes, 5, nBase, nBaseCompression, sParameters)
        Assert.Equal(enuPeriodicity.enuPeriodDaily, nBase)
        Assert.Equal(1S, nBaseCompression)
    End Sub

    <Fact>
    Public Sub ProfileSettingsAreSavedAndLoadedBack()
        ' A random short name, so profiles from different runs do not collide.
        Dim sName As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The PROFILES folder under AppPath is made first, so the test does not depend on it
        ' existing.
        IO.Directory.CreateDirectory(IO.Path.Combine(AppPath(), "PROFILES"))
        Dim oProfile As New CProfile
        oProfile.Name = sName
        oProfile.Create(enuProfileType.enuFutures, enuProfileMode.enuRT)
        oProfile.ProcessDSS = True
        oProfile.DSSSettings.SignalRank = "Top"
        oProfile.DSSSettings.SetMarketFilters(New List(Of String) From {"A", "B"})
        oProfile.SaveDSSSettings()
        oProfile.Dispose()

        Dim oLoaded As New CProfile
        ' Only the name is set on the new object, and every value below is expected to be read
        ' back from what was saved.
        oLoaded.Name = sName
        Assert.True(oLoaded.IsRTProfile)
        Assert.Equal(enuProfileType.enuFutures, oLoaded.ProfileType)
        Assert.True(oLoaded.ProcessDSS)
        Assert.Equal("Top", oLoaded.DSSSettings.SignalRank)
        Assert.True(oLoaded.DSSSettings.MarketFilterEnabled("B"))
        ' B was given through SetMarketFilters with no priority, and it reads back with
        ' Int32.MaxValue.
        Assert.Equal(Int32.MaxValue, oLoaded.DSSSettings.GetMarketFilterPriority("B"))
        oLoaded.Dispose()
        ' The database file is deleted only after Dispose has closed the profile.
        IO.File.Delete(oLoaded.ProfileDatabase)
    End Sub

    <Fact>
    Public Sub AnalyzeSettingsFollowTheProfilesTestSettings()
        Dim oProfile As New CProfile With {.Name = "T" & Guid.NewGuid.ToString("N").Substring(0, 8)}
        oProfile.Create(enuProfileType.enuStocks, enuProfileMode.enuEOD)
        oProfile.FixedMarketDate = True
        oProfile.MarketDate = #3/15/2024#
        Dim oIni As New CIni(oProfile.ProfileDatabase, "INI"), tSettings As TypeAnalyzeSettings
        ' The value is written straight into the profile database, so LoadTestSettings must run
        ' before GetAnalyzeSettings sees it.
        oIni.SaveData("Test Settings", "nLenFT", 5)
        oProfile.LoadTestSettings()
        oProfile.GetAnalyzeSettings(Nothing, enuPeriodicity.enuPeriodDaily, 1, tSettings)
        Assert.True(tSettings.bFloatingBacktest)
        ' Floating backtest with length 5: the backtest ends five days before the fixed market
        ' date (3/15 - 5 = 3/10). The forward test ends on the market date itself.
        Assert.Equal(#3/10/2024#, tSettings.dBTEndDate)
        Assert.Equal(#3/15/2024#, tSettings.dFTEndDate)

        oIni.SaveData("Test Settings", "bFloatingBacktest", False)
        oIni.SaveData("Test Settings", "dBTFixedEndDate", #1/31/2024#)
        ' Floating is switched off and a fixed end date is set, then the settings are reloaded.
        ' The backtest end is then expected to be that date, 1/31.
        oProfile.LoadTestSettings()
        oProfile.GetAnalyzeSettings(Nothing, enuPeriodicity.enuPeriodDaily, 1, tSettings)
        Assert.Equal(#1/31/2024#, tSettings.dBTEndDate)
        oIni.Dispose()
        oProfile.Dispose()
        IO.File.Delete(oProfile.ProfileDatabase)
    End Sub

End Class
