Option Explicit On

' The conditions the voting signals refer to; handed with the signals when they are written and
' read back (regular and DSS analyses each have one).
Public Class CConditionManager
End Class
