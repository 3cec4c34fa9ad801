' Declares a price data object: a period and parallel arrays of open, high, low, close, volume,
' open interest and date, each also readable one record at a time, plus ATR values. GetDP, GetDPEx
' and GetDPExEx fetch related data objects for another confirmation type, timeframe or instrument,
' and the last of them takes a flag to keep a reference. FindRecordByDate and
' FindRecordByCloseDate turn a date into a record number. Option data and trade periods per
' timeframe are reached through the same object.
Option Explicit On

<System.Runtime.InteropServices.Guid("E4070FB6-EB17-42DA-880E-F2FED1EB32A0")>
Public Interface INSDP

    'UICOMPLETED
    ReadOnly Property Period() As IPeriod


    'UICOMPLETED
    ReadOnly Property ArrOpen() As Single()

    'UICOMPLETED
    ReadOnly Property ArrHigh() As Single()

    'UICOMPLETED
    ReadOnly Property ArrLow() As Single()

    'UICOMPLETED
    ReadOnly Property ArrClose() As Single()

    'UICOMPLETED
    ReadOnly Property ArrVolume() As Single()

    'UICOMPLETED
    ReadOnly Property ArrDate() As Date()


    ''' <summary>
    ''' Each per-record property takes an Integer record number lRec; ATREx adds a period count to
    ''' what ATR takes.
    ''' </summary>
    ReadOnly Property Open(ByVal lRec As Integer) As Single

    'UICOMPLETED
    ReadOnly Property High(ByVal lRec As Integer) As Single

    'UICOMPLETED
    ReadOnly Property Low(ByVal lRec As Integer) As Single

    'UICOMPLETED
    ReadOnly Property Close(ByVal lRec As Integer) As Single

    'UICOMPLETED
    ReadOnly Property Volume(ByVal lRec As Integer) As Single

    'UICOMPLETED
    ReadOnly Property [Date](ByVal lRec As Integer) As Date

    'UICOMPLETED
    ReadOnly Property CloseDate(ByVal lRec As Integer) As Date

    'UICOMPLETED
    ReadOnly Property ATR(ByVal lRec As Integer) As Single

    'UICOMPLETED
    ReadOnly Property ATREx(ByVal lRec As Integer, ByVal lPeriods As Integer) As Single


    'UICOMPLETED
    Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSDP

    'UICOMPLETED
    Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSDP

    'UICOMPLETED
    Function GetDPExEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bKeepReference As Boolean) As INSDP


    'UICOMPLETED
    Function FindRecordByDate(ByVal dDate As Date) As Integer

    'UICOMPLETED
    Function FindRecordByCloseDate(ByVal dDate As Date) As Integer


    'UICOMPLETED
    ReadOnly Property ArrOpenInt() As Single()

    'UICOMPLETED
    ReadOnly Property OpenInt(ByVal lRec As Integer) As Single


    'UICOMPLETED
    Property OptionData() As IOptionable

    'UICOMPLETED
    ReadOnly Property SupportsOptions() As Boolean

    'UICOMPLETED
    ReadOnly Property TradePeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC

    ''' <summary>
    ''' NumRec is read-only here, whereas INSChart.NumRec also has a setter.
    ''' </summary>
    ReadOnly Property NumRec() As Integer

End Interface
