Option Explicit On

' The areas of a chart window (CChart keeps a scale per area in matScales, indexed by these values): the
' price, volume and plot zones share enuPCDChartZone's numbers, the 16 plot panes are 17-32 with their scales
' at 33-48, and the lock buttons run right to left along the toolbar row from 61.
Public Enum enuChartArea
    enuChartAreaNone = 0
    enuChartAreaPrice = 1
    enuChartAreaPriceScale = 2
    enuChartAreaVolume = 3
    enuChartAreaVolumeScale = 4
    enuChartAreaStops = 5
    enuChartAreaFullPlot = 6
    enuChartAreaFullPlotScale = 7
    enuChartAreaDates = 8
    enuChartAreaTitle = 9
    enuChartAreaTitlePure = 10
    enuChartAreaZMin = 11
    enuChartAreaControlsMinimize = 12
    enuChartAreaControlsRestore = 13
    enuChartAreaControlsMaximize = 14
    enuChartAreaControlsClose = 15
    enuChartAreaTemplate = 16
    enuChartAreaFullPlot1 = 17
    enuChartAreaFullPlot2
    enuChartAreaFullPlot3
    enuChartAreaFullPlot4
    enuChartAreaFullPlot5
    enuChartAreaFullPlot6
    enuChartAreaFullPlot7
    enuChartAreaFullPlot8
    enuChartAreaFullPlot9
    enuChartAreaFullPlot10
    enuChartAreaFullPlot11
    enuChartAreaFullPlot12
    enuChartAreaFullPlot13
    enuChartAreaFullPlot14
    enuChartAreaFullPlot15
    enuChartAreaFullPlot16
    enuChartAreaFibST = 49
    enuChartAreaFibMT = 50
    enuChartAreaFibLT = 51
    enuChartAreaChevron = 52
    enuChartAreaSignals = 53
    enuChartAreaLockTrade = 54
    enuChartAreaLockZoom = 55
    enuChartAreaLockTimeFrame = 56
    enuChartAreaLockLeftDate = 57
    enuChartAreaLockSymbol = 58
    enuChartAreaLockSynchronization = 59
    enuChartAreaLockGroup = 60
    enuChartAreaLockAutoScale = 61
    enuChartAreaInformationLink = 62
    enuChartAreaBidAsk = 63
End Enum
