' Defines the project's display name, short name and namespace as Friend string constants.
Option Explicit On
Option Strict On

Imports DrasaDex

Module modMain
	'Project information
	Friend Const PROJECT_NAME As String = "Data Settings"
	Friend Const PROJECT_NAME_SHORT As String = "NSDataSettings"
	Friend Const PROJECT_NAMESPACE As String = "NSDataSettings"

End Module
