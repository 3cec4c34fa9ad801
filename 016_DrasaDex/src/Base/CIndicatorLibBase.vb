Public Class CIndicatorLibBase
    Public Enum enuDynamicTrendMethod
        dtrRecent = 0
        dtrChange = 1
        dtrAverage = 2
        dtrMedian = 3
        RecentValue = dtrRecent
        Momentum = dtrChange
        AverageValue = dtrAverage
        MedianValue = dtrMedian
    End Enum
End Class
