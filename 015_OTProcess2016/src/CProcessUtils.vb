Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' Helpers of the process objects and their callers (041's charts).
Public Class CProcessUtils

    ' The key a symbol is kept under in the analysis lists.
    Public Shared Function Key(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return UCase(sSymbol) & ";" & UCase(sCountry) & ";" & UCase(sExchange) & ";" & CInt(nSymbolType)
    End Function

    ' The market's trade date now, by the trade period (today without one).
    Public Shared Function GetMarketDateTP(ByVal oTP As INSTradePeriodPC) As Date
        If oTP Is Nothing Then Return goGlobals.OT_Now.Date
        Return oTP.MakeTradeDate(goGlobals.OT_Now)
    End Function

End Class

Friend Module modProcessUtils

    Private moConditionsMgr As New CConditionManager
    Private moConditionsMgrDSS As New CConditionManager

    ' The conditions the regular and the DSS voting signals are read with.
    Friend Function goConditionsMgr() As CConditionManager
        Return moConditionsMgr
    End Function

    Friend Function goConditionsMgrDSS() As CConditionManager
        Return moConditionsMgrDSS
    End Function

    ' A problem worth keeping in the log that is not an exception.
    Friend Sub Report(ByVal sMessage As String)
        Log("{0}", sMessage)
    End Sub

End Module
