Option Explicit On

' A data vendor's end-of-day download adapter (043 EODNanexx): connect, daily history, quotes.
<System.Runtime.InteropServices.Guid(IOTDownloadGUID)>
Public Interface IOTDownload
    ReadOnly Property Connected() As Boolean
    ReadOnly Property QuotesSeperate() As Boolean
    ReadOnly Property VendorName() As String
    ''' <summary>
    ''' HistoryOnlyMode is the only property here that can be set; the other three are read-only.
    ''' </summary>
    Property HistoryOnlyMode() As Boolean
    Function Connect() As Boolean
    Sub Disconnect()
    ''' <summary>
    ''' The timeout and the two retry counts are Short, so they cannot exceed 32767.
    ''' </summary>
    Sub Initialize(ByVal sUser As String, ByVal sPassword As String, ByVal nTimeOut As Short, ByVal nReTries As Short, ByVal nLoginRetries As Short)
    ''' <summary>
    ''' GetHistory reports the record count through the ByRef Short nNumRecs, which caps it at
    ''' 32767, and fills the seven ByRef arrays in parallel. Passing the arrays ByRef lets an
    ''' implementer reallocate them. The Boolean result is separate from the count.
    ''' </summary>
    Function GetHistory(ByVal sOTSymbol As String, ByVal sOTExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Short, ByRef adArrDate() As Date, ByRef afArrOpen() As Single, ByRef afArrHigh() As Single, ByRef afArrLow() As Single, ByRef afArrClose() As Single, ByRef afArrVolume() As Single, ByRef afArrOpenInt() As Single) As Boolean
    ''' <summary>
    ''' GetContinouscontractHistory fills the same outputs as GetHistory. Instead of a symbol type,
    ''' it takes a country and four rule strings.
    ''' </summary>
    Function GetContinouscontractHistory(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal sTradingMonths As String, ByVal sContractExpirationRule As String, ByVal sRolloverRule As String, ByVal sFirstNoticeRule As String, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Short, ByRef adArrDate() As Date, ByRef afArrOpen() As Single, ByRef afArrHigh() As Single, ByRef afArrLow() As Single, ByRef afArrClose() As Single, ByRef afArrVolume() As Single, ByRef afArrOpenInt() As Single) As Boolean
    ''' <summary>
    ''' GetQuote works on nNumSymbols entries of parallel arrays for one dQuoteDate. The symbol,
    ''' exchange and type arrays describe each entry, and abArrSuccess holds a per-entry flag beside
    ''' the price arrays.
    ''' </summary>
    Function GetQuote(ByVal nNumSymbols As Short, ByRef asArrOTSymbol() As String, ByRef asArrOTExchange() As String, ByRef anArrOTSymbolType() As enuSymbolType, ByVal dQuoteDate As Date, ByRef abArrSuccess() As Boolean, ByRef afArrOpen() As Single, ByRef afArrHigh() As Single, ByRef afArrLow() As Single, ByRef afArrClose() As Single, ByRef afArrVolume() As Single, ByRef afArrOpenInt() As Single) As Boolean
    ''' <summary>
    ''' VendorSymbol takes the same symbol, exchange and type triple as GetHistory.
    ''' </summary>
    Function VendorSymbol(ByVal sOTSymbol As String, ByVal sOTExchange As String, ByVal nSymbolType As enuSymbolType) As String
End Interface
