' Real-time statistic identifiers numbered from 1, so enuRTHigh is 2 and enuRTAskTime is 22; 0
' names no member, and inserting a name mid-list shifts every later value.
Imports System.Runtime.InteropServices

<Guid("61B0428E-13E8-4129-981D-AEFB8D01DFDC")>
Public Enum enuRTStatistic
    enuRTOpen = 1
    enuRTHigh
    enuRTLow
    enuRTLast
    enuRTPrevClose
    enuRTBid
    enuRTAsk
    enuRTVolume
    enuRTOpenInt
    enuRTTradeSize
    enuRTBidSize
    enuRTAskSize
    enuRTBidExchange
    enuRTAskExchange
    enuRTTradeTime
    enuRT52WeekHigh
    enuRT52WeekLow
    enuRTNet
    enuRTNetPct
    enuRTBidIndicator
    enuRTBidTime
    enuRTAskTime
End Enum
