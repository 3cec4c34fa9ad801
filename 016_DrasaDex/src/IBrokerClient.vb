' Defines one broker connection: connecting and disconnecting, placing, replacing and cancelling
' orders, closing positions, managing accounts, and exposing the order, position, account and
' trade-plan collections behind them. Most of its Boolean operations also pass a message back
' through a ByRef sError string alongside the result. Listeners subscribe through Advise methods,
' each of which returns a handle string, and unsubscribe by passing that same handle to the
' matching Unadvise method.
Option Explicit On

<System.Runtime.InteropServices.Guid("80DF98D9-B6BD-4D69-972C-1D751892FD70")> _
Public Interface IBrokerClient
    Inherits IDisposable

#Region "Broker-Related Methods"

    ''' <summary>
    ''' Every connection setting arrives in one call. Besides sError, bUnrecoverableError is passed
    ''' ByRef so the implementation can flag a failure as unrecoverable separately from the message.
    ''' </summary>
    Function Connect(sUserID As String, sPassword As String, sBrokerName As String, sHost As String, nPort As Integer, nClientID As Integer, sToken As String, sTokenSecret As String, nTimeout As Integer, fMaxLeverage As Single, sForexSpotCode As String, sForexContributor As String, sPrimaryExchange As String, sDefaultCurrency As String, ByRef bUnrecoverableError As Boolean, ByRef sError As String) As Boolean
    Function Disconnect() As Boolean
    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    Function EditSettings() As Boolean
    Function OrderSupport() As DrasaDex.IOrderSupport

#End Region

#Region "Orders"

    ''' <summary>
    ''' Reports back in three ways: the Boolean return, a token through ByRef sOrderToken, and
    ''' aoOrdersToSubmit. Because aoOrdersToSubmit is ByRef, the implementation may replace the
    ''' caller's list, not just fill it.
    ''' </summary>
    Function PlaceOrder(oOrderDetails As CTypePlaceOrderDetails, ByRef sOrderToken As String, ByRef aoOrdersToSubmit As List(Of ITradePlanOrder)) As Boolean
    Function ReplaceOrder(sOrderNumber As String, oOrderDetails As DrasaDex.CTypePlaceOrderDetails, ByRef sError As String) As Boolean
    Function CancelOrder(sOrderNumber As String, ByRef sError As String) As Boolean
    ''' <summary>
    ''' Two overloads: this one also narrows the match by exchange and symbol type, while the next
    ''' matches on account, symbol and country only.
    ''' </summary>
    Function CancelOrders(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, ByRef sError As String) As Boolean
    Function CancelOrders(sAccountName As String, sSymbol As String, sCountry As String, ByRef sError As String) As Boolean
    ''' <summary>
    ''' Takes the same parameters as the first CancelOrders overload, but matches on the underlyer.
    ''' </summary>
    Function CancelOrdersByUnderlyer(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, ByRef sError As String) As Boolean
    Function CancelAllOrdersInAccount(sAccountName As String, ByRef sError As String) As Boolean

#End Region

#Region "Positions"

    Function CloseEntirePosition(sAccountName As String, sUnderlyer As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, bIgnoreCancelFailure As Boolean, ByRef sError As String) As Boolean
    Function CloseSubPosition(oSubPosition As IPosition, ByRef sError As String) As Boolean
    Function CloseAllPositionsInAccount(sAccountName As String, ByRef sError As String) As Boolean
    Function CloseLongPositionsInAccount(sAccountName As String, ByRef sError As String) As Boolean
    Function CloseShortPositionsInAccount(sAccountName As String, ByRef sError As String) As Boolean

#End Region

#Region "Accounts"

    Function CloseAllPositions(ByRef sError As String) As Boolean
    ''' <summary>
    ''' oCommissions is ByRef, so the caller may get back a different ICommissions object from the
    ''' one passed in.
    ''' </summary>
    Function AddAccount(sAccountName As String, sAccountNumber As String, dCash As Double, ByRef oCommissions As DrasaDex.ICommissions, dMargin As Double, bDefaultAccount As Boolean, dDate As Date, ByRef sError As String) As Boolean
    Function ResetAccount(sAccountName As String, ByRef sError As String) As Boolean
    Function SetDefaultAccount(sAccountName As String) As Boolean
    Function DeleteAccount(sAccountName As String, ByRef sError As String) As Boolean
    Function DeleteAllAccounts(ByRef sError As String) As Boolean

