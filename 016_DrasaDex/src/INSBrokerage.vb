' Declares the brokerage front end, where brokers and accounts are named by strings and an
' instrument by symbol, country, exchange and symbol type. The two CreateTradePlan methods name
' the instrument by symbol and country alone and build a plan from a template and an order action;
' only CreateTradePlan takes a quantity. Each method that takes a ByRef sError returns a Boolean
' and can hand back a message through sError. BrokerList, AccountNames, OpenOrders and the Symbols
' methods fill arrays through ByRef and return an Integer, and the Symbols methods fill four
' parallel arrays. The Num methods return counts per broker and account.
Option Explicit On

''' <summary>
''' The Guid fixes the COM identity of this broad contract, so changing it or reordering its members
''' can break COM clients built against it. AddAccount takes its ICommissions ByRef, so the
''' implementer can replace the caller's reference, and TradeplanState returns the
''' ITradePlan.TypeTradePlanState structure by value for an instrument and timeframe under a broker
''' and account.
''' </summary>
<System.Runtime.InteropServices.Guid("FB270E98-33D6-436F-9D27-C1192E19200E")>
    Public Interface INSBrokerage

    'UICOMPLETED
    Function BrokerList(ByRef asBrokers() As String) As Integer

    'UICOMPLETED
    Function SetDefaultBroker(ByVal sBroker As String, ByVal sAccountName As String, ByRef sError As String) As Boolean

    'UICOMPLETED
    Function BrokerageDBPath() As String

    'UICOMPLETED
    Function Connected(ByVal sBroker As String) As Boolean

    'UICOMPLETED
    Function CloseTradePlan(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean

    'UICOMPLETED
    Function CloseAllTradePlansInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    'UICOMPLETED
    Function CloseAllTradePlans(ByRef sError As String) As Boolean


    'UICOMPLETED
    Function CreateTradePlan(ByVal sBroker As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByRef sError As String) As Boolean


    'UICOMPLETED
    Function CreateTradePlanEx(ByVal sBroker As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal nOrderAction As IOrder.enuOrderAction, ByRef sError As String) As Boolean

    'UICOMPLETED
    Function Account(ByVal sBroker As String, ByVal sAccountName As String) As IAccount

    'UICOMPLETED
    Function AddAccount(ByVal sBroker As String, ByVal sAccountName As String, ByVal sAccountNumber As String, ByVal dCash As Double, ByRef tCommissions As ICommissions, ByVal dMargin As Double, ByVal bDefaultAccount As Boolean, ByRef sError As String) As Boolean

    'UICOMPLETED
    Function DeleteAccount(ByVal sBroker As String, ByVal sAccountName As String, ByRef sError As String) As Boolean

    'UICOMPLETED
    Function ResetAccount(ByVal sBroker As String, ByVal sAccountName As String, ByRef sError As String) As Boolean

    'UICOMPLETED
    Function OpenOrders(ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef aoOpenOrders() As IOrder) As Integer

    'UICOMPLETED
    Function OpenPosition(ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IPositionManager

    'UICOMPLETED
    Function ActiveTradeplan(ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan

    'UICOMPLETED
    Function ActiveTradeplanSymbols(ByVal sBroker As String, ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    'UICOMPLETED
    Function AccountNames(ByVal sBroker As String, ByRef asAccountNames() As String) As Integer

    'UICOMPLETED
    Function OpenPositionSymbols(ByVal sBroker As String, ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    'UICOMPLETED
    Function OpenOrderSymbols(ByVal sBroker As String, ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    'UICOMPLETED
    Function NumActiveTradeplans(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    'UICOMPLETED
    Function NumOpenPositions(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    'UICOMPLETED
    Function NumOpenOrders(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    'UICOMPLETED
    Function NumPositionsLong(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    'UICOMPLETED
    Function NumPositionsActive(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    'UICOMPLETED
    Function NumPositionsPending(ByVal sBroker As String, ByVal sAccountName As String) As Integer

    'UICOMPLETED
    Function DefaultAccount(ByVal sBroker As String) As String

    'UICOMPLETED
    Function DefaultRoute(ByVal sBroker As String) As String

    'UICOMPLETED
    Sub ShowPositions(ByVal sBroker As String)

    'UICOMPLETED
    Function TradeplanState(ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As ITradePlan.TypeTradePlanState

    'UICOMPLETED
    ReadOnly Property CurrentBroker() As String

End Interface
