Option Explicit On
Option Strict On

' This library's own licence object (its ids are in modGUIDs). modMain declares goSecurity of this
' type; nothing in the library calls a member of it, so it has none. The program's licence checks
' live in the parts that call them.
Friend Class CSecurity
End Class
