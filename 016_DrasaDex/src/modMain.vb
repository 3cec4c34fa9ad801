Option Explicit On

' Shared program-wide services: the busy cursor, the process-status window and the plottable factory.
Public Module modMain

    Public Delegate Function DelegateCreatePlottable(ByVal sClassName As String) As INSPlottable

    Public goMouse As INSMouse
    Public goProcess As IOTProcessStatus
    Public gdelCreatePlottable As DelegateCreatePlottable
    Public gbDebug As Boolean

End Module
