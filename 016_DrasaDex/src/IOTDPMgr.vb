Option Explicit On

<System.Runtime.InteropServices.Guid(IOTDPMgrGUID)>
Public Interface IOTDPMgr
    ''' <summary>
    ''' GetConfirmingSymbolOT takes one series key by value (the sDP parameters) and writes a second
    ''' key into the four ByRef parameters, so the caller's variables can be replaced.
    ''' </summary>
    Sub GetConfirmingSymbolOT(ByVal nType As enuDPConfirmation, ByVal sDPSymbol As String, ByVal sDPCountry As String, ByVal sDPExchange As String, ByVal nDPSymbolType As enuSymbolType, ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As enuSymbolType)
    ''' <summary>
    ''' GetDPEx, GetDPExEx and GetDataReference share the same leading parameters up to bUselDP,
    ''' with tDPSymbol ByRef in all three. GetDPExEx appends bKeepReference, and GetDataReference
    ''' appends a ByRef IOTRTData.
    ''' </summary>
    Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean) As IOTDP
    Function GetDPExEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean, ByVal bKeepReference As Boolean) As IOTDP
    Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean, ByRef oData As IOTRTData) As IOTDP
    ''' <summary>
    ''' FreeDataReference takes the same IOTRTData type that GetDataReference hands back through
    ''' oData.
    ''' </summary>
    Sub FreeDataReference(ByVal oRTData As IOTRTData)
    Function GetSymbolObject(ByVal oDP As IOTDP) As INSSymbol
    ''' <summary>
    ''' GetTradePeriod's key has no symbol type, unlike the other lookups here.
    ''' </summary>
    Function GetTradePeriod(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC
    Function CreateDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oPeriod As IPeriod) As IOTDP
    Function InList(ByVal sListName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    ''' <summary>
    ''' ResolveSymbol passes all three tSymbol structures by reference. The Boolean result is the
    ''' only value it returns directly.
    ''' </summary>
    Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, ByRef tRefSymbol As tSymbol, ByRef tSymbolResolved As tSymbol) As Boolean
    ''' <summary>
    ''' GetFundamentalsSingle and GetFundamentalsDate take identical arguments and differ only in
    ''' returning Single() or Date(). nNumRec is passed beside adDates, so it need not equal the
    ''' array's length.
    ''' </summary>
    Function GetFundamentalsSingle(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFundamental As enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Single()
    Function GetFundamentalsDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFundamental As enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Date()
End Interface
