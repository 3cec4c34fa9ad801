' Declares the callbacks a real-time data source raises to its client: logon, connect and
' disconnect results; per-symbol errors; status, user and error messages; staleness in seconds;
' bar data; field changes; and server corrections. Symbols are identified by an integer handle,
' except in server corrections, which name the instrument in full.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("E47CC660-E657-4C15-B331-54278C4AC202")> _
Public Interface IRTManagerEvents

    Sub OnLogon(ByVal nErrCode As enuErrorCode)
    Sub OnDisconnect(ByVal nErrCode As enuErrorCode)
    Sub OnConnect()
    Sub OnSymbolError(ByVal lSymbolHandle As Integer, ByVal nErrCode As enuErrorCode)
    Sub OnStatusMessage(sMessage As String)
    Sub OnUserMessage(ByVal sMessage As String)
    Sub OnError(ByVal nErrCode As enuErrorCode, ByVal sErrDesc As String, ByVal sSource As String)
    Sub OnTimeSinceLastUpdate(ByVal nNumSeconds As Integer)
    ''' <summary>
    ''' The seven data arrays are parallel, with nNumRecs entries that matter; bEndOfData and
    ''' bCorrection flag the batch as a whole.
    ''' </summary>
    Sub OnDataChange(ByVal lSymbolHandle As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumRecs As Integer, ByVal adDateTime() As Date, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal afOpenInt() As Single, ByVal bEndOfData As Boolean, ByVal bCorrection As Boolean)
    ''' <summary>
    ''' anFields and avValues are parallel, so avValues(i) is the new value for anFields(i), and
    ''' nNumFields gives how many pairs are present.
    ''' </summary>
    Sub OnFieldChange(ByVal lSymbolHandle As Integer, ByVal nNumFields As Short, ByVal anFields() As enuField, ByVal avValues() As Object, ByVal bCorrection As Boolean)
    ''' <summary>
    ''' Carries the same kind of change as OnFieldChange, packed into one structure array instead of
    ''' two parallel arrays.
    ''' </summary>
    Sub OnMultiFieldChange(lSymbolHandle As Integer, nNumFieldChanges As Integer, atFieldChanges As t_RTFieldChange())
    Sub OnServerCorrection(ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

End Interface
