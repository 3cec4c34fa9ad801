' Holds fixed GUID strings, one for the assembly and a class and interface pair for each of two
' types, as Friend constants visible only inside this assembly.
Option Explicit On
Option Strict On

Friend Module modGUIDs
    'class are always GUIDgen/33 / using http://www.guidgen.com/
    'interfaces use GUIDgen/1 / using http://www.guidgen.com/
    
    Friend Const ASSEMBLY_GUID As String = "802709BF-3641-49B0-AFFA-D4931CBECE99"

    Friend Const CResultsMgrClassId As String = "5E368ED3-DBB9-40A7-8971-9219D9301209"
    Friend Const CResultsMgrInterfaceId As String = "91BE9F70-E783-4338-BD7E-6DC5F1F91537"

    ''' <summary>
    ''' Like the pair above, these are bare hyphenated strings with no braces.
    ''' </summary>
    Friend Const CDataStoreLibClassId As String = "6CFD93F1-E5A1-4755-817B-278697134D3D"
    Friend Const CDataStoreLibInterfaceId As String = "56490BDD-F20A-4D35-A343-1AD4F939813D"
End Module
