' Declares the manager that owns trade plans and templates across accounts and symbols and
' connects them to charts, orders, stops and trading tools. Most plan lookups and actions identify
' a plan by account, symbol, country, exchange and symbol type, passed in that order. Operations
' that can fail mostly return a Boolean and put the reason in a ByRef sError string. Templates are
' created, edited, saved, cached and listed here, and plans and templates are rebuilt from
' BinaryReader streams or cloned. The interface inherits IDisposable, so every implementation must
' supply Dispose, and whoever owns the manager should call it when finished.
Option Strict Off
Option Explicit On

Imports OpenTrading.OTSDK30
Imports OpenTrading.OTConstants30
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

<GuidAttribute("9FF88AAE-B42C-4C87-A9B6-06DBB84A64D7")> _
Public Interface ITradePlanManager
    Inherits IDisposable


    <GuidAttribute("2EA6F2B5-5E20-4790-9547-EFF8CD0431FE")> _
    Enum enuInvestmentMethod
        enuBasketPercOfBP = 0
        enuBasketDollar = 1
        enuSymbolDollar = 2
        enuSymbolPercOfBP = 3
    End Enum

    ''' <summary>
    ''' WriteOnly means callers can set this but cannot read it back through the interface. Because
    ''' it is typed as Object, any member access on it binds at run time under Option Strict Off.
    ''' </summary>
    WriteOnly Property BrokerageDB() As Object
    ReadOnly Property DefaultTemplate() As String
    ReadOnly Property FulcrumManager() As IFulcrumManager
    Function HasActiveTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function NumActiveTradeplans(ByVal sAccountName As String) As Integer
    ''' <summary>
    ''' The four arrays are ByRef, so the implementation may assign new arrays to the caller's
    ''' variables; read them only after the call returns, together with the Integer result.
    ''' </summary>
    Function ActiveTradeplanSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer
    Function ActiveTradePlan(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan
    Function ActiveTradePlanClone(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan
    Function TradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan
    ''' <summary>
    ''' The return type is ITradePlan.TypeTradePlanState, a type nested in ITradePlan, not the
    ''' ITradePlanState interface. fAdjuster is a Single.
    ''' </summary>
    Function TradePlanState(ByVal oDP As CNSDPBase, ByVal fAdjuster As Single) As ITradePlan.TypeTradePlanState
    ''' <summary>
    ''' The creation members differ in their inputs. This one takes an order action, a profile and
    ''' the bDragging and bAllowAutoTrade flags. The Auto and Fulcrum forms add a template, an
    ''' account and a quantity. FromChart takes a CTypePlaceOrderDetails. AutoEx works from symbol
    ''' and country alone, with no data object or exchange.
    ''' </summary>
    Function CreateTradePlan(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, ByVal bAllowAutoTrade As Boolean, ByRef sError As String) As Boolean
    Function CreateTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bApplyToPosition As Boolean, ByRef sError As String) As Boolean
    Function CreateTradePlanFromChart(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal oOrder As CTypePlaceOrderDetails, ByRef sError As String) As Boolean
    Function AddOrderToTradePlan(ByVal oDP As CNSDPBase, ByVal oOrder As CTypePlaceOrderDetails) As Boolean

    Function CreateTradePlanFromFulcrum(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bEdit As Boolean, ByRef sError As String) As Boolean
    Function CreateTradePlanAutoEx(ByVal sProfile As String, ByVal sTemplate As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByRef sError As String) As Boolean
    Function EditTradePlan(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, ByVal bAddStop As Boolean, ByRef sError As String) As Boolean
    Sub ClearCompletedPlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub CloseAnyEditSession()
    Function CompletedPlans(ByVal sAccountName As String, ByRef aoTradePlans() As ITradePlan) As Integer
    Function UnapplyTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean
    Function CloseAllTradePlans(ByRef sError As String) As Boolean
    Function CloseAllTradePlansInAccount(ByVal sAccount As String, ByRef sError As String) As Boolean
    Function CloseTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bUI As Boolean, ByRef sError As String) As Boolean
    ' template stuff
    Function EmptyTemplate() As ITradePlanTemplate

    Function CreateTemplate(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget, ByRef sError As String) As Boolean
    Function EditTemplate(ByVal sTemplate As String, ByVal bFulcrum As Boolean, ByRef sError As String) As Boolean

    'Doing this opaquely for commercial - not worth the hassle in Fulcrum promotion to add strategies to UI on this
    Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByVal bFulcrum As Boolean) As Boolean
    ''' <summary>
    ''' oTemplate and nEntryType are ByRef here, so the implementation can hand back a different
    ''' template object and entry type through the caller's variables. delAddParam is a delegate the
    ''' implementation can call back into.
    ''' </summary>
    Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType, ByVal sStrategyName As String, ByVal bFulcrum As Boolean, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal bBlockReadOnly As Boolean) As Boolean

    Function SaveTemplate(ByVal oTemplate As ITradePlanTemplate, ByRef sError As String) As Boolean
    Sub CacheTemplates()
    Sub UpdateTemplateInCache(ByVal sTemplateName As String, ByVal oTemplate As ITradePlanTemplate)
    ''' <summary>
    ''' TemplateNames and Templates each come in two overloads, one with no argument and one taking
    ''' an enuTemplateTarget.
    ''' </summary>
    Function TemplateNames() As List(Of String)
    Function TemplateNames(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of String)
    Function Templates() As List(Of ITradePlanTemplate)
    Function Templates(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of ITradePlanTemplate)

    ''' <summary>
    ''' AdjustOrder and ReplaceOrder both address an order by step, condition and order index; only
    ''' ReplaceOrder reports failure, through its Boolean result and sError.
    ''' </summary>
    Sub AdjustOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal dLevel As Double, ByVal bStopPrice As Boolean)
    Function ReplaceOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal dLevel As Double, ByVal bStopPrice As Boolean, ByRef sError As String) As Boolean
    Sub CancelOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nConditionIndex As Integer, ByVal nOrderIndex As Integer)
    ' trade plan stop management======================================================================================================
    Sub AdjustStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByVal fEntryLevel As Single, ByRef fThreshold As Single, ByRef fStopLevel As Single)
    ''' <summary>
    ''' fThreshold and fStopLevel are ByRef Single, so callers get the resulting levels back in the
    ''' variables they pass. If a caller passes a Double, it is narrowed to Single implicitly under
    ''' Option Strict Off and keeps only about seven significant digits.
    ''' </summary>
    Function ReplaceStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByVal fEntryLevel As Single, ByRef fThreshold As Single, ByRef fStopLevel As Single, ByRef sError As String) As Boolean
    Sub RemoveStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nStopIndex As Integer)
    Sub ShowStopDetails(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nStopIndex As Integer)

    Function TradePlanTemplate(ByVal sTemplateName As String) As ITradePlanTemplate
    ''' <summary>
    ''' One overload takes the full symbol key plus periodicity and compression; the next takes only
    ''' a symbol string.
    ''' </summary>
    Function LoadSignalTemplate(ByVal sProfile As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As ITradePlanTemplate
    Function LoadSignalTemplate(ByVal sSymbol As String) As ITradePlanTemplate

    Function TemplateFromBinary(ByVal oBin As System.IO.BinaryReader) As ITradePlanTemplate
    Function TradePlanFromBinary(ByVal oBin As System.IO.BinaryReader) As ITradePlan
    ''' <summary>
    ''' Unlike TradePlanFromBinary, this takes a sVersionFrom string alongside the reader.
    ''' </summary>
    Function TradePlanFromPriorBinary(ByVal oBin As System.IO.BinaryReader, ByVal sVersionFrom As String) As ITradePlan
    Function CloneTradePlan(ByVal oTradePlan As ITradePlan) As ITradePlan
    Function CloneTemplate(ByVal oTemplate As ITradePlanTemplate) As ITradePlanTemplate
    ' environment stuff
    Sub RemovePlansByAccount(ByVal sAccountName As String)
    Function ManageTemplates(ByVal bModal As Boolean, ByRef sError As String) As Boolean
    ' stuff that touches the trader's world
    Sub UpdateSDKCollections()
    ''' <summary>
    ''' DrawIntoBuffers, DrawBuffers, DestroyPlot, ChevronAreaWidth and GraphObject all take an
    ''' sChartID string, so calls for one chart must pass the same identifier.
    ''' </summary>
    Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String)
    Sub DrawBuffers(ByVal sChartID As String)
    Sub DestroyPlot(ByVal sChartID As String)
    Sub ProcessTradePlans(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Sub SynchTradePlans()
    Sub ClearVBAFolder()
    Sub InitTradeplans()
    ''' <summary>
    ''' A failure is reported in two forms: an ITradePlan.enuValidationError code in nError and text
    ''' in sError.
    ''' </summary>
    Function ValidateTradePlan(ByVal oTradePlan As ITradePlan, ByVal oOrderSupport As IOrderSupport, ByVal bValidateQuantity As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean

    ''' <summary>
    ''' oTradePlan is ByRef, here and in ApplyTradePlanToPosition, so the caller's variable may
    ''' refer to a different plan object after the call.
    ''' </summary>
    Sub TranslatePlan(ByRef oTradePlan As ITradePlan)
    Function ApplyTradePlanToPosition(ByVal oPositionMgr As IPositionManager, ByVal oDP As CNSDPBase, ByRef oTradePlan As ITradePlan) As Boolean
    Function ChevronAreaWidth(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As Integer
    Function GetPositionInfo(ByVal oTradePlan As ITradePlan, ByVal oDP As CNSDPBase) As List(Of CPositionInfo)

    Sub ShowTradeThrottle(ByVal dStartDate As Date, ByVal bBaseThrottle As Boolean, ByVal bReopen As Boolean)
    Sub StartLabSession()
    Sub ShowQuickTrade(ByVal oDP As CNSDPBase)
    Sub UpdateQuickTrade(ByVal oDP As CNSDPBase)

    Sub CloseTradeThrottle(ByVal bWarn As Boolean)
    Sub RefreshTradeThrottle(ByVal bUpdateMarketState As Boolean)
    Sub CloseThrottleTrades(ByVal bAllThrottleTrades As Boolean, ByVal sThrottleID As String, ByVal sAccount As String)
    ''' <summary>
    ''' Every array and name parameter is ByRef, so the implementation can replace the caller's
    ''' arrays.
    ''' </summary>
    Sub DisplayBasketUI(ByVal sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef asName() As String)
    Sub CloseBasket(ByVal bAllBaskets As Boolean, ByVal sBasket As String, ByVal sAccount As String)

    Function IsBasketTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean
    Function IsThrottleTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean
    Function GetBasketID(ByVal sBroker As String, ByVal oPosition As IPosition) As String
    Function GetThrottleID(ByVal sBroker As String, ByVal oPosition As IPosition) As String
    Sub SetGroupings(ByVal sBroker As String, ByVal colPositions As IPositionCollection)
    ''' <summary>
    ''' ReadOnly only stops callers from replacing the collection reference; they can still add and
    ''' remove entries. SortedList keys must be unique, and adding a duplicate key throws
    ''' ArgumentException.
    ''' </summary>
    ReadOnly Property ThrottleTrades() As SortedList(Of String, TypeThrottleTrade)

    Function UpdateOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean
    Function TradeIDs() As List(Of Long)

    Sub DumpOptionChain(ByVal oDP As COTDPBase, ByVal sPath As String, ByVal dDate As Date)

    Sub ShowOptionChain(ByVal oDP As COTDPBase, ByVal bAddOptionToSelectedGroup As Boolean, ByVal sGroup As String, ByVal sName As String, ByRef oWindowinfo As IWindowInfo)
    Function ShowOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean
    Sub CreateSpreadPlan(ByVal oTradePlan As ITradePlan, ByVal bTemplateStyle As Boolean)
    Function FindOptionPlan(ByVal oTemplate As ITradePlanTemplate, ByVal oDP As COTDPBase, ByVal nRec As Integer, ByVal bLong As Boolean, ByVal fInitialQuantity As Single, ByVal bAutoTrade As Boolean, ByVal bUpdateOptionsData As Boolean) As ITradePlan
    ''' <summary>
    ''' This takes the same SortedList(Of String, TypeThrottleTrade) type that ThrottleTrades
    ''' exposes.
    ''' </summary>
    Sub SubmitOmniFundsTrades(ByVal colTrades As SortedList(Of String, TypeThrottleTrade), ByVal bCloseTrades As Boolean, ByVal sTradePlan As String, ByVal bUseCustomThrottleID As Boolean)
    Sub SetChokeToOmniFundsTrades()
    ''' <summary>
    ''' Default lets callers write manager("chartID") instead of naming GraphObject.
    ''' </summary>
    Default ReadOnly Property GraphObject(ByVal sChartID As String) As CGraphBase
End Interface
