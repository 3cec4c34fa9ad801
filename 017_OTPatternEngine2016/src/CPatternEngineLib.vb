Option Strict Off
Option Explicit On

' The engine's entry (made at the program's start, 041 goPatternEngineLib): the licence object, the
' pattern manager over the pattern libraries, and the pattern tool.
Public Class CPatternEngineLib

    Public Sub New()
        goSecurity = New CSecurity
        goSecurity.Initialize()
        goPatternMgr = New CPatternManager
        goPatternTool = New CPatternTool
    End Sub

End Class
