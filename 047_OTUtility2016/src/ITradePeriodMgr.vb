Option Explicit On

Imports DrasaDex

' The trade-period manager (goTradePeriodMgr): each symbol's trading sessions by period.
<System.Runtime.InteropServices.Guid(ITradePeriodMgr_GUID)>
Public Interface ITradePeriodMgr
    Default ReadOnly Property DefaultTP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC
    ReadOnly Property DefaultCountry() As String
    ReadOnly Property DefaultExchange() As String
    Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nTimeZone As enuNSTimeZone, ByVal oNotify As ITradePeriodNotify) As INSTradePeriodPC
End Interface

' What a trade period tells those holding a reference to it.
<System.Runtime.InteropServices.Guid(ITradePeriodNotify_GUID)>
Public Interface ITradePeriodNotify
End Interface
