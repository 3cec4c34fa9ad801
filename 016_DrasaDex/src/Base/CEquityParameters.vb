' Settings of one portfolio-simulation run.
Public Class CEquityParameters
    ''' <summary>
    ''' Plain public fields with no initializers. On a new instance the strings are Nothing, not "",
    ''' and every number is 0 until the caller fills them.
    ''' </summary>
    Public sSymbol As String
    Public sStrategy As String
    Public sProfile As String
    Public sAccount As String
    Public sList As String
    Public nTradeSource As enuSymbolSource
    Public nTestPeriod As enuSimulationPeriod
    Public nPeriodicity As enuPeriodicity
    Public nCompression As Short
    ''' <summary>
    ''' Kept separately from nPeriodicity and nCompression, so the two timeframes can differ.
    ''' </summary>
    Public nBasePeriodicity As enuPeriodicity
    Public nBaseCompression As Short
    Public dBTStartDate As Date
    Public dBTEndDate As Date
    Public dFTEndDate As Date
    ''' <summary>
    ''' Nothing on a new instance.
    ''' </summary>
    Public oCommissions As ICommissions
    Public dblStartingBalance As Double
    Public nAllocationMode As Integer
    Public nLeverage As Integer
    ''' <summary>
    ''' From here on, each line pairs a Boolean with the value of the same name. Every flag starts
    ''' False and every value 0.
    ''' </summary>
    Public bMinAmount As Boolean, dblMinAmount As Double
    Public bMaxAmount As Boolean, dblMaxAmount As Double
    Public bMinPercent As Boolean, fMinPercent As Single
    Public bMaxPercent As Boolean, fMaxPercent As Single
    Public bMinShares As Boolean, nMinShares As Integer
    Public bMaxShares As Boolean, nMaxShares As Integer
    Public bTradeinIncrementsOf As Boolean, nTradeinIncrementsOf As Integer
    Public bAdvisorFilter As Boolean, fAdvisorFilter As Single
    ' Constraints a method's run must keep (drawdown and worst trade in percent).
    Public bWorstDrawdown As Boolean, fWorstDrawdown As Single
    Public bWorstTrade As Boolean, fWorstTrade As Single
    Public bProfitFactor As Boolean, fProfitFactor As Single
    Public bReturnDrawdownRatio As Boolean, fReturnDrawdownRatio As Single
End Class
