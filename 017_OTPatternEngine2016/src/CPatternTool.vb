Option Strict Off
Option Explicit On

' Debug > Pattern Manager Tool: the tool over the open profile reached through the walk-forward object.
Public Class CPatternTool

    Public Sub LoadPatternManager(ByVal oWalk As IOTWalkForward, ByVal oSignalWatch As IOTSignalWatch)
        Dim frm As New frmPatternTool(oWalk)
        frm.Show()
    End Sub

End Class
