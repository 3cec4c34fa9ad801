''' <summary>
''' Declares control of a game session. StartGameSession takes the game date, the starting capital,
''' a default quantity and an automatic execution flag, and EndGameSession ends the session.
''' GetAccountValues fills cash, longs, shorts, margin and equity through ByRef, and the Show
''' methods display account, position, order, notification and end-of-game information. Client
''' exposes the session's IBrokerClient, and inheriting IDisposable adds Dispose.
''' </summary>
<System.Runtime.InteropServices.Guid("B3758787-9E96-4D21-92AA-97B242747925")>
Public Interface IGameControl
    Inherits IDisposable

    'UICOMPLETED
    Sub StartGameSession(ByVal dGameDate As Date, ByVal dStartingCapital As Double, ByVal fQuantity As Single, ByVal bAutoTPExecution As Boolean)

    'UICOMPLETED
    Sub EndGameSession()

    'UICOMPLETED
    Sub MakeDeposit(ByVal dDeposit As Double)

    'UICOMPLETED
    Sub GetAccountValues(ByRef dCash As Double, ByRef dLongs As Double, ByRef dShorts As Double, ByRef dMargin As Double, ByRef dEquity As Double)

    'UICOMPLETED
    Sub ShowEndResults(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    'UICOMPLETED
    Sub ShowAccountInfo()

    'UICOMPLETED
    Sub ShowPositionInfo()

    'UICOMPLETED
    Sub ShowOrderInfo()

    'UICOMPLETED
    Sub ShowNotifications()


    'UICOMPLETED
    Property AutoTPExecution() As Boolean


    'UICOMPLETED
    Property DefaultQuantity() As Single


    'UICOMPLETED
    ReadOnly Property GameModeAccountName() As String


    'UICOMPLETED
    ReadOnly Property Client() As IBrokerClient


End Interface
