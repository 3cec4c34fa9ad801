' Defines the project's fixed names, a key file path and an engine executable name as
' assembly-internal constants.
Option Explicit On
Option Strict On

Friend Module modMain

    Friend Const PROJECT_NAME As String = "DataStoreAPI"
    Friend Const PROJECT_NAME_SHORT As String = "DataStoreAPI"
    Friend Const PROJECT_NAMESPACE As String = "OTDataStoreAPI2016"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\DataStoreAPI.snk"
    ''' <summary>
    ''' Unlike the names above, this value carries the file extension.
    ''' </summary>
    Friend Const ENGINE_PROCESS_NAME As String = "OTDataStoreEngine2010.EXE"
End Module
