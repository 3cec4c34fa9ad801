Option Explicit On

' Where the program runs from.
Public Module modAppUtils

    ' The program's folder, without a trailing separator.
    Public Function AppPath() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Function

End Module
