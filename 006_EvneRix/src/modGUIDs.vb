''' <summary>
''' Holds GUID strings; CDATAENGINE_GUID equals CStoreEngine's ComClass GUID.
''' </summary>
Module modGUIDs

    Friend Const ASSEMBLY_GUID As String = "9410C8D5-24A7-4753-9B1E-3AC1802E7BB5"
    Friend Const CDATAENGINE_GUID As String = "E25AF857-1579-4CF4-8E4B-9EBE3FE77225"

End Module
