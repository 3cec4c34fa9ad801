Imports System.Runtime.InteropServices

<Guid("38DB5E63-34C6-4DE7-9DE6-3FF0961598FE")>
Public Enum enuSymbolType
    ''' <summary>
    ''' Zero is not assigned, so a default field matches no member, not even Invalid.
    ''' </summary>
    enuSymbolTypeInvalid = -1
    enuSymbolTypeStock = 1
    enuSymbolTypeGroup = 2
    enuSymbolTypeIndex = 3
    enuSymbolTypeStockSpread = 4
    enuSymbolTypeCommodity = 5
    enuSymbolTypeFuture = 6
    enuSymbolTypeFutureSpread = 7
    enuSymbolTypeFund = 8
    enuSymbolTypeComposite = 9
    enuSymbolTypeOption = 10
    enuSymbolTypeForex = 11
    enuSymbolTypeForexBase = 12
    enuSymbolTypeOptionableEquity = 13
    enuSymbolTypeOptionableEquityV2 = 14
    enuSymbolTypeCash = 15 ' 015: a commodity's cash (spot) series, with COT and seasonality like futures
    enuSymbolTypeBondMaturity = 16
    enuSymbolTypeOptionSpread = 17 ' 015 CRTData: a spread of options, weekly bars built like a spread's
    enuSymbolTypeOptionSpreadIndex = 18
    enuSymbolTypeWarrant = 19 ' 015 CDSSManager: profit figures as of the price, like forex
    enuSymbolTypeTxn = 20 ' 015 CDSSManager: the same
    ' 041 mdiMain: the module products that AuthorizedARM2/ARM3 are asked about
    Contract = 101
    RefData = 102
    PerformanceProfile = 103
End Enum
