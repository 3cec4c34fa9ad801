Option Explicit On

<System.Runtime.InteropServices.Guid(IOTAnalyzeNotify_GUID)>
Public Interface IOTAnalyzeNotify
    ''' <summary>
    ''' NotifyChange and NotifyChangeDSS take identical parameters, so a caller chooses between them
    ''' by the method it calls, not by its arguments.
    ''' </summary>
    Sub NotifyChange(ByVal oAnalyze As IAnalyze, ByVal nChange As enuAnalysisChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Sub NotifyChangeDSS(ByVal oAnalyze As IAnalyze, ByVal nChange As enuAnalysisChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    ''' <summary>
    ''' The enum has no explicit values, so actTrades is 0 and eFreeStorage is 1. The nested enum
    ''' carries its own Guid constant.
    ''' </summary>
    <System.Runtime.InteropServices.Guid(enuAnalysisChangedType_GUID)>
    Enum enuAnalysisChangedType
        actTrades
        eFreeStorage
    End Enum
End Interface
