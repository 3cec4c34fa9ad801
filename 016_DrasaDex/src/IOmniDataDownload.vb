Imports System.Collections.Generic
Imports System.Runtime.InteropServices
''' <summary>Defines an OmniData Connection common to all the VendorFeed</summary>
''' <remarks>The calls pass in the OpenTrader symbology and the OmniDataDownload 
''' converts them. Date parameters are pass in local time zone (as in WatchList) 
''' and are converted. That applies to data up to the minute. 
''' For data with periodicity of hour or higher, the date of the TSBar is considered as local time</remarks>
<Guid("BAEAD6B4-B419-4281-AAAE-8E7A78A8DB67")> _
Public Interface IOmniDataDownload
    ''' <summary>Tests if a download is possible at that time</summary>
    ReadOnly Property Busy() As Boolean

    ''' <summary>Initializes the OmniDataDownload</summary>
    ''' <param name="sUser">user name</param>
    ''' <param name="sPassword">password</param>
    ''' <param name="nTimeOut">time out in seconds on failure to connect</param>
    ''' <param name="nReTries">number of retry in attempting to recover a failed connection</param>
    ''' <param name="nLoginRetries">number of retries to login to the data vendor</param>
    Sub Initialize(ByVal sUser As String, ByVal sPassword As String, ByVal nTimeOut As Short, ByVal nReTries As Short, ByVal nLoginRetries As Short)

    ''' <summary>Connect to the data </summary>
    Function Connect() As Boolean

    ''' <summary>Disconnect from the data vendor</summary>
    Sub Disconnect()

    ''' <summary>download bars on a given symbol for a range of dates</summary>
    Function DownloaHistory(ByVal sSymbol As String, _
                            ByVal sCountry As String, _
                            ByVal sExchange As String, _
                            ByVal nSymbolType As enuSymbolType, _
                            ByVal dStartDate As Date, _
                            ByVal dEndDate As Date, _
                            ByRef nNumRecs As Short, _
                            ByRef adArrDate() As Date, _
                            ByRef afArrOpen() As Single, _
                            ByRef afArrHigh() As Single, _
                            ByRef afArrLow() As Single, _
                            ByRef afArrClose() As Single, _
                            ByRef afArrVolume() As Single, _
                            ByRef afArrOpenInt() As Single) As Boolean

    ''' <summary>Download a set of quotes</summary>
    ''' <param name="nNumSymbols">number of symbols</param>
    ''' <param name="asSymbol">array of nNumSymbols symbols</param>
    ''' <param name="asCountry">array of nNumSymbols countries</param>
    ''' <param name="asExchange">array of nNumSymbols exchanges</param>
    ''' <param name="anSymbolType">array of nNumSymbols symbol types</param>
    ''' <param name="abArrSuccess">array of nNumSymbols successes. If false the new quote was not available from the provider</param>
    ''' <remarks>A quote is a bar with a periodicity of day ending at 3 pm Central time.
    ''' For the underlyers, both the unadjusted and adjusted quotes are downloaded. The adjusted values
    ''' are provided by a separate method.</remarks>
    Function DownloadQuotes(ByVal nNumSymbols As Short, _
                            ByRef asSymbol() As String, _
                            ByRef asCountry() As String, _
                            ByRef asExchange() As String, _
                            ByRef anSymbolType() As enuSymbolType, _
                            ByVal dQuoteDate As Date, _
                            ByRef abArrSuccess() As Boolean, _
                            ByRef afArrOpen() As Single, _
                            ByRef afArrHigh() As Single, _
                            ByRef afArrLow() As Single, _
                            ByRef afArrClose() As Single, _
                            ByRef afArrVolume() As Single, _
                            ByRef afArrOpenInt() As Single, _
                            ByRef afBid() As Single, ByRef afAsk() As Single) As Boolean

    ''' <summary>Downloads a quote for its symbol ID (like DownloadBars)</summary>
    Function DownloadQuote(ByVal sSymbol As String, _
                           ByVal sCountry As String, _
                           ByVal sExchange As String, _
                           ByVal nSymbolType As enuSymbolType, _
                           ByVal dQuoteDate As Date, _
                           ByRef fOpen As Single, _
                           ByRef fHigh As Single, _
                           ByRef fLow As Single, _
                           ByRef fClose As Single, _
                           ByRef fVolume As Single, _
                           ByRef fOpenInt As Single, _
                           ByRef fBid As Single, ByRef fAsk As Single) As Boolean

    ''' <summary>
    ''' nNumRecs is Integer here, while DownloaHistory reports its count as Short; the ByRef record
    ''' array lets the callee size it. Dates follow the local-time rule in the interface remarks.
    ''' </summary>
    Function DownloadOptionableHistory(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Integer, ByRef atHistory() As TypeOptionableHistoryRecord) As Boolean

    ''' <summary>
    ''' The contracts are the return value; the market date, last update, call and put parameters,
    ''' underlying price and interest rate come back through ByRef arguments. Because dMarketDate is
    ''' ByRef, the value passed in may be replaced.
    ''' </summary>
    Function DownloadOptionChain(ByVal sSymbol As String, _
            ByVal sCountry As String, _
            ByVal sExchange As String, _
            ByVal nSymbolType As enuSymbolType, _
            ByRef dMarketDate As Date, _
            ByRef dLastUpdated As Date, _
            ByRef tCallParams As TypeIVParamsDouble, _
            ByRef tPutParams As TypeIVParamsDouble, _
            ByRef fUnderlyingPrice As Single, _
            ByRef fInterestRate As Single) As IList(Of IOptionContract)

    ReadOnly Property Connected() As Boolean

    ''' <summary>returns the name of provider</summary>
    ReadOnly Property VendorName() As String


    ''' <summary>returns true if both adjusted and unadjusted quotes are obtained separately</summary>
    ReadOnly Property QuotesSeperate() As Boolean

    ''' <summary>returns the vendor symbol for the OT symbol or "**ERROR**" if symbol does not exist</summary>
    Function VendorSymbol(ByVal sOTSymbol As String, _
                     ByVal sOTExchange As String, _
                     ByVal nSymbolType As enuSymbolType) As String

End Interface
