Option Explicit On

' The results databases the analysis writes to (CGlobals.goDBResults/goDBResultsDSS) and small
' helpers callers use as modUtility.X.
Public Module modUtility

    Friend moDBResults As dao.Database
    Friend moDBResultsDSS As dao.Database

    ' The results databases as the parts name them unqualified (same as CGlobals.goDBResults/goDBResultsDSS).
    Public Function goDBResults() As dao.Database
        Return moDBResults
    End Function

    Public Function goDBResultsDSS() As dao.Database
        Return moDBResultsDSS
    End Function

    ' A typed IIf: TIIf(n > 0, n, 0).
    Public Function TIIf(Of T)(ByVal bCondition As Boolean, ByVal vTrue As T, ByVal vFalse As T) As T
        Return If(bCondition, vTrue, vFalse)
    End Function

End Module