#End Region

#Region "Notifications"


#End Region

#Region "Paper Trading Stuff"
    Sub CloseManagers()
    ''' <summary>
    ''' Each Advise call returns a handle through ByRef sHandle. Keep it, because the matching
    ''' Unadvise takes only that handle, not the listener object.
    ''' </summary>
    Sub AdviseBrokerEvents(oNotify As IBrokerEventsNotify, ByRef sHandle As String)
    Sub UnadviseBrokerEvents(sHandle As String)
    Sub AdviseAccountEvents(oNotify As IAccountEventsNotify, ByRef sHandle As String)
    Sub UnadviseAccountEvents(sHandle As String)
    Sub AdviseOrderEvents(oNotify As IOrderEventsNotify, ByRef sHandle As String)
    Sub UnadviseOrderEvents(sHandle As String)
    Sub AdviseOrderNotificationEvents(oNotify As IOrderNotificationEventsNotify, ByRef sHandle As String)
    Sub UnadviseOrderNotificationEvents(sHandle As String)
    Sub AdvisePositionEvents(oNotify As IPositionEventsNotify, ByRef sHandle As String)
    Sub UnadvisePositionEvents(sHandle As String)
    Sub ImportPortfolio(sDBPath As String)
    Sub ShowNotifications()
    ''' <summary>
    ''' Lets a caller ask beforehand whether this client handles a given enuMode.
    ''' </summary>
    Function SupportedMode(nMode As enuMode) As Boolean
    Sub AddOpenNotification(oNotification As IOrderNotification)
    Sub ClearOpenNotifications(sAccountName As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType)

    Function ValidateTradePlan(oTradePlan As ITradePlan, ByRef sError As String) As Boolean

    Sub ProcessSymbolPortfolio(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short)
    Sub ProcessEntirePortfolio(nPeriodicity As enuPeriodicity, nCompression As Short)

    ''' <summary>
    ''' Allow querying for stop-loss and  profit target to see if it is safe to close a position (particularly by the trade angel)
    ''' </summary>
    Function SafeToClosePosition(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, ByRef sError As String) As Boolean

    Function GetBrokerSymbol(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As String
    Sub UpdateEquityCurve(sAccountName As String)

#End Region

#Region "Properties"

    ''' <summary>
    ''' This is the unique name (and hence header) for the component
    ''' </summary>
    ReadOnly Property Name() As String
    ReadOnly Property Broker() As String
    ReadOnly Property PaperBased() As Boolean
    ReadOnly Property AllowMultiLegOrders() As Boolean
    ReadOnly Property AllowNaked() As Boolean
    ReadOnly Property Connected() As Boolean
    ReadOnly Property DefaultAccount() As DrasaDex.IAccount
    ReadOnly Property AccountCollection() As DrasaDex.IAccountCollection
    ReadOnly Property OpenConfirmationCollection() As DrasaDex.IOrderCollection
    ReadOnly Property OpenOrderCollection() As DrasaDex.IOrderCollection
    ReadOnly Property HistConfirmationCollection() As DrasaDex.IOrderCollection
    ReadOnly Property HistOrderCollection() As DrasaDex.IOrderCollection
    ReadOnly Property OpenPositionCollection() As DrasaDex.IPositionCollection
    ReadOnly Property HistPositionCollection() As DrasaDex.IPositionHistCollection
    ReadOnly Property TradePlanManager() As DrasaDex.ITradePlanManager
    ReadOnly Property Country() As String
    ''' <summary>
    ''' These connection settings are read-only here. Connect is the member that takes them as
    ''' parameters.
    ''' </summary>
    ReadOnly Property UserID() As String
    ReadOnly Property Password() As String
    ReadOnly Property Timeout() As Integer
    ReadOnly Property Host() As String
    ReadOnly Property Port() As Integer
    ReadOnly Property ClientID() As Integer
    ReadOnly Property UsesSeperateHost() As Boolean
    ReadOnly Property UsesForexTranslation() As Boolean
    ReadOnly Property MaxLeverage() As Single
    ReadOnly Property ForexSpotCode() As String
    ReadOnly Property ForexContributor() As String

#End Region


End Interface
