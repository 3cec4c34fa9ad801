' Symbol test priorities set explicitly to the consecutive values 0 through 9, so members compare
' numerically, with chart at 0 and bulk at 9.
Imports System.Runtime.InteropServices

<Guid("C3F45911-E13C-4264-89B3-36255FBAEF8A")>
Public Enum enuSymbolTestPriority
    enuPriorityChart = 0
    enuPriorityManualTest = 1
    enuPriorityTrain = 2
    enuPriorityBulkChartPendingSignal = 3
    enuPriorityBulkChartOpenTrade = 4
    enuPriorityBulkPendingSignal = 5
    enuPriorityBulkOpenTrade = 6
    enuPriorityBulkChartNoPendingSignal = 7
    enuPriorityBulkNewSignal = 8
    enuPriorityBulk = 9
End Enum
