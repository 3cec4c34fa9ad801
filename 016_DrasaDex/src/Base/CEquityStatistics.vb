' Results of one portfolio-simulation run; the b* flags choose the figures a ranking uses.
Public Class CEquityStatistics
    ''' <summary>
    ''' Created along with the object, so a new result carries a parameter set from the start and
    ''' never holds Nothing unless something assigns it.
    ''' </summary>
    Public moEquityParameters As New CEquityParameters
    Public sMethodName As String
    Public nNumberOfTrades As Integer
    Public dblNetProfit As Double
    Public dblHR As Double
    Public dblAvgWinDollar As Double
    Public dblAveLossDollar As Double
    Public fROI As Single
    Public fWinLossRatio As Single
    Public fMaxDrawDownPercent As Single
    Public fGainStandardDeviation As Single
    Public fAvgGainPercent As Single
    Public fAvgDaysInTrade As Single
    ''' <summary>
    ''' Each flag sits on the same line as the figure it governs, and these four pairs are the only
    ''' figures that carry a flag.
    ''' </summary>
    Public bWorstTrade As Boolean, fWorstTrade As Single
    Public bWorstDrawdown As Boolean, fWorstDrawdown As Single
    Public bReturnDrawdownRatio As Boolean, fReturnDrawdownRatio As Single
    Public bProfitFactor As Boolean, fProfitFactor As Single
End Class
