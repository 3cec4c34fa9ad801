' Connection and request status codes start at -1 for failure, and implicit numbering makes
' enuRTNotInitialized 0, enuRTSuccess 1 and enuRTReconnecting 14.
Imports System.Runtime.InteropServices

<Guid("B16DA56E-D326-46EC-9357-047E24EA6EE7")>
Public Enum enuRTStatusCode
    enuRTFailure = -1
    enuRTNotInitialized
    enuRTSuccess
    enuRTServerClosed
    enuRTLogoff
    enuRTLogonFailed
    enuRTLogonOK
    enuRTMaxConnectionsReached
    enuRTUserNotFound
    enuRTPasswordNotFound
    enuRTSymbolNotFound
    enuRTTimeout
    enuRTConnectFailed
    enuRTInitializePending
    enuRTDisconnected
    enuRTReconnecting
End Enum
