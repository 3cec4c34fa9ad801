' Holds the assembly's GUID as a Friend string constant.
Option Explicit On
Option Strict On

Module modGUIDs
	Friend Const ASSEMBLY_GUID As String = "E5E7CA07-62A5-494E-9C61-2AC664BA2C78"
End Module
