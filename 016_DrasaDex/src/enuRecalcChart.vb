' Two recalculation flags, where enuRecalcChartAll holds both bits.
Imports System.Runtime.InteropServices

<Guid("4FF59445-08B3-4362-AD31-25FC8728833A")>
Public Enum enuRecalcChart
    enuRecalcChartSystemPlot = 1
    enuRecalcChartRefresh = 2
    ''' <summary>
    ''' Or-ing 1 and 2 gives 3, so testing either flag with And against All succeeds.
    ''' </summary>
    enuRecalcChartAll = enuRecalcChartSystemPlot Or enuRecalcChartRefresh
End Enum
