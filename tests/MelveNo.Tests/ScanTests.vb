Imports DrasaDex
Imports MelveNo
Imports Xunit
Imports ZalneVo

' The scan library as the program's start creates it and a profile's opening starts it (on the program StartTests starts)
Public Class ScanTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ' With no symbols database installed one is made, empty and not entitled: a symbol list is kept and the data
    ' manager (015) finds its symbols, the lists' update stops at the entitlement gate
    <Fact>
    Public Sub NewProfileStartsTheScanLibraryWhoseListsTheDataManagerReads()
        Dim sName As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Assert.True(CType(OTUtility2016.modUtilityMain.goOTProcessCallback, CCoreLib).NewProfile(sName))
        Dim oScans As COmniScans = OTProcess2016.modMain.goOmniScans
        Assert.True(oScans.IsInitialized AndAlso oScans.IsInstalled)
        Assert.False(oScans.IsEntitledForOmniScans)

        Dim oFolder As CSymbolListFolder = goSymbolListManager.Folders.AddFolder(New CSymbolListFolder("My Lists"))
        oFolder.Lists.Add(New CSymbolList(sName, oFolder.FolderID)).AddSymbol(New TypeSymbol With {.sSymbol = "MSFT", .sCountry = "US", .sExchange = "NASDAQ", .nType = enuSymbolType.enuSymbolTypeStock})
        goSymbolListManager.Save()
        oScans.Initialize(OTUtility2016.modUtilityMain.goProfile.ProfileDatabase, enuSymbolType.enuSymbolTypeStock, False)
        Assert.True(ZalneVo.modNSDataMain.goDPMgr.InList(sName, "MSFT", "US", "", enuSymbolType.enuSymbolTypeStock))
        Assert.False(ZalneVo.modNSDataMain.goDPMgr.InList(sName, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock))
        Assert.False(oScans.UpdateLists(enuSymbolType.enuSymbolTypeStock, True, True, False))
    End Sub

    ' A symbol's fundamentals history in the symbols database, read by the data manager for the dates asked
    <Fact>
    Public Sub TheDataManagerReadsFundamentalsFromTheSymbolsDatabase()
        Dim sSymbol As String = "F" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Assert.True(CType(OTUtility2016.modUtilityMain.goOTProcessCallback, CCoreLib).NewProfile(sSymbol))
        Dim oDB As CClientDatabase = goDBCD.GetSymbolsDatabase("US", enuSymbolType.enuSymbolTypeStock)
        Using oConn As New OTUtility2016.CADOConnection("Data Source=" & oDB.Path)
            oConn.Execute("PARAMETERS pSymbol Text, pDate DateTime, pEPS Double; INSERT INTO [FundamentalsHistory] ([Symbol], [Date], [EPS]) VALUES (pSymbol, pDate, pEPS)", sSymbol, #1/2/2020#, 1.5)
        End Using
        oDB.FundamentalsHistoryLastUpdated = Now
        Assert.Equal(New Single() {0, 1.5F, 1.5F}, ZalneVo.modNSDataMain.goDPMgr.GetFundamentalsSingle(sSymbol, "US", "", enuSymbolType.enuSymbolTypeStock,
            enuFundamentalHistoricalField.enuBasicEPS, {#1/1/2020#, #1/2/2020#, #1/3/2020#}, 3))
    End Sub

End Class
