' Friend constants for the project's names, its namespace and its log file name, visible across
' the assembly.
Option Strict Off
Option Explicit On

Module modMain

#Region "CONSTS"
    Friend Const PROJECT_NAME = "TurtleTrader"
    Friend Const PROJECT_NAME_SHORT = "TurtleTrader"
    Friend Const PROJECT_NAMESPACE = "OTTurtleTrader2016"

    Friend Const LOGFILE = "OT.log"
#End Region

End Module
