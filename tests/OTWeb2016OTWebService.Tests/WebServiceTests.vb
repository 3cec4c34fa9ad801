Imports System.Configuration
Imports Xunit

' COTWeb's client against the stand-in web service, hosted here at the address of the OTWebServiceUrl setting.
Public Class WebServiceTests
    Implements IDisposable

    ''' <summary>
    ''' Being shared, the host starts once at the configured address before either test's client
    ''' calls it.
    ''' </summary>
    Private Shared ReadOnly moHost As ServiceModel.ServiceHost = OTWebServiceServer.OTWebService.Start(New OTWebServiceServer.OTWebService, New Uri(ConfigurationManager.AppSettings("OTWebServiceUrl")))
    ''' <summary>
    ''' xUnit builds one instance per test, so each test has its own client, and Dispose releases
    ''' its Service afterwards.
    ''' </summary>
    Private ReadOnly moWeb As New OTWeb2016.COTWeb

    <Fact>
    Public Sub UploadedExecutedOrder_CountsAsTrade()
        Dim sError As String = "", nCount As Integer, anIDs() As Integer = Nothing, asNames() As String = Nothing, nTrades As Integer
        With moWeb.Service
            Assert.True(.EliteTraderNewStrategy("user1", "pw", "Breakout", sError))
            ' The strategy's ID comes back only through this listing, and the orders below use it.
            Assert.True(.EliteTraderGetStrategyNames("user1", "pw", nCount, anIDs, asNames, sError))
            Assert.Equal(1, nCount)
            Assert.Equal("Breakout", asNames(0))
            Assert.True(.EliteTraderSaveOrder3("user1", "pw", anIDs(0), "Paper", "Main", "P-1", "DELL", 1, "US", "", False, 50000, Now, 1, 1, 4, 2, 1, 100, 0, 0, 0, 1, Now, 25.5, "", sError))
            Assert.True(.EliteTraderSaveOrder3("user1", "pw", anIDs(0), "Paper", "Main", "P-2", "DELL", 1, "US", "", True, 50000, Now, 6, 2, 4, 2, 0, 100, 30, 0, 0, 0, Date.MinValue, 0, "", sError))
            ' Of the two orders saved above, the test expects exactly one to count as a trade.
            Assert.True(.EliteTraderStrategyTradeCountOfFundingStyle("user1", "pw", anIDs(0), 2, nTrades, sError))
            Assert.Equal(1, nTrades)
            ' Another user saving to user1's strategy ID is refused, and the reason is returned in
            ' sError.
            Assert.False(.EliteTraderSaveOrder3("user2", "pw", anIDs(0), "Paper", "Main", "P-3", "DELL", 1, "US", "", False, 0, Now, 1, 1, 4, 2, 1, 1, 0, 0, 0, 0, Now, 1, "", sError))
            Assert.NotEqual("", sError)
        End With
    End Sub

    <Fact>
    Public Sub EntitlementOperations_Refuse()
        ' nCustNum starts at 5, so the check below proves GetCustInfo writes 0 into it rather than
        ' leaving it unchanged.
        Dim nCustNum As Integer = 5, sName As String = "", asKeys() As String = Nothing, anCodes() As Integer = Nothing
        With moWeb.Service
            Assert.False(.GetCustInfo("user1", "pw", nCustNum, sName, asKeys))
            Assert.Equal(0, nCustNum)
            Assert.Equal(0, .GetRegList("user1", "pw", anCodes))
            Assert.False(.CurrentClubMember("user1", "pw"))
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        moWeb.Service.Dispose()
    End Sub
End Class
