Imports DrasaDex

Namespace Global.OTTradePlanEngine2016

	' The default trade-plan manager of the brokerage engine (CTesting.Initialize). Members no job calls yet throw.
	Public Class CTradePlanManager
		Implements ITradePlanManager

		Private ReadOnly moArgs() As Object

		Public Sub New(o1 As Object, o2 As Object, o3 As Object, oOTUtility As IOTUtility, o5 As Object, oThreadSynch As Form, oBrokerageDB As dao.Database, bDefault As Boolean)
			moArgs = {o1, o2, o3, oOTUtility, o5, oThreadSynch, oBrokerageDB, bDefault}
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub

		Public WriteOnly Property BrokerageDB() As Object Implements ITradePlanManager.BrokerageDB
			Set(value As Object)
				Throw New NotSupportedException()
			End Set
		End Property
		Public ReadOnly Property DefaultTemplate As String Implements ITradePlanManager.DefaultTemplate
		Public ReadOnly Property FulcrumManager As IFulcrumManager Implements ITradePlanManager.FulcrumManager
		Public Function HasActiveTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements ITradePlanManager.HasActiveTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function NumActiveTradeplans(ByVal sAccountName As String) As Integer Implements ITradePlanManager.NumActiveTradeplans
			Throw New NotSupportedException()
		End Function
		Public Function ActiveTradeplanSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements ITradePlanManager.ActiveTradeplanSymbols
			Throw New NotSupportedException()
		End Function
		Public Function ActiveTradePlan(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan Implements ITradePlanManager.ActiveTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function ActiveTradePlanClone(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan Implements ITradePlanManager.ActiveTradePlanClone
			Throw New NotSupportedException()
		End Function
		Public Function TradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan Implements ITradePlanManager.TradePlan
			Throw New NotSupportedException()
		End Function
		Public Function TradePlanState(ByVal oDP As CNSDPBase, ByVal fAdjuster As Single) As ITradePlan.TypeTradePlanState Implements ITradePlanManager.TradePlanState
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlan(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, ByVal bAllowAutoTrade As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bApplyToPosition As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanAuto
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlanFromChart(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal oOrder As CTypePlaceOrderDetails, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanFromChart
			Throw New NotSupportedException()
		End Function
		Public Function AddOrderToTradePlan(ByVal oDP As CNSDPBase, ByVal oOrder As CTypePlaceOrderDetails) As Boolean Implements ITradePlanManager.AddOrderToTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlanFromFulcrum(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bEdit As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanFromFulcrum
			Throw New NotSupportedException()
		End Function
		Public Function CreateTradePlanAutoEx(ByVal sProfile As String, ByVal sTemplate As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTradePlanAutoEx
			Throw New NotSupportedException()
		End Function
		Public Function EditTradePlan(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, ByVal bAddStop As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.EditTradePlan
			Throw New NotSupportedException()
		End Function
		Public Sub ClearCompletedPlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements ITradePlanManager.ClearCompletedPlan
			Throw New NotSupportedException()
		End Sub
		Public Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements ITradePlanManager.CloseEditSession
			Throw New NotSupportedException()
		End Sub
		Public Sub CloseAnyEditSession() Implements ITradePlanManager.CloseAnyEditSession
			Throw New NotSupportedException()
		End Sub
		Public Function CompletedPlans(ByVal sAccountName As String, ByRef aoTradePlans() As ITradePlan) As Integer Implements ITradePlanManager.CompletedPlans
			Throw New NotSupportedException()
		End Function
		Public Function UnapplyTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean Implements ITradePlanManager.UnapplyTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function CloseAllTradePlans(ByRef sError As String) As Boolean Implements ITradePlanManager.CloseAllTradePlans
			Throw New NotSupportedException()
		End Function
		Public Function CloseAllTradePlansInAccount(ByVal sAccount As String, ByRef sError As String) As Boolean Implements ITradePlanManager.CloseAllTradePlansInAccount
			Throw New NotSupportedException()
		End Function
		Public Function CloseTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bUI As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.CloseTradePlan
			Throw New NotSupportedException()
		End Function
		Public Function EmptyTemplate() As ITradePlanTemplate Implements ITradePlanManager.EmptyTemplate
			Throw New NotSupportedException()
		End Function
		Public Function CreateTemplate(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget, ByRef sError As String) As Boolean Implements ITradePlanManager.CreateTemplate
			Throw New NotSupportedException()
		End Function
		Public Function EditTemplate(ByVal sTemplate As String, ByVal bFulcrum As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.EditTemplate
			Throw New NotSupportedException()
		End Function
		Public Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByVal bFulcrum As Boolean) As Boolean Implements ITradePlanManager.EditTemplate
			Throw New NotSupportedException()
		End Function
		Public Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType, ByVal sStrategyName As String, ByVal bFulcrum As Boolean, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal bBlockReadOnly As Boolean) As Boolean Implements ITradePlanManager.EditTemplate
			Throw New NotSupportedException()
		End Function
		Public Function SaveTemplate(ByVal oTemplate As ITradePlanTemplate, ByRef sError As String) As Boolean Implements ITradePlanManager.SaveTemplate
			Throw New NotSupportedException()
		End Function
		Public Sub CacheTemplates() Implements ITradePlanManager.CacheTemplates
			Throw New NotSupportedException()
		End Sub
		Public Sub UpdateTemplateInCache(ByVal sTemplateName As String, ByVal oTemplate As ITradePlanTemplate) Implements ITradePlanManager.UpdateTemplateInCache
			Throw New NotSupportedException()
		End Sub
		Public Function TemplateNames() As List(Of String) Implements ITradePlanManager.TemplateNames
			Throw New NotSupportedException()
		End Function
		Public Function TemplateNames(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of String) Implements ITradePlanManager.TemplateNames
			Throw New NotSupportedException()
		End Function
		Public Function Templates() As List(Of ITradePlanTemplate) Implements ITradePlanManager.Templates
			Throw New NotSupportedException()
		End Function
		Public Function Templates(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of ITradePlanTemplate) Implements ITradePlanManager.Templates
			Throw New NotSupportedException()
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
			Throw New NotSupportedException()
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
			Throw New NotSupportedException()
		End Function
		Public Function CloneTemplate(ByVal oTemplate As ITradePlanTemplate) As ITradePlanTemplate Implements ITradePlanManager.CloneTemplate
			Throw New NotSupportedException()
		End Function
		Public Sub RemovePlansByAccount(ByVal sAccountName As String) Implements ITradePlanManager.RemovePlansByAccount
			Throw New NotSupportedException()
		End Sub
		Public Function ManageTemplates(ByVal bModal As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.ManageTemplates
			Throw New NotSupportedException()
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
			Throw New NotSupportedException()
		End Sub
		Public Sub SynchTradePlans() Implements ITradePlanManager.SynchTradePlans
			Throw New NotSupportedException()
		End Sub
		Public Sub ClearVBAFolder() Implements ITradePlanManager.ClearVBAFolder
			Throw New NotSupportedException()
		End Sub
		Public Sub InitTradeplans() Implements ITradePlanManager.InitTradeplans
			Throw New NotSupportedException()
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
