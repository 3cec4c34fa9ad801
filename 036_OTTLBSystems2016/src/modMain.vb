''' <summary>
''' Gathers project-wide naming constants: the full and short project names, the namespace string
''' and the log file name.
''' </summary>
Friend Module modMain
    Friend Const PROJECT_NAME                       As String = "Trendline Break Systems 3 Library"
    Friend Const PROJECT_NAME_SHORT                 As String = "TLBSystems3"
    Friend Const PROJECT_NAMESPACE                  As String = "OTTLBSystems32016"
    Friend Const LOGFILE                            As String = "OT.log"
End Module
