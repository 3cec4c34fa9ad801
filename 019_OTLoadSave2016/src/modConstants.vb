' Holds the library's full display name, short name and namespace as string constants.
Option Strict Off
Option Explicit On
Friend Module modConstants
	
	''The name of the library
	Friend Const PROJECT_NAME As String = "Load/Save Library"
	Friend Const PROJECT_NAME_SHORT As String = "LoadSave"
	Friend Const PROJECT_NAMESPACE As String = "OTLoadSave2016"
	
End Module
