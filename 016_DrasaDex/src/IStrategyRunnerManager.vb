' Declares the client side of a strategy server. It is set up with user credentials, connects and
' disconnects, and hands out an integer cookie per subscriber, which must be returned to
' unsubscribe. Strategies are named or numbered, and can be uploaded, described and queried for
' signals. Signal data comes back through ByRef arrays with an Integer or Boolean result.
Imports System.Runtime.InteropServices

<Guid("6DDEFB8F-0259-499F-AA7E-F9DE43BE2C04")> _
Public Interface IStrategyRunnerManager

    Sub Initialize(user As String, password As String)
    Sub Connect()
    Sub Disconnect()
    ''' <summary>
    ''' The Integer returned is the cookie that UnsubscribeFromStrategyNotifications needs, so
    ''' callers must keep it to stop notifications.
    ''' </summary>
    Function SubscribeToStrategyNotifications(oSubscriber As IStrategyRunnerSubscriber) As Integer
    Sub UnsubscribeFromStrategyNotifications(nCookie As Integer)
    Function IsServerStrategy(sStrategy As String) As Boolean
    ''' <summary>
    ''' StrategyId and StrategyName convert between a strategy's name and its integer ID in both
    ''' directions.
    ''' </summary>
    Function StrategyId(sStrategyName As String) As Integer
    Function MyStrategyExists(sStrategyName As String) As Boolean
    Function StrategyName(nStrategyId As Integer) As String
    Function UploadStrategy(strategyPath As String, strategyName As String, sOmniVestStrategyName As String, sOmniVestPortfolioName As String, profilePath As String, vbaPath As String, uploadAllVBAFiles As Boolean, asUserSelectedFiles() As String, xmlStrategyInfo As String) As Integer
    Function GetStrategiesInfo(ByRef atStrategies() As TypeStrategyRecord) As Integer
    Function GetStrategyInfo(nStrategyId As Integer, ByRef tStrategyInfo As TypeStrategyRecord) As Boolean
    ''' <summary>
    ''' atSymbols and anSignals are parallel ByRef arrays, and dSignalsDate reports the date of the
    ''' signal set.
    ''' </summary>
    Function GetSignals(sStrategy As String, ByRef atSymbols() As tSymbol, ByRef anSignals() As Integer, ByRef dSignalsDate As DateTime) As Integer
    ''' <summary>
    ''' Takes the last date the caller holds and returns, through ByRef parameters, a new date,
    ''' parallel symbol and signal arrays, and their count.
    ''' </summary>
    Function UpdateSignals(sStrategy As String, dLastUpdated As DateTime, ByRef dNewSignalsDate As DateTime, ByRef atSymbols() As tSymbol, ByRef anSignals() As Integer, ByRef nNumSignals As Integer) As Boolean

    Sub ServerSubscribeToStrategies(strategies As List(Of Integer))
    Sub ServerUnsubscribeFromAllStrategies()
    ''' <summary>
    ''' Returns the vote line as a raw byte array for the given strategy, symbol and bar period.
    ''' </summary>
    Function GetVoteLineData(strategyName As String, symbol As String, country As String, symbolType As enuSymbolType, periodicity As enuPeriodicity, compression As Short) As Byte()


End Interface
