Option Explicit On

' Shared program-wide services: the busy cursor, the process-status window and the plottable factory.
Public Module modMain

    Public Delegate Function DelegateCreatePlottable(ByVal sClassName As String) As INSPlottable

    Public goMouse As INSMouse
    Public goProcess As IOTProcessStatus
    Public gdelCreatePlottable As DelegateCreatePlottable
    ' Hands a strategy-block plottable its stored block (026 PluginData of strategy blocks).
    Public Delegate Function DelegateLoadPlottableStrategyBlock(ByVal oPlottable As INSPlottable) As INSPlottable
    Public gdelLoadPlottableStrategyBlock As DelegateLoadPlottableStrategyBlock
    Public gbDebug As Boolean
    ' The main program's walk-forward and signal-watch engines, set at its start: 009's OT2016.CCtrl* objects forward to them.
    Public goOTWalkForward As IOTWalkForward
    Public goOTSignalWatch As IOTSignalWatch

End Module
