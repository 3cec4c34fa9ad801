''' <summary>
''' Holds the assembly's fixed GUID string as a module-level constant.
''' </summary>
Module modGUIDs
	Friend Const ASSEMBLY_GUID As String = "C4C9A068-6E08-4CBF-9D84-4BD7D595BD7B"
End Module
