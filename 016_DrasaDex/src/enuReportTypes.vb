' Identifiers for report kinds, numbered implicitly from 0 in declared order, so enuTradeReport is
' 18 and enuPatternReport is 21.
Imports System.Runtime.InteropServices

<Guid("3B98C33B-2566-4FB3-8FAF-AA4B3F158A85")>
Public Enum enuReportTypes
    ''' <summary>
    ''' Values follow position alone, so reordering or inserting a member changes the number of
    ''' every report after that point.
    ''' </summary>
    enuStrategyPerformanceDetail
    enuSymbolPerformanceDetail
    enuStrategyPerformanceSummary
    enuSymbolPerformanceSummary
    enuStrategyPortfolioSimulation
    enuSymbolPortfolioSimulation
    enuVoteLineSummary
    enuVoteLineReport
    enuSystemsSummary
    enuSystemsPerformance
    enuGARuleSummary
    enuPortfolioAccountSummary
    enuPortfolioOrdersPending
    enuPortfolioOpenPositions
    enuPortfolioClosedPositions
    enuPortfolioTransactionHistory
    enuPortfolioScheduleD
    enuPortfolioEquity
    enuTradeReport
    enuTradesStatsReport
    enuConsensusReport
    enuPatternReport
End Enum
