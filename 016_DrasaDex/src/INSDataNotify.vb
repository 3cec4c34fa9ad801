' Declares a named listener that is told of new bars for an instrument and timeframe; NotifyBars
' takes no symbol type, unlike most instrument calls in these declarations.
Option Explicit On
<System.Runtime.InteropServices.Guid("BACFE027-A131-44D0-9E00-0C1E0F145826")>
Public Interface INSDataNotify

    'UICOMPLETED
    ReadOnly Property Name() As String

    'UICOMPLETED
    Sub NotifyBars(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

End Interface
