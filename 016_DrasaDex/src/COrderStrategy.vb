Option Explicit On

' An order a strategy's signals make: the signal bar and date of its entry and exit, the fills,
' its trade plan steps and the DSS rank of its entry signal (NaN until ranked).
<System.Runtime.InteropServices.Guid(COrderStrategy_GUID)>
Public Class COrderStrategy
    Public bLong As Boolean
    Public nSigEntryRec As Integer
    Public nSigExitRec As Integer = -1
    Public dSigEntryDate As Date
    Public dSigExitDate As Date
    Public dEntryDate As Date
    Public dExitDate As Date
    Public fEntryPrice As Single
    Public fExitPrice As Single
    Public nExitExecution As Integer
    Public fEntrySignalRank As Single = Single.NaN
    Public aoOrderTradePlan() As COrderTradePlan
End Class

' One step (entry, scale or exit) of an order's trade plan.
<System.Runtime.InteropServices.Guid(COrderTradePlan_GUID)>
Public Class COrderTradePlan
    Public dDate As Date
End Class
