' Fixed GUID strings used as COM identities: one for the assembly, plus a class id and an
' interface id for each exposed load/save class. These values identify the registered classes and
' interfaces, so changing one makes existing registrations and clients refer to a different
' identity.
Option Strict Off
Option Explicit On
Public Module modGuids
	
    ''Project guids
    Friend Const ASSEMBLY_GUID As String = "8AFBC6B4-2EB8-424A-865D-7EAAACC8849D"

    ''Interface Guids
    Friend Const CLoadSaveLibClassId As String = "C1C778DA-A5BF-4455-81F3-E03DD9B34703"
    Friend Const CLoadSaveLibInterfaceId As String = "D81BF0B0-EF68-44C4-A10F-8127CDEDAA50"
    ''' <summary>
    ''' Each class id is followed by the interface id of the same class.
    ''' </summary>
    Friend Const CLSAIQClassId As String = "C9F25524-4BD8-415E-80A0-DB67C44F0077"
    Friend Const CLSAIQInterfaceId As String = "79C1324D-005D-438E-8854-675E13022F94"
    Friend Const CLSMetaStockClassId As String = "E02CE683-A12F-4B4C-83A8-8156E3A5099E"
    Friend Const CLSMetaStockInterfaceId As String = "83B03282-1882-4C7E-ACC0-127EB94BA690"
    Friend Const CLSNirvanaClassId As String = "FBB63345-AF0C-4126-B2BA-D87000D2252D"
    Friend Const CLSNirvanaInterfaceId As String = "A1FA2F82-BB28-4948-A2C5-EF86FD6CBB86"
    Friend Const CLSTC2000ClassId As String = "B49468AD-D39B-4857-BBE3-DE2561159C7D"
    Friend Const CLSTC2000InterfaceId As String = "DD89EAE8-7BD5-48BB-9E0F-F6AA0E2D52DB"
    Friend Const CLSCSVClassID As String = "5DDD3CCC-8F8B-45B6-9E46-C3B4250766E1"
    Friend Const CLSCSVInterfaceID As String = "13E68BC4-66F4-4EC0-B558-61B628E997B0"
    Friend Const CTestingClassId As String = "158E426D-3636-49A9-BA40-DCC2A81D5711"
    Friend Const CTestingInterfaceId As String = "1086F97A-C801-4BC1-87EC-6D1BECADC273"
    Friend Const CLSCSIClassId As String = "6B175382-DC81-4B02-BEDA-AA12447B0600"
    Friend Const CLSCSIInterfaceId As String = "364ECD55-5AB4-48D1-98FD-8E1C675FA484"

End Module
