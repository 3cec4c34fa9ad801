' Declares a named listener for analysis results for an instrument, timeframe and profile.
' NotifyVote carries a strategy's current and previous signals together with their Adv, OP and
' enum forms. NotifyPattern passes its pattern array ByRef, so a listener can replace the caller's
' array as well as read it, and NotifyThrottle takes no arguments.
Option Explicit On

<System.Runtime.InteropServices.Guid("9CC10697-B6DE-47C1-BE19-107A11540060")>
Public Interface INSAnalyzeNotify

    'UICOMPLETED
    ReadOnly Property Name() As String

    'UICOMPLETED
    Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalOP As Integer, ByVal nPreviousSignalOP As Integer, ByVal nCurrentSignalEnum As enuSignals, ByVal nPrevSignalEnum As enuSignals)

    'UICOMPLETED
    Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo)

    'UICOMPLETED
    Sub NotifyThrottle()

End Interface
