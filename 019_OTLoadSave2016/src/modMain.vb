' Holds the database file name, appended to a path, and the strong-name key location.
Option Strict Off
Option Explicit On
Friend Module modMain
	
	Friend Const PRODUCTMDB As String = "\OT.otd"
	Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\LoadSave.snk"
	
End Module
