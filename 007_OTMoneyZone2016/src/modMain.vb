Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' Friend constants, visible only inside this assembly; PROJECT_NAME_SHORT also sets the trace file
''' name.
''' </summary>
Module modMain

  ''ProjectName for this 2016 project
  Friend Const PROJECT_NAME As String = "Money Zone Library"

  ''ProjectName for this 2016 project (shorter version)
  Friend Const PROJECT_NAME_SHORT As String = "MoneyZone"

  ''Base Namespace that will contain this 2016 project
  Friend Const PROJECT_NAMESPACE As String = "OTMoneyZone2016"

  ''Constants
  Friend Const LOGFILE As String = "PELTAVIK.log"


End Module
