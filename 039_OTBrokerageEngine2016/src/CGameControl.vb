Imports DrasaDex

' The game-mode control over the "Paper-GameMode" paper client (CTesting.Initialize). Members no job calls yet throw.
Public Class CGameControl
	Implements IGameControl

	Private ReadOnly moDataManager As IDataManager
	Private ReadOnly moAnalyzeManager As IAnalyzeManager
	Private ReadOnly moOTUtility As IOTUtility
	Private ReadOnly moNotifyManager As CNotificationManager
	Private ReadOnly moBrokerageDB As dao.Database

	''' <summary>
	''' The Client parameter becomes the read-only auto-property; VB allows a ReadOnly auto-property
	''' to be assigned in the constructor, which the first line does.
	''' </summary>
	Public Sub New(oDataManager As IDataManager, oAnalyzeManager As IAnalyzeManager, oClient As IBrokerClient, oOTUtility As IOTUtility, oNotifyManager As CNotificationManager, oBrokerageDB As dao.Database)
		' CBrokerManager.Initialize passes its shared managers, the "Paper-GameMode" client and
		' the open brokerage database, all built earlier in that same call.
		moDataManager = oDataManager : moAnalyzeManager = oAnalyzeManager : Client = oClient : moOTUtility = oOTUtility
		moNotifyManager = oNotifyManager : moBrokerageDB = oBrokerageDB
	End Sub

	''' <summary>
	''' Nothing is released: the client, managers and database belong to CBrokerManager, which
	''' closes the database in its own Shutdown.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
	End Sub

	''' <summary>
	''' Starting a session throws before any value is stored, so AutoTPExecution and DefaultQuantity
	''' are not set from these arguments.
	''' </summary>
	Public Sub StartGameSession(ByVal dGameDate As Date, ByVal dStartingCapital As Double, ByVal fQuantity As Single, ByVal bAutoTPExecution As Boolean) Implements IGameControl.StartGameSession
		Throw New NotSupportedException()
	End Sub
	Public Sub EndGameSession() Implements IGameControl.EndGameSession
		Throw New NotSupportedException()
	End Sub
	Public Sub MakeDeposit(ByVal dDeposit As Double) Implements IGameControl.MakeDeposit
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' The five ByRef account values keep whatever the caller passed, since the method throws
	''' first.
	''' </summary>
	Public Sub GetAccountValues(ByRef dCash As Double, ByRef dLongs As Double, ByRef dShorts As Double, ByRef dMargin As Double, ByRef dEquity As Double) Implements IGameControl.GetAccountValues
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowEndResults(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IGameControl.ShowEndResults
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' The Show members throw; CBrokerManager's own ShowAccountInfo and ShowNotifications go to the
	''' portfolio window and the default client instead.
	''' </summary>
	Public Sub ShowAccountInfo() Implements IGameControl.ShowAccountInfo
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowPositionInfo() Implements IGameControl.ShowPositionInfo
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowOrderInfo() Implements IGameControl.ShowOrderInfo
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowNotifications() Implements IGameControl.ShowNotifications
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' Plain auto-properties: values are only stored and read back, with no side effects. They
	''' start as False and 0.
	''' </summary>
	Public Property AutoTPExecution As Boolean Implements IGameControl.AutoTPExecution
	Public Property DefaultQuantity As Single Implements IGameControl.DefaultQuantity
	Public ReadOnly Property GameModeAccountName As String Implements IGameControl.GameModeAccountName
	''' <summary>
	''' Keeps the client passed at construction; a later CBrokerManager.Initialize builds a new
	''' control with a new client instead of updating this one.
	''' </summary>
	Public ReadOnly Property Client As IBrokerClient Implements IGameControl.Client
End Class
