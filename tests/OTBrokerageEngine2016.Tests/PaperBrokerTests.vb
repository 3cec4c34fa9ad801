Imports DrasaDex
Imports OTBrokerageEngine2016
Imports Xunit

''' <summary>
''' Each test builds its own paper client; xUnit makes a new instance of this class for every test,
''' so the constructor's error-log setup runs before each one.
''' </summary>
Public Class PaperBrokerTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTBrokerageEngine2016.Tests.log")
    End Sub

    ' The personal paper client as CTesting.Initialize makes it.
    Private Shared Function NewPaperClient() As IBrokerClient
        Dim oOTUtility As New COTUtility(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        Dim oDataManager As New CDataManager(Nothing, Nothing)
        Return New OTNirvanaBroker2016.CPaperClient(oDataManager, New CAnalyzeManager(oOTUtility), oOTUtility, Nothing, New CNotificationManager, Nothing, Nothing, "", enuMode.REAL_MODE, False)
    End Function

    Private Shared Function Order(sAccount As String, nAction As IOrder.enuOrderAction, fQuantity As Single) As CTypePlaceOrderDetails
        ' A market day order for DELL on daily bars; only the account, the action and the quantity
        ' change between tests.
        Return New CTypePlaceOrderDetails With {.sAccountName = sAccount, .sSymbol = "DELL", .nPeriodicity = enuPeriodicity.enuPeriodDaily, .nCompression = 1, .nOrderAction = nAction, .nOrderType = IOrder.enuOrderType.enuMarket, .nOrderTIF = IOrder.enuTimeInForce.enuDay, .sOrderRoute = "Default", .fQuantity = fQuantity}
    End Function

    <Fact>
    Public Sub OrderPlaced_ShowsAsOpenPosition()
        Dim oClient = NewPaperClient()
        Dim sError As String = "", sToken As String = ""
        Assert.Equal("Paper", oClient.Name)
        ' Connect has to succeed before any order is accepted; the second test shows an order
        ' refused before Connect.
        Assert.True(oClient.Connect("user", "pw", "Paper", "", 0, 0, "", "", 60, 0, "", "", "", "", False, sError))
        Assert.True(oClient.AddAccount("Main", "M-1", 50000, Nothing, 0.5, True, Now, sError))
        Assert.True(oClient.PlaceOrder(Order("Main", IOrder.enuOrderAction.enuBuy, 100), sToken, Nothing))
        Assert.True(oClient.PlaceOrder(Order("Main", IOrder.enuOrderAction.enuSellShort, 30), sToken, Nothing))
        ' Position returns a collection for the account and symbol, which is then indexed by
        ' symbol and type to reach the one DELL position.
        Dim oPosition As IPosition = oClient.OpenPositionCollection.Position("Main", "DELL", "", "", enuSymbolType.enuSymbolTypeStock)("DELL", enuSymbolType.enuSymbolTypeStock)
        Assert.Equal(100.0F, oPosition.PendingBuyQuantity)
        ' The sell-short order of 30 is counted as a pending sell, next to the pending buy of 100.
        Assert.Equal(30.0F, oPosition.PendingSellQuantity)
        Assert.Equal("Main", oClient.DefaultAccount.AccountName)
    End Sub

    <Fact>
    Public Sub Order_RefusedWhenDisconnectedOrAccountUnknown()
        Dim oClient = NewPaperClient()
        Dim sError As String = "", sToken As String = ""
        oClient.AddAccount("Main", "M-1", 50000, Nothing, 0.5, True, Now, sError)
        ' Refused even though "Main" exists, because the client has not connected yet.
        Assert.False(oClient.PlaceOrder(Order("Main", IOrder.enuOrderAction.enuBuy, 1), sToken, Nothing))
        ' Connect's result is not asserted here; it only gets past the connection check so the
        ' next order fails on the account alone.
        oClient.Connect("", "", "Paper", "", 0, 0, "", "", 60, 0, "", "", "", "", False, sError)
        Assert.False(oClient.PlaceOrder(Order("Other", IOrder.enuOrderAction.enuBuy, 1), sToken, Nothing))
        ' Neither refused order leaves a position behind.
        Assert.Equal(0, oClient.OpenPositionCollection.NumPositions)
    End Sub

    <Fact>
    Public Sub PortfolioSelfTest_PassesThroughCTesting()
        Dim nTests As Integer, nFailed As Integer
        Dim oClient = NewPaperClient()
        Call New CTesting().TestPortfolio(oClient, True, nTests, nFailed)
        Assert.Equal(1, nTests)
        Assert.Equal(0, nFailed)
        ' After the self-test the client holds no accounts, so TestPortfolio removes whatever
        ' accounts it adds.
        Assert.Equal(0, oClient.AccountCollection.NumAccounts)
    End Sub

    <Fact>
    Public Sub Account_BinaryRoundTripComparesEqual()
        Dim oAccount As IAccount = New CAccount With {.AccountName = "Test", .AccountType = IAccount.enuAccountType.enuMoneyMarket, .CurrentCash = 50000, .Margin = 0.5}
        oAccount.AddTransaction(#1/2/2020#, IAccount.enuTransactionType.enuDeposit, 50000, "Deposit")
        oAccount.Commissions.CommissionStocks = 0.03
        Dim oCopy As IAccount = oAccount.Clone()
        ' The clone compares equal to the original, including its one transaction.
        Assert.Equal(0, oCopy.CompareTo(oAccount))
        Assert.Equal(1, oCopy.NumTransactions)
        oCopy.Commissions.CommissionStocks = 0.04
        ' The copy now differs, so CompareTo looks at commissions, and the copy's Commissions is a
        ' separate object from the original's.
        Assert.NotEqual(0, oCopy.CompareTo(oAccount))
    End Sub

End Class
