''' <summary>
''' Holds the full product name, the assembly GUID, and the class and interface ID strings for
''' CBusy.
''' </summary>
Friend Module modGUIDs

    Friend Const PRODUCT_NAME_FULL = "OmniPilot 2016"
    Friend Const ASSEMBLY_GUID As String = "968E39F5-82D6-405C-A437-89712FB19FFF"

    'Omniaccount.CBusy
    Friend Const CBusyClassId As String = "827EB086-AF63-46E9-AF91-FE51B5B8DBB9"
    Friend Const CBusyInterfaceId As String = "FF750505-7772-45DE-9CE4-8165503E0603"

End Module
