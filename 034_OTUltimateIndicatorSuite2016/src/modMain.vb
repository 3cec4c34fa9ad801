' Holds project naming constants and a log file name, all Friend, so visible only inside this
' assembly.
Option Explicit On
Option Strict On

Friend Module modMain
    Friend Const PROJECT_NAME As String = "Ultimate Indicator Suite Library"
    Friend Const PROJECT_NAME_SHORT As String = "UltimateIndicatorSuite"
    Friend Const PROJECT_NAMESPACE As String = "OTUltimateIndicatorSuite2016"

    Friend Const LOGFILE As String = "OT.log"
End Module
