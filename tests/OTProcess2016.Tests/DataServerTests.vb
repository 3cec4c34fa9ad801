Imports System.IO
Imports DrasaDex
Imports OTProcess2016
Imports OTUtility2016
Imports Xunit

' The process engine's data side as the program joins it: the data server holds one data object a
' symbol, whose bars are read from the symbol's data file through the load/save object.
Public Class DataServerTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so the error log is opened in the
    ''' temp folder before every test body runs.
    ''' </summary>
    Public Sub New()
        modOTError.InitError(Path.GetTempPath(), "OTProcess2016.Tests.log")
    End Sub

    <Fact>
    Public Sub DataServer_ServesASymbolsBarsFromItsDataFile()
        ' A fresh folder named by a new GUID keeps this run's data file and exchange database
        ' apart from earlier runs and other tests.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "process-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        ' The header plus three daily bars; the third bar closes at 12.25, which the assert
        ' further down reads back.
        File.WriteAllLines(Path.Combine(sDir, "ABC.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt",
            "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0", "01/07/2021,11.75,12.5,11,12.25,1200,0"})
        Directory.CreateDirectory(Path.Combine(modAppUtils.AppPath(), "PROFILES"))
        Dim oProfile As New CProfile With {.Name = "P" & Guid.NewGuid().ToString("N").Substring(0, 8)}
        ' The profile is created under the program's PROFILES folder, which is made beforehand,
        ' with a random name so that repeated runs don't meet an existing profile.
        oProfile.Create(enuProfileType.enuStocks, enuProfileMode.enuEOD)
        goProfile = oProfile : goWorld = oProfile
        Dim oTPMgr As New OTExchangeMgr2016.CTradePeriodMgr
        oTPMgr.Initialize(Path.Combine(sDir, "exch.otd"), "US", "NYSE", "")
        goTradePeriodMgr = oTPMgr
        ' The CSV load/save object matches the ABC.csv file written above.
        goDataServer = New CDataServer With {.goRTLoadSave = New OTLoadSave2016.CLSCSV}

        Dim oData As CRTData = goDataServer.GetReference("ABC", "US", "", enuSymbolType.enuSymbolTypeStock, Nothing)
        ' A second request with the same symbol, country, exchange and type must return the very
        ' same object, not a new one.
        Assert.Same(oData, goDataServer.GetReference("ABC", "US", "", enuSymbolType.enuSymbolTypeStock, Nothing))
        oData.LoadData(sDir, 0)
        ' The daily view at compression 1 holds the three bars from the file, so index 2 is the
        ' 1/7/2021 bar.
        Dim oDP As IOTDP = oData.DP(enuPeriodicity.enuPeriodDaily, 1)
        Assert.Equal(3, oDP.NumRec)
        Assert.Equal(#1/7/2021#, oDP.Date(2).Date)
        ' Close is read through CNSDPBase, so the view returned here must be of that type.
        Assert.Equal(12.25F, CType(oDP, CNSDPBase).Close(2))
        oTPMgr.Terminate()
    End Sub

    <Fact>
    Public Sub DPMgr_ConfirmsANasdaqSymbolWithoutIndexFieldByTheNasdaqComposite()
        Dim sSymbol As String = "", sCountry As String = "", sExchange As String = "", nType As enuSymbolType
        ' The confirming symbol, country, exchange and type come back through the ByRef arguments.
        CType(New CDPMgr, IOTDPMgr).GetConfirmingSymbolOT(enuDPConfirmation.enuDPConfirmationIndex, "ABC", "US", "NASDAQ", enuSymbolType.enuSymbolTypeStock, sSymbol, sCountry, sExchange, nType)
        Assert.Equal("$COMPQ", sSymbol)
        Assert.Equal(enuSymbolType.enuSymbolTypeIndex, nType)
    End Sub

End Class
