''' <summary>
''' Holds one fixed assembly GUID string, visible to all code in this assembly.
''' </summary>
Module modGUIDs

  Friend Const ASSEMBLY_GUID As String = "D96367BB-A8A1-4473-8FC5-F0B984E63673"

End Module
