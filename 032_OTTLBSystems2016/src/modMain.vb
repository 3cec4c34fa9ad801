' Defines assembly-wide constants naming the project in long, short and namespace forms, plus the
' log file name.
Option Strict Off
Option Explicit On

Imports System
Imports DrasaDex.modConstants
Imports Microsoft.VisualBasic.FileIO
Imports DrasaDex

Module modMain


    Friend Const PROJECT_NAME As String = "Trendline Break Systems 2 Library"
    Friend Const PROJECT_NAME_SHORT As String = "TLBSystems2"
    Friend Const PROJECT_NAMESPACE As String = "OTTLBSystems22016"
    Friend Const LOGFILE As String = "OT.log"


End Module
