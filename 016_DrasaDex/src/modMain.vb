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

End Module
