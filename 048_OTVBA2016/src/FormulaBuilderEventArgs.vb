Imports DrasaDex
Imports OTLanguage2016
Imports OTUtility2016
Imports OTVBAParser2016

''' <summary>
''' Formula details for listeners as plain public fields; unset string fields stay Nothing.
''' </summary>
Public Class FormulaBuilderEventArgs
    Inherits EventArgs

    Public FormulaText As String ' The formatted text, or the VBA
    Public Description As String ' The user description
    Public IsDirty As Boolean
    Public Symbol As String
    Public Timeframe As CPeriod
    Public UseCurrentSessionOnly As Boolean
    Public TradingSession As enuTradingSession
End Class
