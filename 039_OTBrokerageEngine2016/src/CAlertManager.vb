Imports DrasaDex

' The engine's alert manager (CTesting.Initialize): the alerts, kept in the brokerage database (table Alerts, made when
' missing). Members no job calls yet throw.
Public Class CAlertManager
	Implements IAlertManager

	Private ReadOnly moDataManager As IDataManager
	Private ReadOnly moAnalyzeManager As IAnalyzeManager
	Private ReadOnly moOTUtility As IOTUtility
	''' <summary>
	''' Each database action opens the database from this path anew and closes it before returning,
	''' so no connection stays open between calls.
	''' </summary>
	Private ReadOnly msDBPath As String
	''' <summary>
	''' The alerts in memory. The constructor loads them from the table, and AddRegularAlert and
	''' RemoveAlert change both the list and the table.
	''' </summary>
	Private ReadOnly moAlerts As New List(Of IAlert)
	''' <summary>
	''' Created on first use by ViewAlerts, and created again once the form has been disposed.
	''' </summary>
	Private mfrmAlerts As OTBrokerageUI2016.frmAlerts
	Private Const ALERTS_TABLE As String = "Alerts"

	Public Sub New(oDataManager As IDataManager, oAnalyzeManager As IAnalyzeManager, oOTUtility As IOTUtility, sDBPath As String)
		moDataManager = oDataManager : moAnalyzeManager = oAnalyzeManager : moOTUtility = oOTUtility : msDBPath = sDBPath
		Dim oDB As dao.Database = OTUtility2016.goDBEngine().OpenDatabase(msDBPath)
		' Refreshing makes TableDefs show the tables currently in the file before checking whether
		' Alerts exists. The table name is compared case-insensitively.
		oDB.TableDefs.Refresh()
		If Not oDB.TableDefs.Cast(Of dao.TableDef).Any(Function(td) String.Compare(td.Name, ALERTS_TABLE, True) = 0) Then
			' The nine columns match the properties AddRegularAlert writes and this constructor
			' reads back.
			oDB.Execute("CREATE TABLE [" & ALERTS_TABLE & "] ([AlertID] LONG, [Symbol] TEXT(255), [Country] TEXT(255), [Exchange] TEXT(255), [SymbolType] LONG, [Limit] SINGLE, [RTField] LONG, [ShowChart] BIT, [DateCreated] DATETIME)")
		End If
		Dim rs As dao.Recordset = oDB.OpenRecordset("SELECT * FROM [" & ALERTS_TABLE & "]")
		Do While Not rs.EOF
			' Appending "" turns a Null text field into "". A Null in a numeric, bit or date
			' column makes its CInt, CSng, CBool or CDate throw, and the constructor throws with
			' it.
			moAlerts.Add(New CAlert With {.AlertID = CInt(rs.Fields("AlertID").Value), .Symbol = rs.Fields("Symbol").Value & "", .Country = rs.Fields("Country").Value & "", .Exchange = rs.Fields("Exchange").Value & "",
				.SymbolType = CType(CInt(rs.Fields("SymbolType").Value), enuSymbolType), .Limit = CSng(rs.Fields("Limit").Value), .RTField = CType(CInt(rs.Fields("RTField").Value), IAlertManager.enuAlertType),
				.ShowChart = CBool(rs.Fields("ShowChart").Value), .DateCreated = CDate(rs.Fields("DateCreated").Value)})
			rs.MoveNext()
		Loop
		rs.Close()
		oDB.Close()
	End Sub

	Private Sub Execute(sSQL As String, ParamArray avValues() As Object)
		Dim oDB As dao.Database = OTUtility2016.goDBEngine().OpenDatabase(msDBPath)
		' A QueryDef with an empty name is temporary and is not saved in the database. Values are
		' bound as parameters, so they are never spliced into the SQL text.
		Dim qd As dao.QueryDef = oDB.CreateQueryDef("", sSQL)
		For i As Integer = 0 To avValues.Length - 1
			' Parameters are bound by position: avValues(i) goes to the i-th name in the
			' PARAMETERS clause, so callers must pass values in the order that clause declares
			' them.
			qd.Parameters(i).Value = avValues(i)
		Next
		qd.Execute()
		oDB.Close()
	End Sub

	''' <summary>
	''' Holds nothing to release here, because every database access closes its database before
	''' returning.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
	End Sub

	' A price alert on the symbol's last trade at fPrice (the chart's Add Alert); its ID comes back in nAlertID.
	Public Function AddRegularAlert(oSymbol As INSSymbol, fPrice As Single, bChart As Boolean, ByRef nAlertID As Integer) As Boolean Implements IAlertManager.AddRegularAlert
		' The new ID is the highest ID plus one, or 1 when there are no alerts. For example, IDs 1
		' and 4 give 5. If alert 5 is then removed, the next new alert gets 5 again.
		nAlertID = If(moAlerts.Count = 0, 1, moAlerts.Max(Function(a) a.AlertID) + 1)
		Dim o As New CAlert With {.AlertID = nAlertID, .Symbol = oSymbol.Symbol, .Country = oSymbol.Country, .Exchange = oSymbol.Exchange, .SymbolType = oSymbol.SymbolType,
			.Limit = fPrice, .RTField = IAlertManager.enuAlertType.ALERT_rtLast, .ShowChart = bChart, .DateCreated = Now}
		' The list gains the alert before the INSERT runs, so an exception from the database
		' leaves the alert in memory but not in the table.
		moAlerts.Add(o)
		' The nine values follow the PARAMETERS order from pID to pCreated, with enum values
		' passed as-is to the LONG parameters.
		Execute("PARAMETERS [pID] LONG, [pSymbol] TEXT(255), [pCountry] TEXT(255), [pExchange] TEXT(255), [pType] LONG, [pLimit] SINGLE, [pField] LONG, [pChart] BIT, [pCreated] DATETIME; " &
			"INSERT INTO [" & ALERTS_TABLE & "] ([AlertID], [Symbol], [Country], [Exchange], [SymbolType], [Limit], [RTField], [ShowChart], [DateCreated]) VALUES ([pID], [pSymbol], [pCountry], [pExchange], [pType], [pLimit], [pField], [pChart], [pCreated])",
			o.AlertID, o.Symbol, o.Country, o.Exchange, o.SymbolType, o.Limit, o.RTField, o.ShowChart, o.DateCreated)
		RefreshAlerts()
		' Failures surface as exceptions, so whenever this method returns, it returns True.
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
		' Removes every alert with that ID from memory and every matching row from the table. An
		' unknown ID changes neither.
		moAlerts.RemoveAll(Function(o) o.AlertID = nAlertID)
		Execute("PARAMETERS [pID] LONG; DELETE FROM [" & ALERTS_TABLE & "] WHERE [AlertID] = [pID]", nAlertID)
		RefreshAlerts()
	End Sub
	' The alerts window (040) over the alerts this manager holds
	Public Sub ViewAlerts() Implements IAlertManager.ViewAlerts
		' Reuses the open window if there is one; otherwise a new window is created and shown the
		' current list.
		If mfrmAlerts Is Nothing OrElse mfrmAlerts.IsDisposed Then mfrmAlerts = New OTBrokerageUI2016.frmAlerts
		mfrmAlerts.ShowAlerts(moAlerts, Me)
	End Sub
	Private Sub RefreshAlerts()
		' Only a visible window is redrawn. A hidden window receives the current list on the next
		' ViewAlerts.
		If mfrmAlerts IsNot Nothing AndAlso Not mfrmAlerts.IsDisposed AndAlso mfrmAlerts.Visible Then mfrmAlerts.ShowAlerts(moAlerts, Me)
	End Sub
	Public Sub HideAlerts() Implements IAlertManager.HideAlerts
		' The window stays in the field after closing. ViewAlerts replaces it once it reports
		' IsDisposed.
		If mfrmAlerts IsNot Nothing Then mfrmAlerts.Close()
	End Sub
	Public Sub ImportAlerts(sPortfolioDBPath As String, sOTDBPath As String) Implements IAlertManager.ImportAlerts
		Throw New NotSupportedException()
	End Sub
End Class
