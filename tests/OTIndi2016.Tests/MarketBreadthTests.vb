Imports DrasaDex
Imports OTIndi2016
Imports OTUtility2016
Imports Xunit

' The breadth of an exchange as a chart's indicator asks it: the stocks of the symbols database's
' exchange, each one's daily bars handed by the chart series' data manager.
Public Class MarketBreadthTests

    ' The data manager's one job here: a symbol's daily bars.
    Private Class CBarsMgr
        Implements IOTDPMgr
        ''' <summary>
        ''' Each symbol's bars are registered here by the Bars helper. Keys use the default
        ''' case-sensitive string comparer.
        ''' </summary>
        Public ReadOnly Bars As New Dictionary(Of String, CNSDPBase)
        ''' <summary>
        ''' The lookup uses only the symbol. Country, exchange, periodicity and the other arguments
        ''' are ignored, and a symbol that was never registered returns Nothing.
        ''' </summary>
        Public Function GetDPExEx(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, nPeriodicity As enuPeriodicity, nCompression As Short, bUselDP As Boolean, bKeepReference As Boolean) As IOTDP Implements IOTDPMgr.GetDPExEx
            Return If(Bars.ContainsKey(sSymbol), Bars(sSymbol), Nothing)
        End Function
        ''' <summary>
        ''' The body is empty, so the ByRef outputs keep whatever values the caller passed in.
        ''' </summary>
        Public Sub GetConfirmingSymbolOT(nType As enuDPConfirmation, sDPSymbol As String, sDPCountry As String, sDPExchange As String, nDPSymbolType As enuSymbolType, ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As enuSymbolType) Implements IOTDPMgr.GetConfirmingSymbolOT
        End Sub
        ''' <summary>
        ''' Forwards to GetDPExEx with bKeepReference False, so both lookups return the same
        ''' registered object.
        ''' </summary>
        Public Function GetDPEx(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, nPeriodicity As enuPeriodicity, nCompression As Short, bUselDP As Boolean) As IOTDP Implements IOTDPMgr.GetDPEx
            Return GetDPExEx(sSymbol, sCountry, sExchange, nSymbolType, tDPSymbol, nPeriodicity, nCompression, bUselDP, False)
        End Function
        ''' <summary>
        ''' From here on, every member is a stub returning Nothing or False; only the daily-bar
        ''' lookup feeds the breadth calculation.
        ''' </summary>
        Public Function GetDataReference(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, nPeriodicity As enuPeriodicity, nCompression As Short, bUselDP As Boolean, ByRef oData As IOTRTData) As IOTDP Implements IOTDPMgr.GetDataReference
            Return Nothing
        End Function
        Public Sub FreeDataReference(oRTData As IOTRTData) Implements IOTDPMgr.FreeDataReference
        End Sub
        Public Function GetSymbolObject(oDP As IOTDP) As INSSymbol Implements IOTDPMgr.GetSymbolObject
            Return Nothing
        End Function
        Public Function GetTradePeriod(sSymbol As String, sCountry As String, sExchange As String, nPeriodicity As enuPeriodicity, nCompression As Short) As INSTradePeriodPC Implements IOTDPMgr.GetTradePeriod
            Return Nothing
        End Function
        Public Function CreateDP(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oPeriod As IPeriod) As IOTDP Implements IOTDPMgr.CreateDP
            Return Nothing
        End Function
        Public Function InList(sListName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As Boolean Implements IOTDPMgr.InList
            Return False
        End Function
        Public Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, ByRef tRefSymbol As tSymbol, ByRef tSymbolResolved As tSymbol) As Boolean Implements IOTDPMgr.ResolveSymbol
            Return False
        End Function
        Public Function GetFundamentalsSingle(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nFundamental As enuFundamentalHistoricalField, adDates() As Date, nNumRec As Integer) As Single() Implements IOTDPMgr.GetFundamentalsSingle
            Return Nothing
        End Function
        Public Function GetFundamentalsDate(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nFundamental As enuFundamentalHistoricalField, adDates() As Date, nNumRec As Integer) As Date() Implements IOTDPMgr.GetFundamentalsDate
            Return Nothing
        End Function
    End Class

    ' 50 daily bars of one stock: close fFirst + fStep * bar, high/low 1 either side.
    Private Shared Function Bars(oMgr As CBarsMgr, sSymbol As String, sExchange As String, fFirst As Single, fStep As Single, fVolume As Single) As CNSDPBase
        Dim afC(49), afH(49), afL(49), afV(49) As Single, ad(49) As Date
        For i = 0 To 49
            ' For example, UPP (10, step 1) closes 10 through 59, DWN (100, step -1) closes 100
            ' down to 51, and FLT (step 0) stays at 5. Every bar has the same volume.
            afC(i) = fFirst + fStep * i : afH(i) = afC(i) + 1 : afL(i) = afC(i) - 1 : afV(i) = fVolume : ad(i) = #1/5/2015#.AddDays(i)
        Next
        Dim oDP As New CNSDPBase
        ' oMgr is passed in here, which links each stock's series to the manager that can hand out
        ' the other stocks' bars.
        oDP.Initialize(sSymbol, "US", sExchange, enuSymbolType.enuSymbolTypeStock, 0.01, Nothing, Nothing, oMgr, Nothing, Nothing)
        ' The close array is passed as both open and close, and the same volume is used every day.
        oDP.SetPriceArr(50, afC, afH, afL, afC, afV, ad, Nothing)
        ' Registering under the symbol is what lets GetDPExEx find these bars. Calling Bars again
        ' with the same symbol replaces the entry.
        oMgr.Bars(sSymbol) = oDP
        Return oDP
    End Function

    <Fact>
    Public Sub MarketBreadth_AdvanceDeclineVolumeAndPercentOverAverage()
        modOTError.InitError(IO.Path.GetTempPath(), "OTIndi2016.Tests.log")
        ' Fresh globals mean the symbols database opened below is the only one the breadth code
        ' can see.
        goGlobals = New CGlobals
        ' A GUID in the file name gives each run its own database in the temp folder.
        goGlobals.gdbSymbols = New dao.DBEngineClass().OpenDatabase(IO.Path.Combine(IO.Path.GetTempPath(), "mb_" & Guid.NewGuid.ToString("N") & ".mdb"))
        goGlobals.gdbSymbols.Execute("CREATE TABLE [Stocks] ([Symbol] TEXT(20), [Name] TEXT(50), [Country] TEXT(50), [Exchange] TEXT(50))")
        Dim rs = goGlobals.gdbSymbols.OpenRecordset("Stocks", dao.RecordsetTypeEnum.dbOpenTable)
        ' Each entry is split on the pipe into symbol and exchange. Name is left empty.
        For Each s In {"UPP|NYSE", "DWN|NYSE", "FLT|NYSE", "NAS|NASDAQ"}
            rs.AddNew() : rs.Fields("Symbol").Value = s.Split("|"c)(0) : rs.Fields("Country").Value = "US" : rs.Fields("Exchange").Value = s.Split("|"c)(1) : rs.Update()
        Next
        Dim oMgr As New CBarsMgr
        ' NYSE: one stock rising on 100 shares a day, one falling on 200, one flat; the Nasdaq one isn't counted.
        Dim oChart = Bars(oMgr, "UPP", "NYSE", 10, 1, 100)
        ' FLT never changes, so its volume counts neither up nor down. NAS's large volume would
        ' visibly change the results if its exchange were not filtered out.
        Bars(oMgr, "DWN", "NYSE", 100, -1, 200) : Bars(oMgr, "FLT", "NYSE", 5, 0, 50) : Bars(oMgr, "NAS", "NASDAQ", 10, 1, 1000)
        Dim afAD(), afOB() As Single, nStart, nCount As Integer
        ' Each day 100 shares up less 200 down: -100 a day from the second bar, -4900 at the 50th.
        Assert.True(New CIndicatorLib().indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuLineAdvDeclVol, CIndicatorLibBase.enuMarketBreadthExchange.enuNYSE, oChart, afAD, nStart, nCount))
        ' The count matches the chart stock's 50 bars.
        Assert.Equal(50, nCount)
        ' Bar 0 has no earlier close, so changes start at bar 1: +100 from UPP and -200 from DWN
        ' give -100. The line accumulates this, so 49 such days reach -4900.
        Assert.Equal(-100.0F, afAD(1))
        Assert.Equal(-4900.0F, afAD(49))
        ' Only at the 50th bar do the stocks have a 50-bar average, and only the rising one is over it: 1 of 3.
        Assert.True(New CIndicatorLib().indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuOB50, CIndicatorLibBase.enuMarketBreadthExchange.enuNYSE, oChart, afOB, nStart, nCount))
        ' Index 48 is only the 49th bar, which is too few for a 50-bar average, so the value is 0.
        Assert.Equal(0.0F, afOB(48))
        ' At index 49, UPP closes 59 against an average of 34.5 (over), DWN closes 51 against 75.5
        ' (under), and FLT's 5 equals its average, which does not count as over. One of three NYSE
        ' stocks gives 33.333.
        Assert.Equal(33.333F, afOB(49), 3)
        ' The VIX choice returns False with these inputs. afOB is passed again only to fill the
        ' argument.
        Assert.False(New CIndicatorLib().indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuVIX, CIndicatorLibBase.enuMarketBreadthExchange.enuNYSE, oChart, afOB, nStart, nCount))
    End Sub

End Class
