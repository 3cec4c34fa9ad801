' Exception helpers of the libraries: the innermost exception of a chain (a script's own error behind TargetInvocationException).
Public MustInherit Class CExceptionBase

    Public Shared Function GetInnerException(ByVal e As Exception) As Exception
        Do While e.InnerException IsNot Nothing
            e = e.InnerException
        Loop
        Return e
    End Function

End Class
