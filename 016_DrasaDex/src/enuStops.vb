' Stop kinds coded as multiples of 16, so the low four bits of each value stay zero.
Imports System.Runtime.InteropServices

<Guid("F1E4B5A3-291F-4B78-B9A5-75049C85B6A7")>
Public Enum enuStops
    ''' <summary>
    ''' These are not independent bits: enuStopReversing Or enuStopSystemDefined gives 48, which is
    ''' enuStopFixedLoss, so values are compared rather than combined.
    ''' </summary>
    enuStopReversing = 16
    enuStopSystemDefined = 32
    enuStopFixedLoss = 48
    enuStopLossPivot = 64
    enuStopInactivity = 80
    enuStopFixedProfit = 96
    enuStopProfitPivot = 112
    enuStopProfitTrail = 128
    enuStopBreakEven = 144
    enuStopTrailPivot = 224
    enuStopNextPivot = 240
    enuStopMovAvgXOver = 256
    enuStop2MovAvgXOver = 272
    enuStopEights = 304
    enuStopUserDefined = 320
    enuStopNBar = 336
    enuStopTimeBoundary = 352
    enuStopOptionExpiration = 368
    enuStopPositionFixedLoss = 384
    enuStopPositionFixedProfit = 400
    enuStopPositionTrailing = 416
    enuStopTRADEPLAN = 432
    enuStopGENERATED = 448
    enuStopEndOfData = 496
End Enum
