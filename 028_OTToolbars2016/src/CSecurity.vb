Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

' The toolbar library's licence object (goSecurity). No licence store is read here, so every
' licensed toolbar is refused and the program runs as the express edition.
<Guid(CSecurityClassId)>
Friend Class CSecurity

    Public Sub Initialize()
    End Sub

    Public Function OTXpress() As Boolean
        Return True
    End Function

    Public Function AuthorizedPatterns() As Boolean
        Return False
    End Function
    Public Function AuthorizedCPRM3() As Boolean
        Return False
    End Function
    Public Function AuthorizedPRO() As Boolean
        Return False
    End Function
    Public Function AuthorizedBrokerage() As Boolean
        Return False
    End Function
    Public Function AuthorizedHotStrategyFinder() As Boolean
        Return False
    End Function
    Public Function AuthorizedSeasonality() As Boolean
        Return False
    End Function
    Public Function AuthorizedSeasonality2() As Boolean
        Return False
    End Function
    Public Function AuthorizedMoneyZone() As Boolean
        Return False
    End Function
    Public Function AuthorizedFulcrum() As Boolean
        Return False
    End Function
    Public Function AuthorizedFulcrumBlock() As Boolean
        Return False
    End Function
    Public Function AuthorizedOptionsModule() As Boolean
        Return False
    End Function
    Public Function AuthorizedDynamicTarget() As Boolean
        Return False
    End Function
    Public Function AuthorizedAdvancedCycleTrader() As Boolean
        Return False
    End Function
    Public Function AuthorizedTradeScope2() As Boolean
        Return False
    End Function

End Class
