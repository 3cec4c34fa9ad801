Option Explicit On

' The results databases the analysis writes to (CGlobals.goDBResults/goDBResultsDSS) and small
' helpers callers use as modUtility.X.
Public Module modUtility

    Friend moDBResults As dao.Database
    Friend moDBResultsDSS As dao.Database

    ' A typed IIf: TIIf(n > 0, n, 0).
    Public Function TIIf(Of T)(ByVal bCondition As Boolean, ByVal vTrue As T, ByVal vFalse As T) As T
        Return If(bCondition, vTrue, vFalse)
    End Function

End Module
