Imports System.Runtime.InteropServices

<Guid("1682801D-EE96-48C6-ABF2-2083F4ECCBFC")>
Public Enum enuProfileMode
    [enuInvalid] = -1
    ''' <summary>
    ''' Zero is EOD, so an unset field reads as a valid mode.
    ''' </summary>
    [enuEOD] = 0
    [enuRT] = 1
    [enuTest] = 2
    [enuSingleSymbol] = 3 ' 015 CAnalyze: a one-symbol profile, whose focus-list row is refreshed at once
    [enuProjection] = 4 ' 041 CBook: printing waits for the projected signals
End Enum
