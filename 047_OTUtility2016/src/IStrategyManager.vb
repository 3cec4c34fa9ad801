Option Explicit On

Imports DrasaDex

' The voting engine's list of the periods the profile analyses (goVote).
<System.Runtime.InteropServices.Guid(IStrategyManager_GUID)>
Public Interface IStrategyManager
    ReadOnly Property NumPeriods() As Integer
    Default ReadOnly Property Period(ByVal nIndex As Integer) As CPeriod
    Default ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod
End Interface
