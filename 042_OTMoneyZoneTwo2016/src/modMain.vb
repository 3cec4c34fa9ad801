''' <summary>
''' Friend constants, visible across this assembly, give the library's names, namespace string and
''' log file name.
''' </summary>
Module modMain
	Friend Const PROJECT_NAME As String = "Money Zone Two Library"
	Friend Const PROJECT_NAME_SHORT As String = "MoneyZone2"
	Friend Const PROJECT_NAMESPACE As String = "OTMoneyZone22016"
    Friend Const LOGFILE As String = "OT.log"

End Module
