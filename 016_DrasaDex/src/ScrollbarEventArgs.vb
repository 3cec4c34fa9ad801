Option Explicit On

''' <summary>
''' Adds nothing to EventArgs, so such an event carries no data of its own.
''' </summary>
Public Class ScrollbarEventArgs
    Inherits EventArgs
End Class
