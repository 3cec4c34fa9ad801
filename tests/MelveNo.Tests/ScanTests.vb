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

End Class
