Option Explicit On

Imports DrasaDex

' The voting engine (goVote): the periods the profile analyses and its strategies.
<System.Runtime.InteropServices.Guid(IStrategyManager_GUID)>
Public Interface IStrategyManager
    ReadOnly Property NumPeriods() As Integer
    Default ReadOnly Property Period(ByVal nIndex As Integer) As CPeriod
    Default ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod
    ReadOnly Property NumStrategies() As Integer
    ReadOnly Property Strategy(ByVal nIndex As Integer) As String
    Function IsServerStrategy(ByVal sStrategy As String) As Boolean
    Function IsTimeFrameEnabledForStrategy(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
End Interface
