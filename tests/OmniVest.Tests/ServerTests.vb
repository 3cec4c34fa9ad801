Imports System.ServiceModel
Imports System.Threading
Imports OmniVest
Imports StrategyRunner
Imports StrategyRunnerServer
Imports TELDAREL
Imports Xunit

''' <summary>
''' The program's strategy-runner client (015, over 046's duplex contract) against the stand-in server.
''' </summary>
Public Class ServerTests

    <CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class RunnerClient
        Implements IStrategyRunnerServerCallback
        Public Sub StrategyAdded(strategy As StrategyInfo) Implements IStrategyRunnerServerCallback.StrategyAdded
        End Sub
        Public Sub AdminMessage(sMessage As String, format As String, displayMode As Integer) Implements IStrategyRunnerServerCallback.AdminMessage
        End Sub
        Public Sub Disconnected(sReason As String, bManualReconnect As Boolean) Implements IStrategyRunnerServerCallback.Disconnected
        End Sub
        Friend Channel As StrategyRunnerServerChannel
        ' The test's own session answers the heartbeat as the program's client does, so it stays the uploading user's
        ' however slowly the machine runs
        Public Sub HeartBeat() Implements IStrategyRunnerServerCallback.HeartBeat
            ThreadPool.QueueUserWorkItem(Sub(o)
                                             Try
                                                 Channel.Server.ImAlive()
                                             Catch ex As Exception
                                             End Try
                                         End Sub)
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

    ' The stand-in host stays open until the test process ends: closing one lets Mono's WCF listener
    ' thread set a disposed wait handle, which kills the process.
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
        Using oService As New StrategyRunnerService(TimeSpan.FromMilliseconds(200), TimeSpan.FromSeconds(5))
            Dim oHost = StrategyRunnerService.Start(oService, oAddress)
            Dim oClient As New RunnerClient
            Dim oChannel As New StrategyRunnerServerChannel(New InstanceContext(oClient), New NetTcpBinding(SecurityMode.None), New EndpointAddress(oAddress))
            oClient.Channel = oChannel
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
                Thread.Sleep(7000)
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
