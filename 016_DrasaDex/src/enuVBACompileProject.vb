' Selects which script projects a compile covers; enuCompileInvalid is 0, and the rest number
' implicitly up to enuCompileQuickIndicators at 23.
Imports System.Runtime.InteropServices

<Guid("7E5590A0-224A-41B8-8C79-89E425DA3198")>
Public Enum enuVBACompileProject
    enuCompileInvalid = 0
    enuCompileAll
    enuCompileAllUserDefined
    enuCompileAllUserDefinedGlobal
    enuCompileAllLists
    enuCompileAllStrategies
    enuCompileAllColorCharts
    enuCompileAllTradePlans
    enuCompileAllSetups
    ''' <summary>
    ''' The members above carry an All prefix, and because values follow position, enuCompileGlobal
    ''' is 9.
    ''' </summary>
    enuCompileGlobal
    enuCompileOuterloop
    enuCompileUserDefined
    enuCompileLists
    enuCompileStrategies
    enuCompileColorCharts
    enuCompileTradePlans
    enuCompileSetups
    enuCompileOptionTargets
    enuCompileTradeScopes
    enuCompileDynamicTrends
    enuCompileDSSSignalRanks
    enuCompileDSSMarketFilters
    enuCompileAlerts
    enuCompileQuickIndicators
End Enum
