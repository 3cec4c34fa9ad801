' Declares a market-data server that hands out real-time data objects per instrument and periods
' per timeframe. An instrument is named by symbol, country, exchange and symbol type, and a
' timeframe by periodicity and compression. GetDataReference returns an IOTRTData and receives bar
' and tick notify objects. FreeDataReference takes the data object back together with those two
' notify objects, so a caller keeps them until it releases the reference. ContainsData answers by
' instrument without handing out a reference, and Option Strict On forbids implicit narrowing in
' these declarations.
Option Explicit On
Option Strict On


''' <summary>
''' The Guid fixes the interface's COM identity, and changing it breaks COM clients already bound to
''' it. Because Period is Default, callers can write oServer(nPeriodicity, nCompression).
''' </summary>
<System.Runtime.InteropServices.Guid("3B471F14-6FDF-43E0-AB65-2F108EA7D858")>
    Public Interface IDataServer

    'UICOMPLETED
    Property UIDetectorFeatureEnabled() As Boolean

    'UICOMPLETED
    Default ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IPeriod

    'UICOMPLETED
    ReadOnly Property IntradayDataFeed() As Boolean

    'UICOMPLETED
    ReadOnly Property Connected() As Boolean

    'UICOMPLETED
    Property Enabled() As Boolean

    'UICOMPLETED
    Property EOD() As Boolean

    'UICOMPLETED
    Function PCLoadedEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean

    'UICOMPLETED
    Sub SetSymbolPriority(ByVal sSymbol As String, ByVal Country As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sSource As String, ByVal nPriorityTo As enuEventPriority)

    'UICOMPLETED
    Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks) As IOTRTData

    'UICOMPLETED
    Sub FreeDataReference(ByVal oData As IOTRTData, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks)

    'UICOMPLETED
    Function ContainsData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

    'UICOMPLETED
    Sub Pause(ByVal bPaused As Boolean)

    'UICOMPLETED
    ' The load/save object the real-time data is saved through (015 CRTData.SaveDP, 041 File > Import Data File).
    ReadOnly Property goRTLoadSave() As INSLoadSave

    'UICOMPLETED
    Function GetIBSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String

End Interface
