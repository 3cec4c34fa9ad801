Option Explicit On

<System.Runtime.InteropServices.Guid(IOTTestingGUID)>
Public Interface IOTTesting
    ' Test hooks of the running program (041 CTesting).
    Sub CreateStandardProfile(ByVal sProfileName As String, ByVal bRealTime As Boolean, ByVal sList As String, ByVal nNumSymbols As Integer)
    Function FLRandomSymbol(ByRef sSymbol As String, ByRef sCountry As String, ByRef sSymbolType As String, ByRef nSymbolType As enuSymbolType) As Boolean
    ''' <summary>
    ''' aoDP and nNumDP are both ByRef, so the array and the number come back to the caller for the
    ''' given periodicity and compression.
    ''' </summary>
    Sub GetFocusListData(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef aoDP() As IOTDP, ByRef nNumDP As Integer)
End Interface
