' Declares the callbacks a strategy-server subscriber receives when strategies are added or
' removed, change status or get new signals, each identified by its integer ID.
Imports System.Runtime.InteropServices

<Guid("EB3C9B98-4B6A-437D-BE1D-7BF7C78E7FC4")> _
Public Interface IStrategyRunnerSubscriber

    Sub StrategyAdded(nStrategyId As Integer)
    Sub StrategyRemoved(nStrategyId As Integer)
    Sub StrategyStatusChanged(nStrategyId As Integer, sStatus As String, sDetails As String)
    Sub StrategySignalsUpdated(nStrategyId As Integer)

End Interface
