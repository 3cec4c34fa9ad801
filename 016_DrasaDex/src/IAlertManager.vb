' Creates, edits, removes, shows and imports alerts, each identified by an integer alert ID. The
' Add methods hand that ID back through ByRef parameters, except AddTrendlineAlertEx, which
' returns an Integer. The nested enums define alert kinds and lifecycle states, which IAlert also
' uses.
Option Explicit On

<System.Runtime.InteropServices.Guid("1C4304FD-05D8-4E14-92F2-87C127D0D780")> _
Public Interface IAlertManager
    Inherits IDisposable

#Region "Enumerators"

    ''' <summary>
    ''' Every value is fixed explicitly rather than by position. Negative values are the signal,
    ''' pattern and indicator kinds, and positive values are the real-time field kinds. The positive
    ''' values skip numbers and do not follow declaration order: TradeSize is 10, but Volume,
    ''' declared after it, is 8. Code must therefore use the names or these exact numbers.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("1DF2E2E4-8707-4EB9-AC07-F1E957E08366")> _
    Enum enuAlertType
        ALERT_IndicatorByGroup = -9
        ALERT_IndicatorAnySymbol = -8
        ALERT_Indicator = -7
        ALERT_NewPatternByGroup = -6
        ALERT_NewSignalByGroup = -5
        ALERT_NewPatternAnySymbol = -4
        ALERT_NewPattern = -3
        ALERT_NewSignalAnySymbol = -2
        ALERT_NewSignal = -1
        ALERT_rtOpen = 1
        ALERT_rtHigh = 2
        ALERT_rtLow = 3
        ALERT_rtLast = 4
        ALERT_rtPrevClose = 5
        ALERT_rtBid = 6
        ALERT_rtAsk = 7
        ALERT_rtBidSize = 11
        ALERT_rtAskSize = 12
        ALERT_rtTradeSize = 10
        ALERT_rtVolume = 8
        ALERT_rtOpenInt = 9
        ALERT_rt52WeekHigh = 16
        ALERT_rt52WeekLow = 17
        ALERT_rtNet = 18
        ALERT_rtNetPct = 19
    End Enum

    ''' <summary>
    ''' There are no explicit values, so Alert_Active is 0, Alert_Triggered is 1 and Alert_Expired
    ''' is 2. A status left at its default reads as Active.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("C9CDC854-F4CA-4FB4-B421-1A90244BDD9B")> _
    Enum enuAlertStatus
        Alert_Active
        Alert_Triggered
        Alert_Expired
    End Enum

#End Region

    Function AddRegularAlert(oSymbol As INSSymbol, fPrice As Single, bChart As Boolean, ByRef nAlertID As Integer) As Boolean
    Function AddGroupAlert(sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef nAlertID As Integer) As Boolean
    Sub AddTrendlineAlert(oSymbol As INSSymbol, nPeriodicity As enuPeriodicity, nCompression As Short, dCreateDate As DateTime, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single, ByRef nAlertID As Integer, ByRef nRTField As enuAlertType)
    Function AddTrendlineAlertEx(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, dCreationDate As DateTime, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single, nNumBands As Short, ByRef nAlertBand As Short, ByRef bPriceAbove As Boolean) As Integer
    Sub EditAlert(nAlertID As Integer, ByRef nRTField As enuAlertType, oSymbol As INSSymbol)
    Sub EditTrendlineAlert(nAlertID As Integer, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single, nNumBands As Short, ByRef nAlertBand As Short, bAutoPriceCalc As Boolean, ByRef bPriceAbove As Boolean)
    Sub UpdateAlert(nAlertID As Integer, dX1 As DateTime, fY1 As Single, dX2 As DateTime, fY2 As Single)
    Sub RemoveAlert(nAlertID As Integer, bRemoveChart As Boolean)
    Sub ViewAlerts()
    Sub HideAlerts()
    Sub ImportAlerts(sPortfolioDBPath As String, sOTDBPath As String)


End Interface
