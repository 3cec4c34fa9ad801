''' <summary>
''' Friend, so the GUID is visible only inside this assembly.
''' </summary>
Friend Module modGUIDs
    ''''<summary>
    ''''CLSID für BrokerageUI Assembly
    ''''</summary>
    Friend Const ASSEMBLY_GUID As String = "91F54FF2-7560-4303-B655-E8110411260E"
End Module
