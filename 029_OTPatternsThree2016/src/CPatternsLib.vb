Option Strict Off
Option Explicit On

' The library's error-log entry, as the patterns library (013) has it.
Public Class CPatternsLib
    Inherits VallaLor.CPatternsLib
End Class
