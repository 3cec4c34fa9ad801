Option Explicit On

<System.Runtime.InteropServices.Guid(INSLoadSaveGUID)>
Public Interface INSLoadSave
    ' Bar-data store (NS data, CSV): 015 CRTData saves each loaded series through it.
    ReadOnly Property [ReadOnly]() As Boolean
    ''' <summary>
    ''' The seven price arrays are ByRef, so an implementation can allocate or resize them for the
    ''' caller. They run in parallel, one entry per bar, with nNumBars and dEndDate bounding the
    ''' request. The Integer result comes back beside those filled arrays.
    ''' </summary>
    Function LoadData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sDataPath As String, ByVal nProfileMode As enuProfileMode, ByVal nPeriodicity As enuPeriodicity, ByVal dEndDate As Date, ByVal nCompression As Short, ByVal nNumBars As Integer, ByRef adDate() As Date, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single, ByVal oTradePeriodPC As Object, ByVal oNotify As Object) As Integer
    ''' <summary>
    ''' tInfo is passed ByRef, so the implementation fills the caller's structure in place. The
    ''' Boolean result reports whether that lookup under sDataPath succeeded.
    ''' </summary>
    Function GetSymbolInfo(ByVal sDataPath As String, ByVal sSymbol As String, ByRef tInfo As TypeSymbolInfo) As Boolean
    ''' <summary>
    ''' The arrays are passed ByVal, so an implementation cannot replace the caller's arrays, but
    ''' their elements are still shared with the caller. nNumRec says how many parallel entries to
    ''' write.
    ''' </summary>
    Function SaveData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sFileName As String, ByVal sDataPath As String, ByVal nProfileMode As enuProfileMode, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bAppend As Boolean, ByVal nNumRec As Integer, ByVal adDate() As Date, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal afOpenInt() As Single, ByVal nNumBarsSaveCheck As Integer, ByVal dStartDateRequested As Date) As Boolean
End Interface
