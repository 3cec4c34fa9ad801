Imports System.ServiceModel
Imports OmniVest
Imports StrategyRunner
Imports TELDAREL

' The TradeView window's side of its duplex session with the strategy-runner server (046); the session lasts one
' request (CBrokerManager.ShowTradeViewUI), so the server's calls back have nothing to update.
<CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Friend Class CTradeViewCallback
	Implements IStrategyRunnerServerCallback

	''' <summary>
	''' Each callback returns at once and touches no state, so the attribute's Multiple concurrency
	''' and its opting out of the UI synchronization context need no locking or marshaling here; a
	''' body added later would run on a WCF thread, not the window's.
	''' </summary>
	Public Sub AdminMessage(sMessage As String, format As String, displayMode As Integer) Implements IStrategyRunnerServerCallback.AdminMessage
	End Sub
	''' <summary>
	''' The reason and the manual-reconnect flag are dropped, so a lost session is neither reported
	''' nor retried from this side.
	''' </summary>
	Public Sub Disconnected(sReason As String, bManualReconnect As Boolean) Implements IStrategyRunnerServerCallback.Disconnected
	End Sub
	Public Sub HeartBeat() Implements IStrategyRunnerServerCallback.HeartBeat
	End Sub
	''' <summary>
	''' Field updates, account changes and strategy events below are discarded, so no list or cache
	''' here ever needs keeping in step with the server.
	''' </summary>
	Public Sub DataFieldsChanged(updates As List(Of SymbolDataFieldUpdates)) Implements IStrategyRunnerServerCallback.DataFieldsChanged
	End Sub
	Public Sub AccountUpdated(account As AccountInfo) Implements IStrategyRunnerServerCallback.AccountUpdated
	End Sub
	Public Sub StrategyUpdated(strategy As StrategyInfo) Implements IStrategyRunnerServerCallback.StrategyUpdated
	End Sub
	Public Sub StrategyAdded(strategy As StrategyInfo) Implements IStrategyRunnerServerCallback.StrategyAdded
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
