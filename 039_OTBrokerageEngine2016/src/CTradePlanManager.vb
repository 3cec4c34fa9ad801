Imports DrasaDex

Namespace Global.OTTradePlanEngine2016

	' The default trade-plan manager of the brokerage engine (CTesting.Initialize): the templates, kept in the brokerage
	' database, and the trade plans made from them, whose entry orders go to the account's broker. Members no job calls yet throw.
	Public Class CTradePlanManager
		Implements ITradePlanManager

		''' <summary>
		''' The table in the brokerage database that holds one row per template, with the five
		''' columns the BrokerageDB setter creates.
		''' </summary>
		Private Const TEMPLATES_TABLE As String = "TradePlanTemplates"

		''' <summary>
		''' Holds every constructor argument, in the order given.
		''' </summary>
		Private ReadOnly moArgs() As Object
		''' <summary>
		''' Set only through BrokerageDB; DeleteTemplate, SaveTemplate and CacheTemplates all need
		''' it set before they run.
		''' </summary>
		Private moDB As dao.Database
		''' <summary>
		''' Templates by name, sorted and keyed ignoring case, so "Swing" and "swing" are one entry
		''' and DefaultTemplate is the first name in this order.
		''' </summary>
		Private ReadOnly moTemplates As New SortedList(Of String, ITradePlanTemplate)(StringComparer.OrdinalIgnoreCase)
		''' <summary>
		''' All plans made, active and completed, in the order they were placed; several completed
		''' plans may share a key, but PlacePlan lets only one be active per account, symbol,
		''' country, exchange and type.
		''' </summary>
		Private ReadOnly moPlans As New List(Of CTradePlan)
		''' <summary>
		''' The trade plans window, made by ManageTemplates and refreshed after a plan is placed or
		''' closed; Nothing until it is first shown.
		''' </summary>
		Private mfrmTradePlans As frmTradePlans

		Public Sub New(o1 As Object, o2 As Object, o3 As Object, oOTUtility As IOTUtility, o5 As Object, oThreadSynch As Form, oBrokerageDB As dao.Database, bDefault As Boolean)
			moArgs = {o1, o2, o3, oOTUtility, o5, oThreadSynch, oBrokerageDB, bDefault}
			' Goes through the property setter, so building the manager also makes the templates
			' table when it is missing and reads the templates in.
			BrokerageDB = oBrokerageDB
		End Sub

		' The plans not yet closed, then the closed ones
		Public ReadOnly Property Plans(bCompleted As Boolean) As List(Of CTradePlan)
			Get
				' FindAll returns a new list in the order the plans were added, so callers may
				' walk it while plans change state.
				Return moPlans.FindAll(Function(o) o.Completed = bCompleted)
			End Get
		End Property

		Private Function FindPlan(sAccount As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, bCompleted As Boolean) As CTradePlan
			' Returns the first match in placement order; for active plans it is the only one,
			' since PlacePlan refuses a second.
			Return moPlans.Find(Function(o) o.Completed = bCompleted AndAlso o.Matches(sAccount, sSymbol, sCountry, sExchange, nSymbolType))
		End Function

		' The program's broker that holds the account (047 goBrokerManager)
		Private Shared Function BrokerOf(sAccount As String) As IBrokerClient
			' Clients are asked in the order the broker manager lists them; the first that holds
			' the account wins, and Nothing comes back when none does.
			For Each oClient As IBrokerClient In OTUtility2016.modUtilityMain.goBrokerManager.BrokerClients.Clients
				If oClient.AccountCollection.ContainsAccount(sAccount) Then Return oClient
			Next
			Return Nothing
		End Function

		' A plan from the template for the symbol in the account; its entry order goes to the account's broker.
		Private Function CreatePlan(sTemplate As String, sAccount As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, nEntryRec As Integer, dEntryPrice As Double, nOrderAction As IOrder.enuOrderAction, fQuantity As Single, ByRef sError As String) As Boolean
			' TryCast gives Nothing for a template of another class, which is then reported like a
			' missing one.
			Dim oTemplate As CTradePlanTemplate = TryCast(TradePlanTemplate(sTemplate), CTradePlanTemplate)
			If oTemplate Is Nothing Then sError = TL("There is no trade plan template '%1' (Edit > Trade Plans).", sTemplate) : Return False
			' A positive fQuantity overrides the template: 50 places 50, while 0 (as
			' CreateTradePlan passes) places the template's quantity, e.g. 100. Order type and
			' time in force always come from the template.
			Return PlacePlan(New CTypePlaceOrderDetails With {.sAccountName = sAccount, .sSymbol = sSymbol, .nPeriodicity = nPeriodicity, .nCompression = nCompression, .nOrderAction = nOrderAction,
				.nOrderType = oTemplate.OrderType, .nOrderTIF = oTemplate.OrderTIF, .fQuantity = If(fQuantity > 0, fQuantity, oTemplate.Quantity)}, oTemplate.TemplateName, sCountry, sExchange, nSymbolType, nEntryRec, dEntryPrice, sError)
		End Function

		Private Function PlacePlan(oOrder As CTypePlaceOrderDetails, sTemplate As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nEntryRec As Integer, dEntryPrice As Double, ByRef sError As String) As Boolean
			' At most one active plan per account, symbol, country, exchange and type; a closed
			' plan for the same key does not block a new one.
			If HasActiveTradePlan(oOrder.sAccountName, oOrder.sSymbol, sCountry, sExchange, nSymbolType) Then sError = TL("%1 already has an active trade plan in the account '%2'.", oOrder.sSymbol, oOrder.sAccountName) : Return False
			Dim oBroker As IBrokerClient = BrokerOf(oOrder.sAccountName)
			If oBroker Is Nothing Then sError = TL("No broker holds the account '%1'.", oOrder.sAccountName) : Return False
			Dim sToken As String = ""
			' The plan is recorded only after the broker takes the order, so a refused order
			' leaves no plan behind; PlaceOrder fills sToken by reference.
			If Not oBroker.PlaceOrder(oOrder, sToken, Nothing) Then sError = TL("The broker '%1' did not take the entry order (is it connected?).", oBroker.Name) : Return False
			moPlans.Add(New CTradePlan With {.Broker = oBroker.Name, .Account = oOrder.sAccountName, .Symbol = oOrder.sSymbol, .Country = sCountry, .Exchange = sExchange, .SymbolType = nSymbolType,
				.TemplateName = sTemplate, .EntryRec = nEntryRec, .EntryPrice = dEntryPrice, .Order = oOrder, .OrderToken = sToken})
			' IsDisposed covers a window the user has closed; the manager keeps the reference
			' until ManageTemplates makes a new one.
			If mfrmTradePlans IsNot Nothing AndAlso Not mfrmTradePlans.IsDisposed Then mfrmTradePlans.RefreshLists()
			Return True
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub

		Private Sub DeleteTemplate(sTemplate As String)
			' The name goes in as a query parameter, so quotes or brackets in it need no escaping.
			Dim qd As dao.QueryDef = moDB.CreateQueryDef("", "PARAMETERS [pName] TEXT(255); DELETE FROM [" & TEMPLATES_TABLE & "] WHERE [TemplateName] = [pName]")
			qd.Parameters(0).Value = sTemplate
			qd.Execute()
			' Keeps the cache in step with the table; Remove does nothing when the name is not
			' cached.
			moTemplates.Remove(sTemplate)
		End Sub

		' The database the templates are kept in (table TradePlanTemplates, made when missing); its templates are read in.
		Public WriteOnly Property BrokerageDB() As Object Implements ITradePlanManager.BrokerageDB
			Set(value As Object)
				' A value that is not a dao.Database makes CType throw; Nothing leaves the manager
				' without a database and skips the rest.
				moDB = CType(value, dao.Database)
				If moDB Is Nothing Then Return
				' Refreshes so that a table made or dropped since the database was opened is seen
				' by the check below.
				moDB.TableDefs.Refresh()
				' The table name is matched ignoring case.
				If Not moDB.TableDefs.Cast(Of dao.TableDef).Any(Function(td) String.Compare(td.Name, TEMPLATES_TABLE, True) = 0) Then
					moDB.Execute("CREATE TABLE [" & TEMPLATES_TABLE & "] ([TemplateName] TEXT(255), [Target] LONG, [Quantity] SINGLE, [OrderType] LONG, [OrderTIF] LONG)")
				End If
				' Reads the table's templates into the cache, replacing whatever was there.
				CacheTemplates()
			End Set
		End Property
		' The first template by name
		Public ReadOnly Property DefaultTemplate As String Implements ITradePlanManager.DefaultTemplate
			Get
				' Keys are sorted ignoring case, so of "beta" and "Alpha" this gives "Alpha"; with
				' no templates cached it gives an empty name, which CreatePlan then reports as no
				' such template.
				Return If(moTemplates.Count > 0, moTemplates.Keys(0), "")
			End Get
		End Property
		Public ReadOnly Property FulcrumManager As IFulcrumManager Implements ITradePlanManager.FulcrumManager
		Public Function HasActiveTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements ITradePlanManager.HasActiveTradePlan
			Return FindPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType, False) IsNot Nothing
		End Function
		Public Function NumActiveTradeplans(ByVal sAccountName As String) As Integer Implements ITradePlanManager.NumActiveTradeplans
			' Counts only active plans whose account matches ignoring case.
			Return Plans(False).FindAll(Function(o) String.Equals(o.Account, sAccountName, StringComparison.OrdinalIgnoreCase)).Count
		End Function
		Public Function ActiveTradeplanSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements ITradePlanManager.ActiveTradeplanSymbols
			Dim colPlans = Plans(False).FindAll(Function(o) String.Equals(o.Account, sAccountName, StringComparison.OrdinalIgnoreCase))
			' The four arrays are parallel: index i of each describes the same plan, in placement
			' order; with no active plans, all four are empty and 0 is returned.
			asSymbols = colPlans.Select(Function(o) o.Symbol).ToArray() : asCountries = colPlans.Select(Function(o) o.Country).ToArray()
			asExchanges = colPlans.Select(Function(o) o.Exchange).ToArray() : anSymbolTypes = colPlans.Select(Function(o) o.SymbolType).ToArray()
			Return colPlans.Count
		End Function
		Public Function ActiveTradePlan(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan Implements ITradePlanManager.ActiveTradePlan
			Return FindPlan(sAccountName, sSymbol, sCountry, sExchange, nSymbolType, False)
		End Function
		Public Function ActiveTradePlanClone(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan Implements ITradePlanManager.ActiveTradePlanClone
			' Returns Nothing when there is no active plan; otherwise a shallow copy whose
			' Completed flag can change without closing the real plan.
			Return FindPlan(sAccountName, sSymbol, sCountry, sExchange, nSymbolType, False)?.Clone()
		End Function
		Public Function TradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan Implements ITradePlanManager.TradePlan
			' Returns the active plan when there is one, else the first completed plan for the key
			' in placement order, else Nothing.
			Return If(FindPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType, False), FindPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType, True))
		End Function
		Public Function TradePlanState(ByVal oDP As CNSDPBase, ByVal fAdjuster As Single) As ITradePlan.TypeTradePlanState Implements ITradePlanManager.TradePlanState
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlan(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, ByVal bAllowAutoTrade As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlan
			' the default template in the default account of the program's default broker
			Dim oAccount As IAccount = OTUtility2016.modUtilityMain.goBrokerManager.DefaultBroker?.DefaultAccount
			' The ?. above turns a missing default broker into Nothing as well, so both cases end
			' here.
			If oAccount Is Nothing Then sError = TL("The default broker has no account.") : Return False
			' Uses the first template by name and passes fQuantity 0, so the template's own
			' quantity applies.
			Return CreateTradePlanAuto(oDP, nEntryRec, dEntryPrice, sProfile, DefaultTemplate, oAccount.AccountName, nOrderAction, 0, False, sError)
		End Function
		Public Function CreateTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bApplyToPosition As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanAuto
			' Symbol, country, exchange, type, periodicity and compression all come from oDP.
			Return CreatePlan(sTemplate, sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, nEntryRec, dEntryPrice, nOrderAction, fQuantity, sError)
		End Function
		Public Function CreateTradePlanFromChart(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal oOrder As CTypePlaceOrderDetails, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanFromChart
			' Places the caller's order as given, with no template and no quantity fallback; the
			' plan's TemplateName stays empty.
			Return PlacePlan(oOrder, "", oDP.Country, oDP.Exchange, oDP.SymbolType, nEntryRec, dEntryPrice, sError)
		End Function
		Public Function AddOrderToTradePlan(ByVal oDP As CNSDPBase, ByVal oOrder As CTypePlaceOrderDetails) As Boolean Implements ITradePlanManager.AddOrderToTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlanFromFulcrum(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bEdit As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanFromFulcrum
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlanAutoEx(ByVal sProfile As String, ByVal sTemplate As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanAutoEx
			' Without oDP, the rest is fixed: a stock with no exchange, daily bars of compression
			' 1, entry record -1 and price 0.
			Return CreatePlan(sTemplate, sAccountName, sSymbol, sCountry, "", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1, -1, 0, nOrderAction, fQuantity, sError)
		End Function
		Public Function EditTradePlan(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, ByVal bAddStop As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.EditTradePlan
			Throw New NotSupportedException()
		End Function
		Public Sub ClearCompletedPlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements ITradePlanManager.ClearCompletedPlan
			' Removes only completed plans for the key; an active one stays.
			moPlans.RemoveAll(Function(o) o.Completed AndAlso o.Matches(sAccount, sSymbol, sCountry, sExchange, nSymbolType))
		End Sub
		Public Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements ITradePlanManager.CloseEditSession
			' plans are edited in no session here
		End Sub
		Public Sub CloseAnyEditSession() Implements ITradePlanManager.CloseAnyEditSession
			' plans are edited in no session here
		End Sub
		Public Function CompletedPlans(ByVal sAccountName As String, ByRef aoTradePlans() As ITradePlan) As Integer Implements ITradePlanManager.CompletedPlans
			aoTradePlans = Plans(True).FindAll(Function(o) String.Equals(o.Account, sAccountName, StringComparison.OrdinalIgnoreCase)).ToArray()
			Return aoTradePlans.Length
		End Function
		Public Function UnapplyTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean Implements ITradePlanManager.UnapplyTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function CloseAllTradePlans(ByRef sError As String) As Boolean Implements ITradePlanManager.CloseAllTradePlans
			' Plans(False) is a copy made before the loop, so marking each plan completed does not
			' disturb the walk; sError keeps only the last failure, and True is returned
			' regardless.
			For Each o In Plans(False)
				CloseTradePlan(o.Account, o.Symbol, o.Country, o.Exchange, o.SymbolType, False, sError)
			Next
			Return True
		End Function
		Public Function CloseAllTradePlansInAccount(ByVal sAccount As String, ByRef sError As String) As Boolean Implements ITradePlanManager.CloseAllTradePlansInAccount
			' Works as CloseAllTradePlans does, limited to one account matched ignoring case.
			For Each o In Plans(False).FindAll(Function(p) String.Equals(p.Account, sAccount, StringComparison.OrdinalIgnoreCase))
				CloseTradePlan(o.Account, o.Symbol, o.Country, o.Exchange, o.SymbolType, False, sError)
			Next
			Return True
		End Function
		Public Function CloseTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bUI As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CloseTradePlan
			' the plan stops: it is completed and its entry order, while open, is cancelled at the broker
			Dim oPlan As CTradePlan = FindPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType, False)
			' Closing is refused for a key that has only completed plans.
			If oPlan Is Nothing Then sError = TL("%1 has no active trade plan in the account '%2'.", sSymbol, sAccount) : Return False
			' When no broker now holds the account, the cancel is skipped and the plan is still
			' marked completed; CancelOrder's result is not checked.
			BrokerOf(sAccount)?.CancelOrder(oPlan.OrderToken, "")
			' From here on, FindPlan and HasActiveTradePlan no longer see this plan as active, so
			' a new plan may be placed for its key.
			oPlan.Completed = True
			If mfrmTradePlans IsNot Nothing AndAlso Not mfrmTradePlans.IsDisposed Then mfrmTradePlans.RefreshLists()
			Return True
		End Function
		Public Function EmptyTemplate() As ITradePlanTemplate Implements ITradePlanManager.EmptyTemplate
			' A new template has an empty name, quantity 100 and a market day order.
			Return New CTradePlanTemplate
		End Function
		Public Function CreateTemplate(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTemplate
			Dim oTemplate As ITradePlanTemplate = New CTradePlanTemplate With {.Target = nTarget}
			' AndAlso saves only when the dialog returns True; a cancelled dialog returns False
			' with sError untouched.
			Return EditTemplate(oTemplate, False) AndAlso SaveTemplate(oTemplate, sError)
		End Function
		Public Function EditTemplate(ByVal sTemplate As String, ByVal bFulcrum As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.EditTemplate
			' Edits a shallow copy, so a cancelled dialog or failed save leaves the cached
			' template's own fields as they were.
			Dim oTemplate As ITradePlanTemplate = CloneTemplate(TradePlanTemplate(sTemplate))
			If oTemplate Is Nothing Then sError = TL("There is no trade plan template '%1'.", sTemplate) : Return False
			If Not EditTemplate(oTemplate, bFulcrum) Then Return False
			If Not SaveTemplate(oTemplate, sError) Then Return False
			' The old name is deleted only after the new one is saved, so a failed save keeps it.
			' Names equal ignoring case are skipped, because SaveTemplate already replaced that
			' row and deleting it would remove the one just saved.
			If String.Compare(oTemplate.TemplateName, sTemplate, True) <> 0 Then DeleteTemplate(sTemplate)
			Return True
		End Function
		Public Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByVal bFulcrum As Boolean) As Boolean Implements ITradePlanManager.EditTemplate
			' ByRef lets the dialog hand back a different template object.
			Return frmTradePlans.EditTemplate(oTemplate)
		End Function
		Public Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType, ByVal sStrategyName As String, ByVal bFulcrum As Boolean, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal bBlockReadOnly As Boolean) As Boolean Implements ITradePlanManager.EditTemplate
			Throw New NotSupportedException()
		End Function
		Public Function SaveTemplate(ByVal oTemplate As ITradePlanTemplate, ByRef sError As String) As Boolean Implements ITradePlanManager.SaveTemplate
			' a template replaces the one of its name
			Dim bOptionOrder As Boolean, nError As ITradePlan.enuValidationError
			' Validation runs with no order support; for a CTradePlanTemplate only the name and
			' quantity checks apply.
			If Not oTemplate.Validate(Nothing, bOptionOrder, nError, sError) Then Return False
			' Any other ITradePlanTemplate class makes this cast throw.
			Dim o As CTradePlanTemplate = CType(oTemplate, CTradePlanTemplate)
			' Delete then insert gives replace-by-name; DeleteTemplate also drops the cached
			' entry, which UpdateTemplateInCache puts back.
			DeleteTemplate(o.TemplateName)
			Dim qd As dao.QueryDef = moDB.CreateQueryDef("", "PARAMETERS [pName] TEXT(255), [pTarget] LONG, [pQuantity] SINGLE, [pOrderType] LONG, [pOrderTIF] LONG; " &
				"INSERT INTO [" & TEMPLATES_TABLE & "] ([TemplateName], [Target], [Quantity], [OrderType], [OrderTIF]) VALUES ([pName], [pTarget], [pQuantity], [pOrderType], [pOrderTIF])")
			' Parameters are filled by position, in the order of the PARAMETERS clause; the enums
			' are stored as their numbers in LONG columns.
			qd.Parameters(0).Value = o.TemplateName : qd.Parameters(1).Value = o.Target : qd.Parameters(2).Value = o.Quantity : qd.Parameters(3).Value = o.OrderType : qd.Parameters(4).Value = o.OrderTIF
			qd.Execute()
			UpdateTemplateInCache(o.TemplateName, o)
			Return True
		End Function
		Public Sub CacheTemplates() Implements ITradePlanManager.CacheTemplates
			' Clears the cache first, so templates dropped from the table leave the cache too.
			moTemplates.Clear()
			Dim rs As dao.Recordset = moDB.OpenRecordset("SELECT [TemplateName], [Target], [Quantity], [OrderType], [OrderTIF] FROM [" & TEMPLATES_TABLE & "]")
			Do While Not rs.EOF
				' The indexer adds or replaces, so of two rows whose names differ only in case,
				' the one read last stays.
				moTemplates(CStr(rs.Fields("TemplateName").Value)) = New CTradePlanTemplate With {.TemplateName = CStr(rs.Fields("TemplateName").Value), .Target = CType(CInt(rs.Fields("Target").Value), ITradePlanTemplate.enuTemplateTarget),
					.Quantity = CSng(rs.Fields("Quantity").Value), .OrderType = CType(CInt(rs.Fields("OrderType").Value), IOrder.enuOrderType), .OrderTIF = CType(CInt(rs.Fields("OrderTIF").Value), IOrder.enuTimeInForce)}
				rs.MoveNext()
			Loop
			rs.Close()
		End Sub
		Public Sub UpdateTemplateInCache(ByVal sTemplateName As String, ByVal oTemplate As ITradePlanTemplate) Implements ITradePlanManager.UpdateTemplateInCache
			' Adds or replaces; the key matches ignoring case.
			moTemplates(sTemplateName) = oTemplate
		End Sub
		Public Function TemplateNames() As List(Of String) Implements ITradePlanManager.TemplateNames
			' Returns a copy of the keys, in sorted order.
			Return New List(Of String)(moTemplates.Keys)
		End Function
		Public Function TemplateNames(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of String) Implements ITradePlanManager.TemplateNames
			' Returns only the names of templates with that target, in name order.
			Return Templates(nTarget).Select(Function(o) o.TemplateName).ToList()
		End Function
		Public Function Templates() As List(Of ITradePlanTemplate) Implements ITradePlanManager.Templates
			Return New List(Of ITradePlanTemplate)(moTemplates.Values)
		End Function
		Public Function Templates(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of ITradePlanTemplate) Implements ITradePlanManager.Templates
			' Filters by target and keeps name order.
			Return moTemplates.Values.Where(Function(o) o.Target = nTarget).ToList()
		End Function
		Public Sub AdjustOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal dLevel As Double, ByVal bStopPrice As Boolean) Implements ITradePlanManager.AdjustOrder
			Throw New NotSupportedException()
		End Sub
		Public Function ReplaceOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal dLevel As Double, ByVal bStopPrice As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.ReplaceOrder
			Throw New NotSupportedException()
		End Function
		Public Sub CancelOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nConditionIndex As Integer, ByVal nOrderIndex As Integer) Implements ITradePlanManager.CancelOrder
			Throw New NotSupportedException()
		End Sub
		Public Sub AdjustStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByVal fEntryLevel As Single, ByRef fThreshold As Single, ByRef fStopLevel As Single) Implements ITradePlanManager.AdjustStop
			Throw New NotSupportedException()
		End Sub
		Public Function ReplaceStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByVal fEntryLevel As Single, ByRef fThreshold As Single, ByRef fStopLevel As Single, ByRef sError As String) As Boolean Implements ITradePlanManager.ReplaceStop
			Throw New NotSupportedException()
		End Function
		Public Sub RemoveStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nStopIndex As Integer) Implements ITradePlanManager.RemoveStop
			Throw New NotSupportedException()
		End Sub
		Public Sub ShowStopDetails(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nStopIndex As Integer) Implements ITradePlanManager.ShowStopDetails
			Throw New NotSupportedException()
		End Sub
		Public Function TradePlanTemplate(ByVal sTemplateName As String) As ITradePlanTemplate Implements ITradePlanManager.TradePlanTemplate
			Dim oTemplate As ITradePlanTemplate = Nothing
			' SortedList rejects a Nothing key, so Nothing is looked up as an empty name; an
			' unknown name gives Nothing.
			moTemplates.TryGetValue(If(sTemplateName, ""), oTemplate)
			Return oTemplate
		End Function
		Public Function LoadSignalTemplate(ByVal sProfile As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As ITradePlanTemplate Implements ITradePlanManager.LoadSignalTemplate
			Throw New NotSupportedException()
		End Function
		Public Function LoadSignalTemplate(ByVal sSymbol As String) As ITradePlanTemplate Implements ITradePlanManager.LoadSignalTemplate
			Throw New NotSupportedException()
		End Function
		Public Function TemplateFromBinary(ByVal oBin As System.IO.BinaryReader) As ITradePlanTemplate Implements ITradePlanManager.TemplateFromBinary
			Throw New NotSupportedException()
		End Function
		Public Function TradePlanFromBinary(ByVal oBin As System.IO.BinaryReader) As ITradePlan Implements ITradePlanManager.TradePlanFromBinary
			Throw New NotSupportedException()
		End Function
		Public Function TradePlanFromPriorBinary(ByVal oBin As System.IO.BinaryReader, ByVal sVersionFrom As String) As ITradePlan Implements ITradePlanManager.TradePlanFromPriorBinary
			Throw New NotSupportedException()
		End Function
		Public Function CloneTradePlan(ByVal oTradePlan As ITradePlan) As ITradePlan Implements ITradePlanManager.CloneTradePlan
			' Only CTradePlan instances can be cloned here; any other ITradePlan makes the cast
			' throw.
			Return CType(oTradePlan, CTradePlan).Clone()
		End Function
		Public Function CloneTemplate(ByVal oTemplate As ITradePlanTemplate) As ITradePlanTemplate Implements ITradePlanManager.CloneTemplate
			' Nothing in gives Nothing out; otherwise this is a shallow copy from
			' CTradePlanTemplate.Clone.
			Return oTemplate?.Clone(Nothing, Nothing)
		End Function
		Public Sub RemovePlansByAccount(ByVal sAccountName As String) Implements ITradePlanManager.RemovePlansByAccount
			' Active and completed plans of the account go alike, and no order is cancelled at a
			' broker.
			moPlans.RemoveAll(Function(o) String.Equals(o.Account, sAccountName, StringComparison.OrdinalIgnoreCase))
		End Sub
		Public Function ManageTemplates(ByVal bModal As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.ManageTemplates
			' the trade plans window: the templates (new, edit) and the plans (close)
			If mfrmTradePlans Is Nothing OrElse mfrmTradePlans.IsDisposed Then mfrmTradePlans = New frmTradePlans(Me)
			mfrmTradePlans.RefreshLists()
			' Modal blocks until the window closes; in the single-line If both calls after Else
			' belong to the modeless case, which brings the window to the front.
			If bModal Then mfrmTradePlans.ShowDialog() Else mfrmTradePlans.Show() : mfrmTradePlans.BringToFront()
			Return True
		End Function
		Public Sub UpdateSDKCollections() Implements ITradePlanManager.UpdateSDKCollections
			Throw New NotSupportedException()
		End Sub
		Public Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String) Implements ITradePlanManager.DrawIntoBuffers
			Throw New NotSupportedException()
		End Sub
		Public Sub DrawBuffers(ByVal sChartID As String) Implements ITradePlanManager.DrawBuffers
			Throw New NotSupportedException()
		End Sub
		Public Sub DestroyPlot(ByVal sChartID As String) Implements ITradePlanManager.DestroyPlot
			Throw New NotSupportedException()
		End Sub
		Public Sub ProcessTradePlans(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements ITradePlanManager.ProcessTradePlans
			' a plan holds only its entry order, placed when it is made: nothing waits for a bar
		End Sub
		Public Sub SynchTradePlans() Implements ITradePlanManager.SynchTradePlans
			' a plan holds only its entry order, placed when it is made: nothing to bring in line
		End Sub
		Public Sub ClearVBAFolder() Implements ITradePlanManager.ClearVBAFolder
			Throw New NotSupportedException()
		End Sub
		Public Sub InitTradeplans() Implements ITradePlanManager.InitTradeplans
			' Rereads the templates from the database set through BrokerageDB.
			CacheTemplates()
		End Sub
		Public Function ValidateTradePlan(ByVal oTradePlan As ITradePlan, ByVal oOrderSupport As IOrderSupport, ByVal bValidateQuantity As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlanManager.ValidateTradePlan
			Throw New NotSupportedException()
		End Function
		Public Sub TranslatePlan(ByRef oTradePlan As ITradePlan) Implements ITradePlanManager.TranslatePlan
			Throw New NotSupportedException()
		End Sub
		Public Function ApplyTradePlanToPosition(ByVal oPositionMgr As IPositionManager, ByVal oDP As CNSDPBase, ByRef oTradePlan As ITradePlan) As Boolean Implements ITradePlanManager.ApplyTradePlanToPosition
			Throw New NotSupportedException()
		End Function
		Public Function ChevronAreaWidth(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As Integer Implements ITradePlanManager.ChevronAreaWidth
			Throw New NotSupportedException()
		End Function
		Public Function GetPositionInfo(ByVal oTradePlan As ITradePlan, ByVal oDP As CNSDPBase) As List(Of CPositionInfo) Implements ITradePlanManager.GetPositionInfo
			Throw New NotSupportedException()
		End Function
		Public Sub ShowTradeThrottle(ByVal dStartDate As Date, ByVal bBaseThrottle As Boolean, ByVal bReopen As Boolean) Implements ITradePlanManager.ShowTradeThrottle
			Throw New NotSupportedException()
		End Sub
		Public Sub StartLabSession() Implements ITradePlanManager.StartLabSession
			Throw New NotSupportedException()
		End Sub
		Public Sub ShowQuickTrade(ByVal oDP As CNSDPBase) Implements ITradePlanManager.ShowQuickTrade
			Throw New NotSupportedException()
		End Sub
		Public Sub UpdateQuickTrade(ByVal oDP As CNSDPBase) Implements ITradePlanManager.UpdateQuickTrade
			Throw New NotSupportedException()
		End Sub
		Public Sub CloseTradeThrottle(ByVal bWarn As Boolean) Implements ITradePlanManager.CloseTradeThrottle
			Throw New NotSupportedException()
		End Sub
		Public Sub RefreshTradeThrottle(ByVal bUpdateMarketState As Boolean) Implements ITradePlanManager.RefreshTradeThrottle
			Throw New NotSupportedException()
		End Sub
		Public Sub CloseThrottleTrades(ByVal bAllThrottleTrades As Boolean, ByVal sThrottleID As String, ByVal sAccount As String) Implements ITradePlanManager.CloseThrottleTrades
			Throw New NotSupportedException()
		End Sub
		Public Sub DisplayBasketUI(ByVal sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef asName() As String) Implements ITradePlanManager.DisplayBasketUI
			Throw New NotSupportedException()
		End Sub
		Public Sub CloseBasket(ByVal bAllBaskets As Boolean, ByVal sBasket As String, ByVal sAccount As String) Implements ITradePlanManager.CloseBasket
			Throw New NotSupportedException()
		End Sub
		Public Function IsBasketTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean Implements ITradePlanManager.IsBasketTrade
			Throw New NotSupportedException()
		End Function
		Public Function IsThrottleTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean Implements ITradePlanManager.IsThrottleTrade
			Throw New NotSupportedException()
		End Function
		Public Function GetBasketID(ByVal sBroker As String, ByVal oPosition As IPosition) As String Implements ITradePlanManager.GetBasketID
			Throw New NotSupportedException()
		End Function
		Public Function GetThrottleID(ByVal sBroker As String, ByVal oPosition As IPosition) As String Implements ITradePlanManager.GetThrottleID
			Throw New NotSupportedException()
		End Function
		Public Sub SetGroupings(ByVal sBroker As String, ByVal colPositions As IPositionCollection) Implements ITradePlanManager.SetGroupings
			Throw New NotSupportedException()
		End Sub
		Public ReadOnly Property ThrottleTrades As SortedList(Of String, TypeThrottleTrade) Implements ITradePlanManager.ThrottleTrades
		Public Function UpdateOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean Implements ITradePlanManager.UpdateOptionFinder
			Throw New NotSupportedException()
		End Function
		Public Function TradeIDs() As List(Of Long) Implements ITradePlanManager.TradeIDs
			Throw New NotSupportedException()
		End Function
		Public Sub DumpOptionChain(ByVal oDP As COTDPBase, ByVal sPath As String, ByVal dDate As Date) Implements ITradePlanManager.DumpOptionChain
			Throw New NotSupportedException()
		End Sub
		Public Sub ShowOptionChain(ByVal oDP As COTDPBase, ByVal bAddOptionToSelectedGroup As Boolean, ByVal sGroup As String, ByVal sName As String, ByRef oWindowinfo As IWindowInfo) Implements ITradePlanManager.ShowOptionChain
			Throw New NotSupportedException()
		End Sub
		Public Function ShowOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean Implements ITradePlanManager.ShowOptionFinder
			Throw New NotSupportedException()
		End Function
		Public Sub CreateSpreadPlan(ByVal oTradePlan As ITradePlan, ByVal bTemplateStyle As Boolean) Implements ITradePlanManager.CreateSpreadPlan
			Throw New NotSupportedException()
		End Sub
		Public Function FindOptionPlan(ByVal oTemplate As ITradePlanTemplate, ByVal oDP As COTDPBase, ByVal nRec As Integer, ByVal bLong As Boolean, ByVal fInitialQuantity As Single, ByVal bAutoTrade As Boolean, ByVal bUpdateOptionsData As Boolean) As ITradePlan Implements ITradePlanManager.FindOptionPlan
			Throw New NotSupportedException()
		End Function
		Public Sub SubmitOmniFundsTrades(ByVal colTrades As SortedList(Of String, TypeThrottleTrade), ByVal bCloseTrades As Boolean, ByVal sTradePlan As String, ByVal bUseCustomThrottleID As Boolean) Implements ITradePlanManager.SubmitOmniFundsTrades
			Throw New NotSupportedException()
		End Sub
		Public Sub SetChokeToOmniFundsTrades() Implements ITradePlanManager.SetChokeToOmniFundsTrades
			Throw New NotSupportedException()
		End Sub
		Public Default ReadOnly Property GraphObject(ByVal sChartID As String) As CGraphBase Implements ITradePlanManager.GraphObject
			Get
				Throw New NotSupportedException()
			End Get
		End Property
	End Class

End Namespace
