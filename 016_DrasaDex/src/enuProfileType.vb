Imports System.Runtime.InteropServices

<Guid("0AE888BD-D080-407B-A261-B2E3EF543689")>
Public Enum enuProfileType
    [enuInvalid] = -1
    ''' <summary>
    ''' Zero is Stocks, so an unset field reads as a valid type.
    ''' </summary>
    [enuStocks] = 0
    [enuFutures] = 1
    [enuFunds] = 2
    ' 041 mdiMain: a profile on a remote database
    [enuRemote] = 3
End Enum
