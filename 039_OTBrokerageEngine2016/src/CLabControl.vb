Imports DrasaDex

' The lab-mode control over the "Paper-LabMode" paper client (CTesting.Initialize). Members no job calls yet throw.
Public Class CLabControl
	Implements ILabControl

	Private ReadOnly moDataManager As IDataManager
	Private ReadOnly moAnalyzeManager As IAnalyzeManager
	Private ReadOnly moOTUtility As IOTUtility
	Private ReadOnly moNotifyManager As CNotificationManager
	Private ReadOnly moAlertManager As IAlertManager
	Private ReadOnly moBrokerageDB As dao.Database

	Public Sub New(oDataManager As IDataManager, oAnalyzeManager As IAnalyzeManager, oClient As IBrokerClient, oOTUtility As IOTUtility, oNotifyManager As CNotificationManager, oAlertManager As IAlertManager, oBrokerageDB As dao.Database)
		' Same pattern as CGameControl: the ReadOnly auto-property Client is assigned here, and
		' everything else goes into read-only fields.
		moDataManager = oDataManager : moAnalyzeManager = oAnalyzeManager : Client = oClient : moOTUtility = oOTUtility
		moNotifyManager = oNotifyManager : moAlertManager = oAlertManager : moBrokerageDB = oBrokerageDB
	End Sub

	''' <summary>
	''' Nothing is released here; the client and database stay owned by CBrokerManager.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
	End Sub

	' A new session: the lab client's account opened afresh (the earlier session's records dropped) with the starting capital at the start date
	Public Sub StartLabSession(ByVal sAccountName As String, ByVal dStartDate As Date, ByVal dStartingCapital As Double) Implements ILabControl.StartLabSession
		Dim sError As String = ""
		' Deleting first means AddAccount starts from nothing. Whatever error text DeleteAccount
		' writes into sError is handed on to AddAccount's ByRef sError, and neither call's outcome
		' is returned.
		Client.DeleteAccount(sAccountName, sError)
		' Example: StartLabSession("Lab", start, 50000) deletes "Lab" and re-adds it with 50000
		' cash at the given start, where Initialize's paper account gets Now. The name is used for
		' both the first two arguments.
		Client.AddAccount(sAccountName, sAccountName, dStartingCapital, Nothing, 1, True, dStartDate, sError)
	End Sub
	''' <summary>
	''' Continuing and ending a session throw, so only StartLabSession works on the lab client.
	''' </summary>
	Public Sub ContinueLabSession() Implements ILabControl.ContinueLabSession
		Throw New NotSupportedException()
	End Sub
	Public Sub EndLabSession() Implements ILabControl.EndLabSession
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' Bars cannot be advanced; this throws before using the periodicity or compression.
	''' </summary>
	Public Sub AdvanceBar(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bFastest As Boolean) Implements ILabControl.AdvanceBar
		Throw New NotSupportedException()
	End Sub
	Public Sub OmniFundsAutoTrade() Implements ILabControl.OmniFundsAutoTrade
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowAccountInfo() Implements ILabControl.ShowAccountInfo
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowPositionInfo() Implements ILabControl.ShowPositionInfo
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowOrderInfo() Implements ILabControl.ShowOrderInfo
		Throw New NotSupportedException()
	End Sub
	Public Sub ShowNotifications() Implements ILabControl.ShowNotifications
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' Throws like the other Show and Elite members, which fits CBrokerManager never connecting to
	''' Elite.
	''' </summary>
	Public Sub EnableEliteAccount(ByVal nEliteAccountId As Integer, ByVal sEliteAccountName As String) Implements ILabControl.EnableEliteAccount
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' The "Paper-LabMode" client registered by CBrokerManager.Initialize; StartLabSession works
	''' through it.
	''' </summary>
	Public ReadOnly Property Client As IBrokerClient Implements ILabControl.Client
End Class
