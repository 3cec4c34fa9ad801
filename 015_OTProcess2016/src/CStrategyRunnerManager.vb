Option Strict Off
Option Explicit On

Imports System.ServiceModel
Imports DrasaDex
Imports StrategyRunner

' The program's client of the strategy-runner server: a duplex session (046's channel) at the program's
' StrategyRunnerServerAddress setting, logged in as the user, and the strategies the server lists (the user's own,
' those subscribed and those it announces since). A server that can't be reached or refuses lists none.
<ComClass(CStrategyRunnerManagerClassID, CStrategyRunnerManagerInterfaceID, CStrategyRunnerManagerEventsID)>
<CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class CStrategyRunnerManager
    Implements IStrategyRunnerManager, IStrategyRunnerServerCallback

    ''' <summary>
    ''' Initialize fills these. Connect called before Initialize logs in with empty strings.
    ''' </summary>
    Private msUser As String = ""
    Private msPassword As String = ""
    Private moChannel As StrategyRunnerServerChannel
    ' id -> name of every strategy the server lists, and of the user's own among them
    Private ReadOnly mcolListed As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' A subset of mcolListed. The lock on mcolListed guards both dictionaries, because the
    ''' server's callbacks change them on channel threads.
    ''' </summary>
    Private ReadOnly mcolMine As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' A null user or password becomes "", so the UTF-8 encoding in Connect never gets Nothing.
    ''' </summary>
    Public Sub Initialize(user As String, password As String) Implements IStrategyRunnerManager.Initialize
        msUser = If(user, "")
        msPassword = If(password, "")
    End Sub

    Public Sub Connect() Implements IStrategyRunnerManager.Connect
        ' Drops any earlier session and clears both lists first, so a repeated Connect starts
        ' over. A missing address setting then leaves the manager disconnected with nothing
        ' listed.
        Disconnect()
        Dim sAddress As String = System.Configuration.ConfigurationManager.AppSettings("StrategyRunnerServerAddress")
        If String.IsNullOrEmpty(sAddress) Then Exit Sub
        ' InstanceContext(Me) routes the server's callbacks to this object's private callback
        ' methods. The CallbackBehavior attribute lets them run at the same time on the channel's
        ' threads, which is why every dictionary access takes the lock.
        moChannel = New StrategyRunnerServerChannel(New InstanceContext(Me), New NetTcpBinding(SecurityMode.None), New EndpointAddress(sAddress))
        ' Mono's channel leaves a transaction of its own as the thread's ambient one, which every later database
        ' connection of the thread would join (and lock the others out): the thread gets its own back
        Dim oAmbient As Transactions.Transaction = Transactions.Transaction.Current
        Try
            Dim sVersion As String = OmniVest.ProtocolInfo.CurrentVersion.ToString()
            ' BeginLogin is passed straight to EndLogin, so the caller waits here until the server
            ' answers or the channel throws.
            Dim oLogin As OmniVest.LoginResult = moChannel.Server.EndLogin(moChannel.Server.BeginLogin(Text.Encoding.UTF8.GetBytes(msUser), Text.Encoding.UTF8.GetBytes(msPassword), msUser, PROJECT_NAMESPACE, GetType(CStrategyRunnerManager).Assembly.GetName().Version.ToString(), sVersion, sVersion, Environment.OSVersion.ToString(), False, "", Nothing, Nothing))
            ' A refused login leaves no channel and empty lists.
            If Not oLogin.Success Then Disconnect() : Exit Sub
            SyncLock mcolListed
                ' Owned strategies go into both dictionaries, subscribed ones only into
                ' mcolListed. An id found in both lists keeps the subscribed entry's name.
                For Each o As OmniVest.StrategyInfo In oLogin.StrategiesOwned
                    mcolMine(o.Id) = o.Name
                    mcolListed(o.Id) = o.Name
                Next
                For Each o As OmniVest.StrategyInfo In oLogin.StrategiesSubscribed
                    mcolListed(o.Id) = o.Name
                Next
            End SyncLock
        Catch ex As Exception When TypeOf ex Is CommunicationException OrElse TypeOf ex Is TimeoutException OrElse TypeOf ex Is Net.Sockets.SocketException
            ' Mono's channel that could not be made can't be aborted either
            If TypeOf ex Is Net.Sockets.SocketException Then moChannel = Nothing
            ' Aborts the half-made channel unless the line above cleared it, and empties the
            ' lists.
            Disconnect()
        Finally
            ' Runs after success, refusal or a caught failure alike, so the calling thread always
            ' leaves with the transaction it came in with.
            Transactions.Transaction.Current = oAmbient
        End Try
    End Sub

    ' Mono's graceful Close times out, so the session is dropped
    Public Sub Disconnect() Implements IStrategyRunnerManager.Disconnect
        If moChannel IsNot Nothing Then moChannel.Abort()
        moChannel = Nothing
        ' Once cleared, IsServerStrategy, StrategyId, MyStrategyExists and StrategyName report
        ' nothing until the next successful Connect.
        SyncLock mcolListed
            mcolListed.Clear()
            mcolMine.Clear()
        End SyncLock
    End Sub

    Public Function IsServerStrategy(sStrategy As String) As Boolean Implements IStrategyRunnerManager.IsServerStrategy
        ' A strategy listed under id 0 would also count as not being on the server.
        Return StrategyId(sStrategy) <> 0
    End Function

    ' 0 when the server lists no strategy of the name
    Public Function StrategyId(sStrategyName As String) As Integer Implements IStrategyRunnerManager.StrategyId
        SyncLock mcolListed
            ' FirstOrDefault on the dictionary yields a default pair with Key 0 when no name
            ' matches. For example, with {7: "Trend"} listed, "trend" gives 7 and "Other" gives 0.
            ' The name comparison ignores case; if two ids share a name, the first one enumerated
            ' wins.
            Return mcolListed.FirstOrDefault(Function(p) String.Equals(p.Value, sStrategyName, StringComparison.OrdinalIgnoreCase)).Key
        End SyncLock
    End Function

    Public Function MyStrategyExists(sStrategyName As String) As Boolean Implements IStrategyRunnerManager.MyStrategyExists
        SyncLock mcolListed
            ' ContainsValue uses the default string comparison, so here, unlike in StrategyId, the
            ' case must match exactly.
            Return mcolMine.ContainsValue(sStrategyName)
        End SyncLock
    End Function

    Public Function StrategyName(nStrategyId As Integer) As String Implements IStrategyRunnerManager.StrategyName
        SyncLock mcolListed
            ' An id the server doesn't list gives "", not an exception.
            Return If(mcolListed.ContainsKey(nStrategyId), mcolListed(nStrategyId), "")
        End SyncLock
    End Function

    ' The server's vote-line answer (046's VoteLineResult) carries no data, so no strategy has a server vote line here
    Public Function GetVoteLineData(strategyName As String, symbol As String, country As String, symbolType As enuSymbolType, periodicity As enuPeriodicity, compression As Short) As Byte() Implements IStrategyRunnerManager.GetVoteLineData
        Return Nothing
    End Function

#Region "The server's callbacks"
    ''' <summary>
    ''' A strategy announced later goes only into mcolListed, never mcolMine. A known id just gets
    ''' the new name.
    ''' </summary>
    Private Sub StrategyAdded(strategy As OmniVest.StrategyInfo) Implements IStrategyRunnerServerCallback.StrategyAdded
        SyncLock mcolListed
            mcolListed(strategy.Id) = strategy.Name
        End SyncLock
    End Sub
    ''' <summary>
    ''' Removing an id that isn't present does nothing.
    ''' </summary>
    Private Sub StrategyRemoved(strategyId As Integer) Implements IStrategyRunnerServerCallback.StrategyRemoved
        SyncLock mcolListed
            mcolListed.Remove(strategyId)
            mcolMine.Remove(strategyId)
        End SyncLock
    End Sub
    Private Sub Disconnected(sReason As String, bManualReconnect As Boolean) Implements IStrategyRunnerServerCallback.Disconnected
        ' The reason and the reconnect flag are ignored. The session and lists are dropped, and
        ' nothing here reconnects.
        Disconnect()
    End Sub
    Private Sub AdminMessage(sMessage As String, format As String, displayMode As Integer) Implements IStrategyRunnerServerCallback.AdminMessage
    End Sub
    ' The server's heartbeat is answered with ImAlive, which keeps the session open (the server closes an idle one); from
    ' a thread of its own, as the channel takes the answer's reply only once this callback has returned
    Private Sub HeartBeat() Implements IStrategyRunnerServerCallback.HeartBeat
        ' The channel is copied first, so a Disconnect that clears moChannel before the work item
        ' runs doesn't leave it with Nothing. The answer goes out on the channel that took the
        ' heartbeat.
        Dim oChannel As StrategyRunnerServerChannel = moChannel
        If oChannel IsNot Nothing Then Threading.ThreadPool.QueueUserWorkItem(Sub(o) ImAlive(oChannel))
    End Sub
    ''' <summary>
    ''' Shared, so it touches only the channel it is given and no state of the manager.
    ''' </summary>
    Private Shared Sub ImAlive(oChannel As StrategyRunnerServerChannel)
        ' The pool thread gets its ambient transaction restored, just as Connect does for its
        ' caller.
        Dim oAmbient As Transactions.Transaction = Transactions.Transaction.Current
        Try
            oChannel.Server.ImAlive()
        Catch ex As Exception When TypeOf ex Is CommunicationException OrElse TypeOf ex Is TimeoutException OrElse TypeOf ex Is Net.Sockets.SocketException
            ' the session was closed meanwhile
        Finally
            Transactions.Transaction.Current = oAmbient
        End Try
    End Sub
    ''' <summary>
    ''' This and the empty handlers that follow accept the server's notifications and ignore them.
    ''' </summary>
    Private Sub DataFieldsChanged(updates As List(Of TELDAREL.SymbolDataFieldUpdates)) Implements IStrategyRunnerServerCallback.DataFieldsChanged
    End Sub
    Private Sub AccountUpdated(account As OmniVest.AccountInfo) Implements IStrategyRunnerServerCallback.AccountUpdated
    End Sub
    Private Sub StrategyUpdated(strategy As OmniVest.StrategyInfo) Implements IStrategyRunnerServerCallback.StrategyUpdated
    End Sub
    Private Sub StrategyStatusChanged(strategyId As Integer, status As String, details As String) Implements IStrategyRunnerServerCallback.StrategyStatusChanged
    End Sub
    Private Sub StrategyRunProgress(strategyId As Integer, progress As Single) Implements IStrategyRunnerServerCallback.StrategyRunProgress
    End Sub
    Private Sub ChatMessage(chatMessage As DataTable) Implements IStrategyRunnerServerCallback.ChatMessage
    End Sub
    Private Sub TraderDataChanged(traderData As DataTable) Implements IStrategyRunnerServerCallback.TraderDataChanged
    End Sub
    Private Sub SymbolDataChanged(symbolData As DataTable) Implements IStrategyRunnerServerCallback.SymbolDataChanged
    End Sub
#End Region

#Region "Not called by any job yet"
    ''' <summary>
    ''' Each member in this region throws NotSupportedException, so a caller must not use any of
    ''' them on this manager.
    ''' </summary>
    Public Function SubscribeToStrategyNotifications(oSubscriber As IStrategyRunnerSubscriber) As Integer Implements IStrategyRunnerManager.SubscribeToStrategyNotifications
        Throw New NotSupportedException()
    End Function
    Public Sub UnsubscribeFromStrategyNotifications(nCookie As Integer) Implements IStrategyRunnerManager.UnsubscribeFromStrategyNotifications
        Throw New NotSupportedException()
    End Sub
    Public Function UploadStrategy(strategyPath As String, strategyName As String, sOmniVestStrategyName As String, sOmniVestPortfolioName As String, profilePath As String, vbaPath As String, uploadAllVBAFiles As Boolean, asUserSelectedFiles() As String, xmlStrategyInfo As String) As Integer Implements IStrategyRunnerManager.UploadStrategy
        Throw New NotSupportedException()
    End Function
    Public Function GetStrategiesInfo(ByRef atStrategies() As TypeStrategyRecord) As Integer Implements IStrategyRunnerManager.GetStrategiesInfo
        Throw New NotSupportedException()
    End Function
    Public Function GetStrategyInfo(nStrategyId As Integer, ByRef tStrategyInfo As TypeStrategyRecord) As Boolean Implements IStrategyRunnerManager.GetStrategyInfo
        Throw New NotSupportedException()
    End Function
    Public Function GetSignals(sStrategy As String, ByRef atSymbols() As tSymbol, ByRef anSignals() As Integer, ByRef dSignalsDate As DateTime) As Integer Implements IStrategyRunnerManager.GetSignals
        Throw New NotSupportedException()
    End Function
    Public Function UpdateSignals(sStrategy As String, dLastUpdated As DateTime, ByRef dNewSignalsDate As DateTime, ByRef atSymbols() As tSymbol, ByRef anSignals() As Integer, ByRef nNumSignals As Integer) As Boolean Implements IStrategyRunnerManager.UpdateSignals
        Throw New NotSupportedException()
    End Function
    Public Sub ServerSubscribeToStrategies(strategies As List(Of Integer)) Implements IStrategyRunnerManager.ServerSubscribeToStrategies
        Throw New NotSupportedException()
    End Sub
    Public Sub ServerUnsubscribeFromAllStrategies() Implements IStrategyRunnerManager.ServerUnsubscribeFromAllStrategies
        Throw New NotSupportedException()
    End Sub
#End Region

End Class
