Option Strict Off
Option Explicit On
''' <summary>
''' Holds fixed GUID strings for the project's COM-visible classes: one class ID and one interface
''' ID per class, plus a third event ID for a few of them. They are declared Const because Visual
''' Basic attribute arguments must be constant expressions, so a ComClass attribute can name them
''' directly, while a read-only field would not compile there.
''' </summary>
Friend Module modGUIDs

    ' project reference
	Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\OTProcess.snk"
	''' <summary>
	''' The ClassID and InterfaceID pairs below belong in ComClass attributes. Changing one breaks
	''' COM clients that are already registered against it.
	''' </summary>
	Friend Const ASSEMBLY_GUID As String = "DEBD1717-BF8A-4108-B82F-030891857F27"

    ' Class Guids
	Friend Const CAnalyzeClassID As String = "48BCD475-3BCC-4040-934A-CB93EED153C3"
	''' <summary>
	''' Each class ID is followed at once by its interface ID, and every GUID must be unique across
	''' the whole module, since reusing one would give two COM types the same registry identity.
	''' </summary>
	Friend Const CAnalyzeInterfaceID As String = "89F0A668-9127-4E49-95E5-8C2BB95D8D34"
	Friend Const CAnalyzeServerClassID As String = "ADF4BECA-4750-4A4A-A381-A40FAA0A7B82"
	Friend Const CAnalyzeServerInterfaceID As String = "57212350-CD1E-4A49-9015-A2DAB23E903F"
	Friend Const CDataServerClassID As String = "A61FECAD-51CA-414F-88C5-2E9A05F33510"
	Friend Const CDataServerInterfaceID As String = "37A99B12-6210-456F-AAD8-969038FA4663"
	Friend Const CDPMgrClassID As String = "3058B355-1E04-45B3-AFD4-00B573D8793D"
	Friend Const CDPMgrInterfaceID As String = "2BAA4BA3-6FB4-40CF-9673-BBB36A1F9FFF"
	''' <summary>
	''' Visual Basic identifiers are case-insensitive, so the Id versus ID spelling here is only
	''' cosmetic, and a new constant that differs from an existing name only by case would be a
	''' duplicate declaration.
	''' </summary>
	Friend Const CGlobalsClassId As String = "81EE538D-F3B6-469D-8C5B-71B9C75CCC0A"
	Friend Const CGlobalsInterfaceId As String = "C009D85B-375D-44F8-B9EA-D4F54D1DBDF9"
	Friend Const CProcessGlobalsClassID As String = "832513F3-D2E8-445B-BD09-7CD9D2E3046E"
	Friend Const CProcessGlobalsInterfaceID As String = "B5806B18-53A8-486F-8EFC-C4EC1EDD91DB"
	Friend Const CProcessLibClassID As String = "DF25E6DA-B4D2-404E-9CEB-D34ABBF671DA"
	Friend Const CProcessLibInterfaceID As String = "8080059D-0414-42AB-B053-B22344E09DE1"
	Friend Const CProfileClassID As String = "FBD2229A-D6C2-4AF0-94DA-70E6B0D8BCC0"
	Friend Const CProfileInterfaceID As String = "48D260CD-8B78-40C4-8C38-FDD0AE0B6FCD"
	Friend Const CRTDataClassID As String = "E0A06920-769F-4F8F-9AE6-3641D552E2BE"
	Friend Const CRTDataInterfaceID As String = "8C393F8D-489D-41DE-BA50-EDB4C2AC1B09"
	Friend Const CSymbolClassID As String = "A1B806E1-A14E-42AF-9B23-3921DA9D8A16"
	Friend Const CSymbolInterfaceID As String = "F53CC214-69FE-441D-B590-74CADC88DEE6"
	''' <summary>
	''' This pair must equal the two GUIDs in the ComClass attribute on CSymbolMgr.
	''' </summary>
	Friend Const CSymbolMgrClassID As String = "699A9D6D-D71B-494D-BC3F-95F976C47539"
    Friend Const CSymbolMgrInterfaceID As String = "DF2F5A11-E8A5-4339-BF53-09843A4AD8CE"
    ''' <summary>
    ''' Keep new entries in the same hyphenated 32-digit form without braces, matching every other
    ''' value in this module.
    ''' </summary>
    Friend Const CCOTDataClassID As String = "8E416856-052E-4328-94F5-FD07ABE9023F"
    Friend Const CCOTDataInterfaceID As String = "00CB5757-C62E-4761-91DA-7178CA72B84A"
    Friend Const CCOTCommodityDataClassId As String = "C8D259D0-3CB9-40AC-A39B-00E1FD112FA6"
    Friend Const CCOTCommodityDataInterfaceId As String = "56A502C1-A9D4-4524-8F89-38861B54BA2F"
    Friend Const CGraphicalObjectsClassId As String = "D9DECA33-4B33-45C9-A577-A804AF78144F"
    Friend Const CGraphicalObjectsInterfaceId As String = "4EBADC58-E16A-461E-8AF9-9A9B8C22B3DF"
    Friend Const CPersistenceGOClassId As String = "3EE25620-E3A1-4511-995F-32955D0BA7B0"
    Friend Const CPersistenceGOInterfaceId As String = "8E1F4AC9-E68D-4C0C-9DB9-BD5C7D6510A8"
    Friend Const CSecurityClassId As String = "B5909DD4-4165-4ADE-AFBC-F8DE5B9CE024"
    Friend Const CSecurityInterfaceId As String = "A081E626-9532-4C1D-BCB1-5E9204DD1303"
    ''' <summary>
    ''' The EventID GUIDs identify the COM event interfaces of their classes. Keep them stable
    ''' alongside the matching class and interface IDs.
    ''' </summary>
    Friend Const CSecurityEventID As String = "15C3CFC4-C5BA-4E8C-B580-0ED9BC0798EE"
    ''' <summary>
    ''' CSeasonality and CSeasonalityData are separate pairs, so classes whose names share a prefix
    ''' still each need GUIDs of their own.
    ''' </summary>
    Friend Const CSeasonalityClassID As String = "AD5BF89D-A856-41A1-BCD0-E99505C7F625"
    Friend Const CSeasonalityInterfaceID As String = "F8FF61E6-3CF0-42AB-9C2E-683E6038D917"
    Friend Const CSeasonalityDataClassID As String = "6361AA99-EA23-4241-B47E-E355FA2B1F3C"
    Friend Const CSeasonalityDataInterfaceID As String = "EDF57501-FE04-44A3-98BC-A7D91F3145F4"
    Friend Const CDSSManagerClassID As String = "78706609-E9D1-4B26-B63A-E52E284E6347"
    Friend Const CDSSManagerInterfaceID As String = "E42F8289-96D3-47CB-81C1-E486E39F6D4F"
    ''' <summary>
    ''' Only this class and CSecurity carry a third GUID for events, so the other classes expose no
    ''' COM event interface through this module.
    ''' </summary>
    Friend Const CStrategyRunnerManagerClassID As String = "2BDE4067-1DC3-4DF6-B6C6-54DBD1B7B606"
    Friend Const CStrategyRunnerManagerInterfaceID As String = "E159874D-D65B-495D-A092-437B74841B96"
    ''' <summary>
    ''' This third value lets the class pass class, interface and event IDs to the three-argument
    ''' ComClass constructor, which publishes its events to COM clients as a source interface. Note
    ''' the name ends in EventsID, unlike CSecurityEventID, so search for both spellings.
    ''' </summary>
    Friend Const CStrategyRunnerManagerEventsID As String = "1DBB5B5B-6211-4995-8704-24A8D8E56BA4"
End Module
