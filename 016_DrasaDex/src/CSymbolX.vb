Option Explicit On

' One leg's symbol in a trade plan's simulation (041 frmTempOptionValidation, 049 CTradePlanData): the leg's
' contract (an option's own symbol, blank for the underlying), the underlying it trades on, its type and the
' profit figures it was set up with.
Public Class CSymbolX
    Public sContract As String
    Public sSymbol As String
    Public sCountry As String
    Public sExchange As String
    Public nSymbolType As enuSymbolType
    Public dPriceFactor As Double
    Public dMargin As Double
    Public dExchangeRate As Double
    Public nCurrencyIndicator As enuGlobalCurrencyIndicator

    Public Sub Initialize(ByVal sContract As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dPriceFactor As Double, ByVal dMargin As Double, ByVal dExchangeRate As Double, ByVal nCurrencyIndicator As enuGlobalCurrencyIndicator)
        Me.sContract = sContract
        Me.sSymbol = sSymbol
        Me.sCountry = sCountry
        Me.sExchange = sExchange
        Me.nSymbolType = nSymbolType
        Me.dPriceFactor = dPriceFactor
        Me.dMargin = dMargin
        Me.dExchangeRate = dExchangeRate
        Me.nCurrencyIndicator = nCurrencyIndicator
    End Sub
End Class
