' Declares control of a lab session for one account. The session starts at a date with a starting
' capital, can be continued and ended, and advances one bar at a time at a given periodicity and
' compression, with a bFastest flag. Its Show methods and Client match those of the game control,
' and inheriting IDisposable adds Dispose.
Option Explicit On
<System.Runtime.InteropServices.Guid("06D33044-CBA6-4D09-AE2A-19C1194D7686")>
Public Interface ILabControl
    Inherits IDisposable

    'UICOMPLETED
    Sub StartLabSession(ByVal sAccountName As String, ByVal dStartDate As Date, ByVal dStartingCapital As Double)

    'UICOMPLETED
    Sub ContinueLabSession()

    'UICOMPLETED
    Sub EndLabSession()

    'UICOMPLETED
    Sub AdvanceBar(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bFastest As Boolean)

    'UICOMPLETED
    Sub OmniFundsAutoTrade()


    'UICOMPLETED
    Sub ShowAccountInfo()

    'UICOMPLETED
    Sub ShowPositionInfo()

    'UICOMPLETED
    Sub ShowOrderInfo()

    'UICOMPLETED
    Sub ShowNotifications()


    'UICOMPLETED
    Sub EnableEliteAccount(ByVal nEliteAccountId As Integer, ByVal sEliteAccountName As String)


    'UICOMPLETED
    ReadOnly Property Client() As IBrokerClient


End Interface
