Option Explicit On

' The callbacks a real-time feed client (043 RTNanexx) raises to whoever advised it. Bar times are
' OLE Automation dates.
<System.Runtime.InteropServices.Guid(IOTRealTimeClientGUID)>
Public Interface IOTRealTimeClient
    Sub OnConnect()
    ''' <summary>
    ''' OnDisconnect, OnLogon, OnError and OnSymbolError carry an enuErrorCode. OnSymbolError
    ''' identifies the symbol by an Integer handle.
    ''' </summary>
    Sub OnDisconnect(ByVal nErrCode As enuErrorCode)
    Sub OnLogon(ByVal nErrCode As enuErrorCode)
    Sub OnError(ByVal nErrCode As enuErrorCode, ByVal sErrDesc As String, ByVal sSource As String)
    Sub OnSymbolError(ByVal lSymbolHandle As Integer, ByVal nErrCode As enuErrorCode)
    Sub OnStatusMessage(ByVal sMessage As String)
    Sub OnUserMessage(ByVal sMessage As String)
    Sub OnTimeSinceLastUpdate(ByVal lNumSeconds As Integer)
    ''' <summary>
    ''' OnDataChange carries nNumRecs and seven parallel arrays, with times as Double and prices as
    ''' Single, plus bEndOfData and bCorrection flags.
    ''' </summary>
    Sub OnDataChange(ByVal lSymbolHandle As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumRecs As Integer, ByVal adArrDateTime() As Double, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal afOpenInt() As Single, ByVal bEndOfData As Boolean, ByVal bCorrection As Boolean)
    ''' <summary>
    ''' OnFieldChange pairs anArrFields with aoArrvalues by index for nNumFields entries; the values
    ''' are typed Object.
    ''' </summary>
    Sub OnFieldChange(ByVal lSymbolHandle As Integer, ByVal nNumFields As Short, ByVal anArrFields() As enuField, ByVal aoArrvalues() As Object, ByVal bCorrection As Boolean)
    ''' <summary>
    ''' OnServerCorrection identifies the symbol by its country, exchange, type and text instead of
    ''' a handle.
    ''' </summary>
    Sub OnServerCorrection(ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
End Interface
