Option Explicit On

' Hidden form whose window handle, made on the thread that creates it, lets other threads hand
' calls over to that thread through Invoke.
Public Class frmThreadSynch
    Inherits Form

    Public Sub New()
        ShowInTaskbar = False
        CreateHandle()
    End Sub
End Class
