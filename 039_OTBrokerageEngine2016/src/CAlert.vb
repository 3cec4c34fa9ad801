Imports DrasaDex

' One alert the alert manager holds (IAlert): a symbol's price level and what became of it. Members no job calls yet throw.
Public Class CAlert
	Implements IAlert

	Public Function Clone() As IAlert Implements IAlert.Clone
		' MemberwiseClone is shallow: the clone shares the AlertPatterns array with the original,
		' so changing an element of it in one changes it in both.
		Return CType(MemberwiseClone(), IAlert)
	End Function
	Public Sub CopyProperties(oAlertSource As IAlert) Implements IAlert.CopyProperties
		Throw New NotSupportedException()
	End Sub
	Public Sub Compile() Implements IAlert.Compile
		Throw New NotSupportedException()
	End Sub
	Public Function IndicatorTriggered(bLong As Boolean, oDP As IOTDP, oIndicatorLib As CIndicatorLibBase) As Boolean Implements IAlert.IndicatorTriggered
		Throw New NotSupportedException()
	End Function

	''' <summary>
	''' CAlertManager assigns this as one more than the highest ID it holds, and uses it as the key
	''' for removal and in the Alerts table.
	''' </summary>
	Public Property AlertID As Integer Implements IAlert.AlertID
	''' <summary>
	''' The Alerts table stores only AlertID, Symbol, Country, Exchange, SymbolType, Limit, RTField,
	''' ShowChart and DateCreated. Every other property is back at its default once CAlertManager
	''' loads the alerts again.
	''' </summary>
	Public Property Symbol As String Implements IAlert.Symbol
	Public Property Country As String Implements IAlert.Country
	Public Property Exchange As String Implements IAlert.Exchange
	Public Property SymbolType As enuSymbolType Implements IAlert.SymbolType
	Public Property Periodicity As enuPeriodicity Implements IAlert.Periodicity
	Public Property Compression As Short Implements IAlert.Compression
	''' <summary>
	''' For an alert from AddRegularAlert, this is the fPrice it was given.
	''' </summary>
	Public Property Limit As Single Implements IAlert.Limit
	Public Property DirectionBelow As Boolean Implements IAlert.DirectionBelow
	''' <summary>
	''' AddRegularAlert sets this to ALERT_rtLast, and the table keeps it as a LONG.
	''' </summary>
	Public Property RTField As IAlertManager.enuAlertType Implements IAlert.RTField
	Public Property Status As IAlertManager.enuAlertStatus Implements IAlert.Status
	Public Property GTC As Boolean Implements IAlert.GTC
	Public Property Timeout As Integer Implements IAlert.Timeout
	Public Property ShowChart As Boolean Implements IAlert.ShowChart
	''' <summary>
	''' Set to Now when the alert is added, and read back from a DATETIME column.
	''' </summary>
	Public Property DateCreated As DateTime Implements IAlert.DateCreated
	Public Property AlertType As Integer Implements IAlert.AlertType
	Public Property WAVPath As String Implements IAlert.WAVPath
	Public Property PlayTimes As Integer Implements IAlert.PlayTimes
	''' <summary>
	''' DateHit and RTValueHit have no columns in the Alerts table, so they exist only in memory.
	''' </summary>
	Public Property DateHit As DateTime Implements IAlert.DateHit
	Public Property RTValueHit As Single Implements IAlert.RTValueHit
	Public Property Trendline As Boolean Implements IAlert.Trendline
	Public Property TrendlineDate1 As DateTime Implements IAlert.TrendlineDate1
	Public Property TrendlineDate2 As DateTime Implements IAlert.TrendlineDate2
	Public Property TrendlinePrice1 As Single Implements IAlert.TrendlinePrice1
	Public Property TrendlinePrice2 As Single Implements IAlert.TrendlinePrice2
	Public Property AlertSignalType As Integer Implements IAlert.AlertSignalType
	Public Property AlertSignalDirection As enuSignalAlertDirections Implements IAlert.AlertSignalDirection
	Public Property AlertAlwaysActive As Boolean Implements IAlert.AlertAlwaysActive
	''' <summary>
	''' An array, so a Clone shares it with its original instead of copying it.
	''' </summary>
	Public Property AlertPatterns As String() Implements IAlert.AlertPatterns
	Public Property Strategy As String Implements IAlert.Strategy
	Public Property LongIndicator As String Implements IAlert.LongIndicator
	Public Property ShortIndicator As String Implements IAlert.ShortIndicator
End Class
