Option Strict On
Option Explicit On

''' <summary>
''' The security helper that modGlobals creates as goSecurity; the program calls none of its
''' members.
''' </summary>
Public Class CSecurityEx
End Class
