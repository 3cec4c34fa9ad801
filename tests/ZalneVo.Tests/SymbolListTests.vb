Imports DrasaDex
Imports OTUtility2016
Imports ZalneVo
Imports Xunit

Public Class SymbolListTests

    ''' <summary>
    ''' Each test instance works under its own root in the temp folder.
    ''' </summary>
    Private ReadOnly msRoot As String = IO.Path.Combine(IO.Path.GetTempPath(), "zalnevo_" & Guid.NewGuid.ToString("N"))

    ' A symbols database (gsRootPath\US\Stocks.otd) with OmniScans installed and entitled, and COmniScans started on it.
    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "ZalneVo.Tests.log")
        IO.Directory.CreateDirectory(IO.Path.Combine(msRoot, "US"))
        IO.Directory.CreateDirectory(IO.Path.Combine(AppPath(), "Database"))
        ' Pointing gsRootPath here places the symbols database below at gsRootPath\US\Stocks.otd;
        ' goDBCD is reset so no value from an earlier test carries over.
        gsRootPath = msRoot
        goDBCD = Nothing
        Using oDB As New CADOConnection("Data Source=" & msRoot & "\US\Stocks.otd")
            oDB.ExecuteNonQuery("CREATE TABLE [Symbols] ([Symbol] TEXT(20), [Country] TEXT(10), [Exchange] TEXT(20), [Type] SHORT, [Class] TEXT(10), [Status] TEXT(1), [PE] DOUBLE)")
            ' Each row is symbol, PE, status, in the order of the query's parameters: AAA (10,
            ' active), BBB (20, active), CCC (5, inactive "I").
            For Each aRow As Object() In {New Object() {"AAA", 10.0, "A"}, New Object() {"BBB", 20.0, "A"}, New Object() {"CCC", 5.0, "I"}}
                ' The PARAMETERS clause declares typed query parameters, bound by position to the
                ' values in aRow.
                oDB.Execute("PARAMETERS pSymbol Text, pPE Double, pStatus Text; INSERT INTO [Symbols] ([Symbol], [Country], [Exchange], [Type], [Class], [Status], [PE]) VALUES (pSymbol, 'US', 'NYSE', 1, '', pStatus, pPE)", aRow)
            Next
        End Using
        ' The version and entitlement are written into the database file itself; the assertion in
        ' StartOmniScans depends on them.
        Using oIni As New CIni(msRoot & "\US\Stocks.otd", "Ini")
            oIni.SaveData("OmniScan", "Version", "1.0.0")
            oIni.SaveData("Entitlements", GetOmniScanProductName(), True)
        End Using
    End Sub

    Private Function StartOmniScans() As COmniScans
        Dim oScans As New COmniScans
        oScans.Initialize(IO.Path.Combine(msRoot, "Profile.otd"), enuSymbolType.enuSymbolTypeStock, False)
        ' Failing here points at incomplete setup rather than at the list logic tested later.
        Assert.True(oScans.IsInitialized AndAlso oScans.IsInstalled AndAlso oScans.IsEntitledForOmniScans)
        Return oScans
    End Function

    <Fact>
    Public Sub SymbolListIsSavedAndReadBack()
        ' The first instance is started only for its effect on global state; its return value is
        ' dropped.
        StartOmniScans()
        Dim oFolder As CSymbolListFolder = goSymbolListManager.Folders.AddFolder(New CSymbolListFolder("My Lists"))
        Dim oList As CSymbolList = oFolder.Lists.Add(New CSymbolList("Tech", oFolder.FolderID))
        oList.AddSymbol(New TypeSymbol With {.sSymbol = "MSFT", .sCountry = "US", .sExchange = "NASDAQ", .nType = enuSymbolType.enuSymbolTypeStock})
        oList.AddSymbol(New TypeSymbol With {.sSymbol = "IBM", .sCountry = "US", .sExchange = "NYSE", .nType = enuSymbolType.enuSymbolTypeStock})
        ' Saving before starting a second COmniScans makes the checks below read the lists back
        ' from storage, not from memory.
        goSymbolListManager.Save()

        Dim oScans As COmniScans = StartOmniScans()
        Dim atSymbols() As tSymbol = Nothing
        Dim nNum As Integer
        ' The list was named "Tech" but is looked up as "tech", so the test expects name lookup to
        ' ignore case.
        Assert.True(oScans.GetListSymbolsEx(oScans.ListIdFromListName("tech"), atSymbols, nNum))
        ' Symbols come back in the order they were added, MSFT then IBM; atSymbols(1) is therefore
        ' IBM on NYSE.
        Assert.Equal(New String() {"MSFT", "IBM"}, atSymbols.Take(nNum).Select(Function(t) t.sSymbol).ToArray())
        Assert.Equal("NYSE", atSymbols(1).sExchange)
        Dim bStatic As Boolean, bExists As Boolean
        oScans.GetListFilter(oScans.ListIdFromListName("Tech"), True, bStatic, bExists)
        Assert.True(bStatic AndAlso bExists)
    End Sub

    ' A scan's SQL rule over the symbols database (active symbols only) and its technical criteria over the bars.
    <Fact>
    Public Sub ScanCriteriaSelectSymbols()
        Dim oScans As COmniScans = StartOmniScans()
        For Each sSymbol As String In {"AAA", "BBB"}
            ' Every bar opens at 10, so AAA closes at 11 (rising) and BBB at 9 (falling).
            Dim fDir As Single = If(sSymbol = "AAA", 1, -1)
            goOneHistoryFile.SetBars(New TypeSymbol With {.sSymbol = sSymbol, .sCountry = "US", .nType = enuSymbolType.enuSymbolTypeStock},
                Enumerable.Range(0, 5).Select(Function(i) New TypeBar With {.dDate = #1/2/2020#.AddDays(i), .tQuote = New TypeQuote With {.fOpen = 10, .fHigh = 12, .fLow = 8, .fClose = 10 + fDir, .fVolume = 100}}).ToArray)
        Next
        Dim oFolder As CSymbolListFolder = goSymbolListManager.Folders.AddFolder(New CSymbolListFolder("Scans"))
        ' [PE] < 25 passes AAA (10), BBB (20) and CCC (5), but CCC's status is "I", so only AAA
        ' and BBB are expected.
        Dim oValue As CSymbolList = oFolder.Lists.Add(New CSymbolList("Value", oFolder.FolderID) With {.ListType = IOmniScansList.enuListType.enuCustomList, .BasedOn = "F", .SQLText = "[PE] < 25"})
        ' Both rules must hold: the PE rule keeps AAA and BBB, then Close > Open keeps AAA (11 >
        ' 10) and drops BBB (9 < 10).
        Dim oRising As CSymbolList = oFolder.Lists.Add(New CSymbolList("Rising value", oFolder.FolderID) With {.ListType = IOmniScansList.enuListType.enuCustomList, .BasedOn = "D"})
        oRising.CriteriaRules.Add(New CCriteriaRule("[PE] < 25", "PE", enuCriteriaRuleType.enuFundamentalSQL))
        oRising.CriteriaRules.Add(New CCriteriaRule("Close(Bar) > Open(Bar)", "", enuCriteriaRuleType.enuTechnicalFormula))
        Dim atSymbols() As TypeSymbol = Nothing
        Dim nNum As Integer
        Dim sErrors As String = ""
        For Each sName As String In {"Value", "Rising value"}
            ' sErrors is passed as the assertion message, so a failing analysis shows its errors.
            Assert.True(oScans.AnalyzeList(oScans.FindListByName(sName), True, sErrors), sErrors)
        Next
        Assert.True(oScans.GetListSymbols(oScans.ListIdFromListName("Value"), atSymbols, nNum))
        ' The order of this result is not fixed, so it is sorted before comparing.
        Assert.Equal(New String() {"AAA", "BBB"}, atSymbols.Take(nNum).Select(Function(t) t.sSymbol).OrderBy(Function(s) s).ToArray())
        oScans.GetListSymbols(oScans.ListIdFromListName("Rising value"), atSymbols, nNum)
        Assert.Equal(New String() {"AAA"}, atSymbols.Take(nNum).Select(Function(t) t.sSymbol).ToArray())
    End Sub

End Class
