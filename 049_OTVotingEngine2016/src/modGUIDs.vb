' Holds the fixed GUID strings for this assembly's classes, grouped by type, each usually as a
' class identifier and an interface identifier. Being Friend constants in a module, they are
' visible only inside this assembly and are substituted at compile time wherever they are
' referenced. Option Strict Off applies only to this file.
Option Strict Off
Option Explicit On 
''' <summary>
''' Module members are shared, so any code in the assembly can use these names directly without
''' qualifying them by the module.
''' </summary>
Module modGUIDs

    ''' <summary>
    ''' Stands apart from the paired class and interface identifiers that follow.
    ''' </summary>
    Friend Const ASSEMBLY_GUID As String = "2B625A50-0A8A-4292-95FB-A89D582F0F05"

    'Security
    Friend Const CSecurityClassId As String = "49A765AF-0D60-48E8-A37A-816DDA815291"
    Friend Const CSecurityInterfaceId As String = "5F4056DE-61BF-4A7E-8DFB-F7A6B08AA600"
    ''' <summary>
    ''' Only this group and the two settings-control groups carry a third, event, identifier
    ''' alongside the class and interface pair.
    ''' </summary>
    Friend Const CSecurityEventID As String = "4E85DCEC-4203-4F11-AE2B-A6474E16A24D"

    ' Data Provider classes GUIDs
    Friend Const CDPClassId As String = "A23D260D-2261-4CFD-96FD-AFD0A6F16579"
    Friend Const CDPInterfaceId As String = "8445D459-34C2-4EFB-80E9-D0C5F9347AFB"

    ' Voting Engine Classes GUIDs
    Friend Const CVotingEngineLibClassId As String = "DCC5D925-9182-4786-A213-A95D529A0FAF"
    Friend Const CVotingEngineLibInterfaceId As String = "1E25959C-AE7C-4FF2-A2CE-C9AEC490F791"

    Friend Const CProfileImportClassID As String = "23EE6958-BF60-4D2C-B3C0-698E62F46F12"
    Friend Const CProfileImportInterfaceID As String = "0B1209AE-AD07-45DA-8B54-BC7BDF234937"
    
    'StrategyManager class GUIDs
    Friend Const CStrategyManagerClassId As String = "B4569294-BEA6-4B17-A9A1-E440E9FEE480"
    Friend Const CStrategyManagerInterfaceId As String = "E930A1F8-19FC-4CF6-8CFC-317611BCE106"

    ' StopInfo class GUIDs
    Friend Const CStopInfoClassId As String = "B7D3D4DE-DAD2-43D9-9699-2E4D0F16057B"
    Friend Const CStopInfoInterfaceId As String = "B5C95822-EE05-4854-81DF-3FA852D95E69"

    'Testing class GUIDs
    Friend Const CTestingClassId As String = "BA823FCD-0C12-451A-B921-62C85975B80E"
    Friend Const CTestingInterfaceId As String = "A685FCB6-E41D-4AAF-B663-447B21E76506"

    ' DLL GUIDs.
    Friend Const gsINSLoadSaveGUID As String = "{F2D2C5BF-3EC6-40A5-9254-43490928096C}"
    ''' <summary>
    ''' Unlike every other constant here, these values keep their surrounding braces, so code
    ''' comparing them with the bare forms above must allow for that difference.
    ''' </summary>
    Friend Const gsOTBaseGUID As String = "{B6086212-D810-40F3-8793-1AE1F1C1EDAF}"
    Friend Const gsINSPlottableGUID As String = "{AB5CF5F1-C67C-412E-AAB3-F5599D6E8B4F}"

    'DSS Controls and Objects GUIDs

    ' DSS Settings control
    Friend Const ctlDSSSettingsClassID As String = "01B33AA8-5255-4240-AE7C-0278BE7ED3B7"
    Friend Const ctlDSSSettingsInterfaceID As String = "2B13D9F3-0745-4CDF-BC65-1F7F8830A459"
    Friend Const ctlDSSSettingsEventID As String = "93748FF1-B145-4E59-8533-221B81DAFC76"
    ' Simulation DSS Settings control
    Friend Const ctlSimulationDSSSettingsClassID As String = "E9642ED4-B0F3-4BBA-B08E-9761BD99259B"
    Friend Const ctlSimulationDSSSettingsInterfaceID As String = "9474C4B3-D7AD-43B2-96A0-D3E71202560A"
    Friend Const ctlSimulationDSSSettingsEventID As String = "78336E3E-8909-4F97-892A-0F9D55424B44"


    ' Trade Scope Manager classes GUIDs
    Friend Const CTradeScopeMgrClassId As String = "16476CEB-FDF4-4F41-8A61-98BE9F76605D"
    ''' <summary>
    ''' Each value stands for one type's identity, so anything that stored an old value will no
    ''' longer match after it is edited.
    ''' </summary>
    Friend Const CTradeScopeMgrInterfaceId As String = "6D6557FA-9A2C-4720-9F75-90532BDBB447"

End Module
