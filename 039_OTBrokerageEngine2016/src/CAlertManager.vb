Imports DrasaDex

' The engine's alert manager (CTesting.Initialize). Members no job calls yet throw.
Public Class CAlertManager
	Implements IAlertManager

	Private ReadOnly moDataManager As IDataManager
	Private ReadOnly moAnalyzeManager As IAnalyzeManager
	Private ReadOnly moOTUtility As IOTUtility
	Private ReadOnly msDBPath As String
	Private ReadOnly moAlerts As New List(Of IAlert)
	Private mfrmAlerts As OTBrokerageUI2016.frmAlerts

	Public Sub New(oDataManager As IDataManager, oAnalyzeManager As IAnalyzeManager, oOTUtility As IOTUtility, sDBPath As String)
		moDataManager = oDataManager : moAnalyzeManager = oAnalyzeManager : moOTUtility = oOTUtility : msDBPath = sDBPath
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
	End Sub

	' A price alert on the symbol's last trade at fPrice (the chart's Add Alert); its ID comes back in nAlertID.
	Public Function AddRegularAlert(oSymbol As INSSymbol, fPrice As Single, bChart As Boolean, ByRef nAlertID As Integer) As Boolean Implements IAlertManager.AddRegularAlert
		nAlertID = If(moAlerts.Count = 0, 1, moAlerts.Max(Function(o) o.AlertID) + 1)
		moAlerts.Add(New CAlert With {.AlertID = nAlertID, .Symbol = oSymbol.Symbol, .Country = oSymbol.Country, .Exchange = oSymbol.Exchange, .SymbolType = oSymbol.SymbolType,
			.Limit = fPrice, .RTField = IAlertManager.enuAlertType.ALERT_rtLast, .ShowChart = bChart, .DateCreated = Now})
		RefreshAlerts()
		Return True
	End Function
	Public Function AddGroupAlert(sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef nAlertID As Integer) As Boolean Implements IAlertManager.AddGroupAlert
		Throw New NotSupportedException()
	End Function
	Public Sub AddTrendlineAlert(oSymbol As INSSymbol, nPeriodicity As enuPeriodicity, nCompression As Short, dCreateDate As DateTime, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single, ByRef nAlertID As Integer, ByRef nRTField As IAlertManager.enuAlertType) Implements IAlertManager.AddTrendlineAlert
		Throw New NotSupportedException()
	End Sub
	Public Function AddTrendlineAlertEx(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, dCreationDate As DateTime, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single, nNumBands As Short, ByRef nAlertBand As Short, ByRef bPriceAbove As Boolean) As Integer Implements IAlertManager.AddTrendlineAlertEx
		Throw New NotSupportedException()
	End Function
	Public Sub EditAlert(nAlertID As Integer, ByRef nRTField As IAlertManager.enuAlertType, oSymbol As INSSymbol) Implements IAlertManager.EditAlert
		Throw New NotSupportedException()
	End Sub
	Public Sub EditTrendlineAlert(nAlertID As Integer, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single, nNumBands As Short, ByRef nAlertBand As Short, bAutoPriceCalc As Boolean, ByRef bPriceAbove As Boolean) Implements IAlertManager.EditTrendlineAlert
		Throw New NotSupportedException()
	End Sub
	Public Sub UpdateAlert(nAlertID As Integer, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single) Implements IAlertManager.UpdateAlert
		Throw New NotSupportedException()
	End Sub
	Public Sub RemoveAlert(nAlertID As Integer, bRemoveChart As Boolean) Implements IAlertManager.RemoveAlert
		moAlerts.RemoveAll(Function(o) o.AlertID = nAlertID)
		RefreshAlerts()
	End Sub
	' The alerts window (040) over the alerts this manager holds
	Public Sub ViewAlerts() Implements IAlertManager.ViewAlerts
		If mfrmAlerts Is Nothing OrElse mfrmAlerts.IsDisposed Then mfrmAlerts = New OTBrokerageUI2016.frmAlerts
		mfrmAlerts.ShowAlerts(moAlerts, Me)
	End Sub
	Private Sub RefreshAlerts()
		If mfrmAlerts IsNot Nothing AndAlso Not mfrmAlerts.IsDisposed AndAlso mfrmAlerts.Visible Then mfrmAlerts.ShowAlerts(moAlerts, Me)
	End Sub
	Public Sub HideAlerts() Implements IAlertManager.HideAlerts
		If mfrmAlerts IsNot Nothing Then mfrmAlerts.Close()
	End Sub
	Public Sub ImportAlerts(sPortfolioDBPath As String, sOTDBPath As String) Implements IAlertManager.ImportAlerts
		Throw New NotSupportedException()
	End Sub
End Class
