' Bit flags that tell symbol processing which steps to take; each is a distinct single bit from 1
' to 16384, so steps combine freely, and enuSymbolAnalyze Or enuSymbolRunStrategies, for example,
' is 96, while a test uses And against the wanted bit.
Imports System.Runtime.InteropServices

<Guid("80C4FB08-F5EE-48A5-B265-DA591F46039C")>
Public Enum enuSymbolCommand
    enuSymbolOnlyProcessIfExistingAsChart = 1
    enuInterpretSymbolAsCommand = 2
    enuSymbolCopyDataFields = 4
    enuSymbolDownloadDataOnDemand = 8
    enuSymbolDownloadDataForced = 16
    enuSymbolAnalyze = 32
    enuSymbolRunStrategies = 64
    enuSymbolRunPatterns = 128
    enuSymbolAnalyzeForceBT = 256
    enuSymbolAnalyzeAsNeeded = 512
    enuSymbolCacheData = 1024
    enuSymbolCalculateIndicatorColumns = 2048
    enuSymbolCalculateEasyColumns = 4096
    enuSymbolUpdateOptionChain = 8192
    enuSymbolUpdateOptionModeledData = 16384
End Enum
