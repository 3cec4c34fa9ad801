' Holds fixed string constants for the library: its full and short display names, its namespace,
' and the path of the strong-name key file used for signing.
Option Explicit On
Option Strict On

Module modConstants
    ' *****************************************************************************************************
    ' DLL SECURITY KEY
    ' *****************************************************************************************************
    Friend Const PROJECT_NAME As String = "Exchange Manager Library"
    Friend Const PROJECT_NAME_SHORT As String = "ExchangeMgr"
    Friend Const PROJECT_NAMESPACE As String = "OTExchangeMgr2016"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\ExchangeMgr.snk"


End Module
