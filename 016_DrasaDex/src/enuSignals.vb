' Signal bit flags in which each nonzero member is a distinct single bit, so several can combine;
' for example, Long Or PendingExit is 2049.
Imports System.Runtime.InteropServices

<Guid("20CACED0-6B69-49BE-874A-B7B453FF85CA")>
Public Enum enuSignals
    enuSignalsNone = 0
    enuSignalsLong = 1
    enuSignalsShort = 2
    enuSignalsExit = 4
    enuSignalsReinforcingLong = 512
    enuSignalsReinforcingShort = 1024
    enuSignalsTradingLong = 16384
    enuSignalsTradingShort = 32768
    enuSignalsPendingLong = 4096
    enuSignalsPendingShort = 8192
    enuSignalsPendingExit = 2048
End Enum
