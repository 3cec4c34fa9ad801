Imports DrasaDex
Imports ZalneVo
Imports Xunit

Public Class SymbolListTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "ZalneVo.Tests.log")
    End Sub

    <Fact>
    Public Sub SymbolListIsSavedAndReadBack()
        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "lists_" & Guid.NewGuid.ToString("N") & ".osd")
        Dim oManager As New CSymbolListManager(sPath)
        Dim oFolder As CSymbolListFolder = oManager.Folders.AddFolder(New CSymbolListFolder("My Lists"))
        Dim oList As CSymbolList = oFolder.Lists.Add(New CSymbolList("Tech", oFolder.FolderID))
        oList.AddSymbol(New TypeSymbol With {.sSymbol = "MSFT", .sCountry = "US", .sExchange = "NASDAQ", .nType = enuSymbolType.enuSymbolTypeStock})
        oList.AddSymbol(New TypeSymbol With {.sSymbol = "IBM", .sCountry = "US", .sExchange = "NYSE", .nType = enuSymbolType.enuSymbolTypeStock})
        oFolder.Lists.Add(New CSymbolList("Breakouts", oFolder.FolderID) With {.ListType = IOmniScansList.enuListType.enuCustomList, .SQLText = "[Close] > [High52]"})
        oManager.Save()

        Dim oRead As New CSymbolListManager(sPath)
        Dim atSymbols() As TypeSymbol = Nothing
        Dim nNum As Integer
        Assert.True(oRead.FindListByName("tech").GetSymbols(atSymbols, nNum, True))
        Assert.Equal(New String() {"MSFT", "IBM"}, atSymbols.Take(nNum).Select(Function(t) t.sSymbol).ToArray())
        Assert.Equal("NYSE", atSymbols(1).sExchange)
        Dim oScan As CSymbolList = oRead.FindListByID(Nothing, oFolder.Lists(1).ListID)
        Assert.Equal("([Close] > [High52]) AND [Status] = 'A'", oScan.SQLTextActive)
        Assert.False(oScan.GetSymbols(atSymbols, nNum, True))
        Assert.Equal(1, oRead.GetLists(False, "").Cast(Of CSymbolList).Count(Function(l) l.IsStatic))
    End Sub

End Class
