Option Explicit On

' The kinds of price records of the data storage that the IV records (TypeIVParams) are written in.
Public Module modNSDataStorage

    Public Enum enuPriceType
        enuOptionableStats = 1
        enuOptionableStatsV2 = 2
    End Enum

End Module
