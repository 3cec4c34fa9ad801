Option Strict Off
Option Explicit On

' Debug > Pattern Manager Tool: takes the walk-forward and signal-watch objects made for it.
Public Class CPatternTool

    Private moWalk As IOTWalkForward
    Private moSignalWatch As IOTSignalWatch

    Public Sub LoadPatternManager(ByVal oWalk As IOTWalkForward, ByVal oSignalWatch As IOTSignalWatch)
        moWalk = oWalk
        moSignalWatch = oSignalWatch
    End Sub

End Class
