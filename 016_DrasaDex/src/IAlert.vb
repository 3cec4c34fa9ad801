' Describes one alert: the symbol it watches, the periodicity and compression of its data, its
' trigger condition, how it is announced, and what happened when it fired. RTField and Status take
' their values from the enums nested in IAlertManager, so both interfaces share one definition of
' alert kinds and states.
Option Explicit On

<System.Runtime.InteropServices.Guid("AD5A812D-37B0-4F79-A3E9-37887560421D")> _
Public Interface IAlert

    Function Clone() As IAlert
    Sub CopyProperties(oAlertSource As IAlert)
    Sub Compile()
    Function IndicatorTriggered(bLong As Boolean, oDP As IOTDP, oIndicatorLib As CIndicatorLibBase) As Boolean


    Property AlertID() As Integer
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property Periodicity() As enuPeriodicity
    Property Compression() As Short
    Property Limit() As Single
    Property DirectionBelow() As Boolean
    Property RTField() As IAlertManager.enuAlertType
    Property Status() As IAlertManager.enuAlertStatus
    Property GTC() As Boolean
    Property Timeout() As Integer
    Property ShowChart() As Boolean
    Property DateCreated() As DateTime
    Property AlertType() As Integer
    Property WAVPath() As String
    Property PlayTimes() As Integer
    Property DateHit() As DateTime
    Property RTValueHit() As Single
    Property Trendline() As Boolean
    ''' <summary>
    ''' A trendline alert is given by two points, each a date paired with a price.
    ''' </summary>
    Property TrendlineDate1() As DateTime
    Property TrendlineDate2() As DateTime
    Property TrendlinePrice1() As Single
    Property TrendlinePrice2() As Single
    Property AlertSignalType() As Integer
    Property AlertSignalDirection() As enuSignalAlertDirections
    Property AlertAlwaysActive() As Boolean
    Property AlertPatterns() As String()
    Property Strategy() As String
    Property LongIndicator() As String
    Property ShortIndicator() As String

End Interface
