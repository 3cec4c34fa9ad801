Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports System.Threading
Imports OmniVest
Imports OmniVestServer
Imports StrategyRunner
Imports StrategyRunnerServer
Imports TELDAREL
Imports Xunit

''' <summary>
''' 045's and 046's duplex clients against the stand-in servers, each started here on a free loopback port.
''' </summary>
Public Class ServerTests

    Private Shared Function FreeAddress(sPath As String) As Uri
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim nPort = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
        Return New Uri("net.tcp://localhost:" & nPort & "/" & sPath)
    End Function

    <CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class PortfolioClient
        Implements IOmniVestServerCallback
        Public ReadOnly Beat As New ManualResetEvent(False)
        Public Sub HeartBeat() Implements IOmniVestServerCallback.HeartBeat
            Beat.Set()
        End Sub
        Public Sub OrderPlaced(order As OrderInfo) Implements IOmniVestServerCallback.OrderPlaced
        End Sub
        Public Sub PositionUpdated(position As PositionInfo) Implements IOmniVestServerCallback.PositionUpdated
        End Sub
        Public Sub Disconnected(sReason As String, bManualReconnect As Boolean) Implements IOmniVestServerCallback.Disconnected
        End Sub
        Public Sub DataFieldsChanged(updates As List(Of SymbolDataFieldUpdates)) Implements IOmniVestServerCallback.DataFieldsChanged
        End Sub
        Public Sub AccountUpdated(account As AccountInfo) Implements IOmniVestServerCallback.AccountUpdated
        End Sub
    End Class

    <CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class RunnerClient
        Implements IStrategyRunnerServerCallback
        Public Added As StrategyInfo
        Public ReadOnly AddedEvent As New ManualResetEvent(False)
        Public Sub StrategyAdded(strategy As StrategyInfo) Implements IStrategyRunnerServerCallback.StrategyAdded
            Added = strategy
            AddedEvent.Set()
        End Sub
        Public Sub AdminMessage(sMessage As String, format As String, displayMode As Integer) Implements IStrategyRunnerServerCallback.AdminMessage
        End Sub
        Public Sub Disconnected(sReason As String, bManualReconnect As Boolean) Implements IStrategyRunnerServerCallback.Disconnected
        End Sub
        Public Sub HeartBeat() Implements IStrategyRunnerServerCallback.HeartBeat
        End Sub
        Public Sub DataFieldsChanged(updates As List(Of SymbolDataFieldUpdates)) Implements IStrategyRunnerServerCallback.DataFieldsChanged
        End Sub
        Public Sub AccountUpdated(account As AccountInfo) Implements IStrategyRunnerServerCallback.AccountUpdated
        End Sub
        Public Sub StrategyUpdated(strategy As StrategyInfo) Implements IStrategyRunnerServerCallback.StrategyUpdated
        End Sub
        Public Sub StrategyRemoved(strategyId As Integer) Implements IStrategyRunnerServerCallback.StrategyRemoved
        End Sub
        Public Sub StrategyStatusChanged(strategyId As Integer, status As String, details As String) Implements IStrategyRunnerServerCallback.StrategyStatusChanged
        End Sub
        Public Sub StrategyRunProgress(strategyId As Integer, progress As Single) Implements IStrategyRunnerServerCallback.StrategyRunProgress
        End Sub
        Public Sub ChatMessage(chatMessage As DataTable) Implements IStrategyRunnerServerCallback.ChatMessage
        End Sub
        Public Sub TraderDataChanged(traderData As DataTable) Implements IStrategyRunnerServerCallback.TraderDataChanged
        End Sub
        Public Sub SymbolDataChanged(symbolData As DataTable) Implements IStrategyRunnerServerCallback.SymbolDataChanged
        End Sub
    End Class

    Private Shared Function Login(oServer As IStrategyRunnerServer) As LoginResult
        Return oServer.EndLogin(oServer.BeginLogin({1}, {2}, "trader", "MelveNo", "1", "1", ProtocolInfo.CurrentVersion.ToString(), "os", True, "", Nothing, Nothing))
    End Function

    ' The stand-in hosts stay open until the test process ends: closing one lets Mono's WCF listener
    ' thread set a disposed wait handle, which kills the process.
    <Fact>
    Public Sub PortfolioClientConnectsLogsInAndHearsTheHeartBeat()
        Dim oAddress = FreeAddress("OmniVestServer")
        Using oService As New OmniVestService(TimeSpan.FromMilliseconds(200))
            Dim oHost = OmniVestService.Start(oService, oAddress, FreeAddress("OmniVestPublisherServer"))
            Dim oClient As New PortfolioClient
            Dim oChannel As New OmniVestServerChannel(New InstanceContext(oClient), New NetTcpBinding(SecurityMode.None), New EndpointAddress(oAddress))
            Try
                Dim sLatest As String = Nothing, sRequired As String = Nothing
                Assert.True(oChannel.Server.Connect(sLatest, sRequired))
                Assert.Equal(ProtocolInfo.CurrentVersion.ToString(), sRequired)
                Dim oLogin = oChannel.Server.EndLogin(oChannel.Server.BeginLogin({1}, {2}, "trader", "MelveNo", "1", sRequired, "os", "", Nothing, Nothing))
                Assert.True(oLogin.Success)
                Assert.True(oLogin.CustNum > 0)
                oChannel.Server.ImAlive()
                Assert.True(oClient.Beat.WaitOne(10000))
            Finally
                oChannel.Abort()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StrategyUploadedThroughTheRunnerClientIsAddedAndReadBack()
        Dim oAddress = FreeAddress("StrategyRunnerServer")
        Using oService As New StrategyRunnerService(TimeSpan.FromMinutes(1))
            Dim oHost = StrategyRunnerService.Start(oService, oAddress)
            Dim oClient As New RunnerClient
            Dim oChannel As New StrategyRunnerServerChannel(New InstanceContext(oClient), New NetTcpBinding(SecurityMode.None), New EndpointAddress(oAddress))
            Try
                Dim oServer = oChannel.Server
                Login(oServer)
                Dim oUpload = oServer.EndUploadStrategy(oServer.BeginUploadStrategy("<Strategy/>", "IBM,MSFT", Nothing, Nothing))
                Assert.True(oUpload.Success)
                Assert.True(oServer.EndFinalizeStrategyUpload(oServer.BeginFinalizeStrategyUpload(oUpload.StrategyId, "Trend-Daily", "Main", False, Nothing, Nothing)).Success)
                Assert.True(oClient.AddedEvent.WaitOne(10000))
                Assert.Equal("Trend-Daily", oClient.Added.Name)
                Dim oData = oServer.EndGetStrategyData(oServer.BeginGetStrategyData(oUpload.StrategyId, Date.MinValue, False, "", Nothing, Nothing))
                Assert.Equal(oUpload.StrategyId, oData.Strategy.Id)
                Assert.True(oServer.SupportsSymbol("MSFT", 1))
                Assert.Equal("Trend-Daily", Login(oServer).StrategiesOwned.Single().Name)
            Finally
                oChannel.Abort()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub EntitlementsAreNeverGranted()
        Dim oAddress = FreeAddress("StrategyRunnerServer")
        Using oService As New StrategyRunnerService(TimeSpan.FromMinutes(1))
            Dim oHost = StrategyRunnerService.Start(oService, oAddress)
            Dim oChannel As New StrategyRunnerServerChannel(New InstanceContext(New RunnerClient), New NetTcpBinding(SecurityMode.None), New EndpointAddress(oAddress))
            Try
                Dim oServer = oChannel.Server
                Assert.Equal("", Login(oServer).Entitlements)
                Dim oSession = oServer.EndStartTradeViewSession(oServer.BeginStartTradeViewSession("trader", True, Nothing, Nothing))
                Assert.False(oSession.Success)
                Assert.Equal(StrategyRunnerService.NotEntitled, oSession.ErrorMessage)
            Finally
                oChannel.Abort()
            End Try
        End Using
    End Sub

    ' The program's client (015) at the program's address setting lists a strategy uploaded to the stand-in as a server strategy and the user's own,
    ' and keeps its session past the server's idle time
    <Fact>
    Public Sub RunnerManagerListsTheServersStrategiesAndKeepsItsSession()
        Dim oAddress As New Uri(System.Configuration.ConfigurationManager.AppSettings("StrategyRunnerServerAddress"))
        Dim oManager As New OTProcess2016.CStrategyRunnerManager
        oManager.Initialize("trader", "")
        ' no server yet: no exception, and the thread keeps no transaction of the failed channel (its databases would join it)
        oManager.Connect()
        Assert.Null(Transactions.Transaction.Current)
        Using oService As New StrategyRunnerService(TimeSpan.FromMilliseconds(200), TimeSpan.FromSeconds(1))
            Dim oHost = StrategyRunnerService.Start(oService, oAddress)
            Dim oChannel As New StrategyRunnerServerChannel(New InstanceContext(New RunnerClient), New NetTcpBinding(SecurityMode.None), New EndpointAddress(oAddress))
            Try
                Dim oServer = oChannel.Server
                Login(oServer)
                Dim oUpload = oServer.EndUploadStrategy(oServer.BeginUploadStrategy("<Strategy/>", "IBM", Nothing, Nothing))
                oServer.EndFinalizeStrategyUpload(oServer.BeginFinalizeStrategyUpload(oUpload.StrategyId, "Trend-Daily", "Main", False, Nothing, Nothing))
                oManager.Connect()
                Assert.True(oManager.IsServerStrategy("Trend-Daily"))
                Assert.True(oManager.MyStrategyExists("Trend-Daily"))
                Assert.False(oManager.IsServerStrategy("Dual SMA"))
                ' past the idle time the session still lists its strategies and hears of new ones
                Thread.Sleep(3000)
                Assert.True(oManager.IsServerStrategy("Trend-Daily"))
                oUpload = oServer.EndUploadStrategy(oServer.BeginUploadStrategy("<Strategy/>", "IBM", Nothing, Nothing))
                oServer.EndFinalizeStrategyUpload(oServer.BeginFinalizeStrategyUpload(oUpload.StrategyId, "Swing-Daily", "Main", False, Nothing, Nothing))
                Dim tEnd As Date = Now.AddSeconds(10)
                Do Until oManager.IsServerStrategy("Swing-Daily") OrElse Now > tEnd
                    Thread.Sleep(100)
                Loop
                Assert.True(oManager.IsServerStrategy("Swing-Daily"))
            Finally
                oManager.Disconnect()
                oChannel.Abort()
            End Try
        End Using
    End Sub

End Class
