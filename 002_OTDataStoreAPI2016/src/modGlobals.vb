' Exposes one shared CDataStoreAPI reference, Nothing until some code assigns it.
Option Explicit On
Option Strict On

Public Module modGlobals
    Public goDataStore As CDataStoreAPI
End Module
