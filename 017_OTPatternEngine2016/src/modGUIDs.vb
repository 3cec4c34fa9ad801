' Collects GUID strings as Friend constants, so they are visible only inside this assembly. One
' GUID covers the whole assembly. Each class after it gets a class ID and an interface ID, and the
' security class alone adds an event ID. The values are plain strings without braces. Nothing here
' checks their format or uniqueness.
Option Strict Off
Option Explicit On

Friend Module modGUIDs
	'Universal
	Friend Const ASSEMBLY_GUID As String = "6F68B73E-E66D-4AD3-8189-59B1B834046A"

	'CActivePattern
	Friend Const CActivePatternClassID As String = "49CEB84A-7353-428A-8BD1-CBD1F29F3277"
	Friend Const CActivePatternInterfaceID As String = "D81E057C-ADF6-4E9F-BF4E-49A7E84F86E6"

	'CPatternEngineLib
	Friend Const CPatternEngineLibClassId As String = "5474142A-748D-4F31-810E-7D8E8F0A24B3"
	Friend Const CPatternEngineLibInterfaceId As String = "8DCDC374-3070-4C3F-8196-48248C84F2E5"

    'CPatternManager
    Friend Const CPatternManagerClassId As String = "AF18EAC2-DF35-4CD3-B5F9-CC7703E5F520"
    Friend Const CPatternManagerInterfaceId As String = "3ECF6AB4-BA32-4A64-A77F-388F5002E072"

    'CPatternTool
    Friend Const CPatternToolClassId As String = "B8BD2363-7631-4AFB-9BAD-839870DE7B4E"
	Friend Const CPatternToolInterfaceId As String = "D2CCF34A-09A5-4807-92A0-CFD6EBC97CCF"

    'CPatternInfo
    Friend Const CPatternInfoClassId As String = "51211CF3-8FD6-483F-B8EA-A7B50923211B"
    Friend Const CPatternInfoInterfaceId As String = "692EF0FA-580E-432D-914E-FF68F2BE4A13"

	'CSecurity
	Friend Const CSecurityClassID As String = "7884CC57-B88B-44A5-BB02-B48B1F936B3C"
	Friend Const CSecurityInterfaceId As String = "683447CF-180C-455B-8F64-7EE8743197EC"
	''' <summary>
	''' Only CSecurity has this third, event ID alongside its class and interface IDs.
	''' </summary>
	Friend Const CSecurityEventID As String = "18E99948-B070-48DE-BEDA-7646D6F81F54"

	'CTesting
	Friend Const CTestingClassId As String = "10B2429F-D041-400A-AAAE-C3B97A0AA12E"
	Friend Const CTestingInterfaceID As String = "DD47B21A-03C8-44C3-A971-5220141C1EBE"
End Module
