''' <summary>
''' Friend, so this GUID is visible only inside this assembly.
''' </summary>
Friend Module modGUIDs
    ' *****************************
    ' * project GUIDs
    ' * this is the master assembly GUID
    Friend Const ASSEMBLY_GUID As String = "B7C92BB4-AD4C-4D6A-AA10-CF73B131DA9C"
    ' *****************************
End Module
