Public Enum enuNSError
    ''' <summary>
    ''' Members have no explicit values, so they are numbered from 0 in declaration order, and
    ''' enuNoError is 0, the default of any unassigned variable of this type.
    ''' </summary>
    enuNoError
    enuNotInitialized
    enuUserAbort
    enuServerNotAvailable
    enuDistrServerNotAvailable
    enuHistServerNotAvailable
    enuServerBusy
    enuInvalidUserPassword
    enuInvalidCookie
    enuAccountViolation
    enuAccessDenied
    enuNotEntitled
    enuInvalidSymbol
    enuTooManySymbols
    enuTimeout
    enuWinSock
    enuOutOfMemory
    enuSystemException
    enuParsingError
    enuInvalidPC
    enuNoDataAvailable
    enuConfigError
    enuNotConnected
    enuBadData
    enuInvalidArgument
    enuServerDisconnect
    enuUnknown
    enuInternetError
    enuRTScansServerNotAvailable
    enuOmniVestServerNotAvailable
    enuAnalyticsServerNotAvailable
    ''' <summary>
    ''' Inserting or reordering members above here renumbers every later member.
    ''' </summary>
    enuSignalsServerNotAvailable
End Enum
