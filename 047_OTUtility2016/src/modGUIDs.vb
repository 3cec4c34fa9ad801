''' <summary>
''' Holds fixed identifier strings as Friend constants, so only code in this assembly can refer to
''' them by name. Each value is written in the 8-4-4-4-12 hexadecimal grouping that System.Guid
''' parses. Most are grouped by a shared name prefix into a ClassId and InterfaceId pair, a few with
''' a third EventID. The rest stand alone with a _GUID suffix. There is no logic or state here, and
''' there is no runtime lookup: each Const's text is placed into every use site at compile time, so
''' editing a value changes the identifier that every referencing place receives.
''' </summary>
Module modGUIDs

	''' <summary>
	''' Not tied to any class prefix like the pairs below; it is the one constant whose name refers
	''' to the assembly as a whole.
	''' </summary>
	Friend Const ASSEMBLY_GUID As String = "5CB89BAC-D58A-4EB0-8026-D4275F71D349"
	
	''' <summary>
	''' Within a pair the two values differ, so swapping ClassId and InterfaceId would hand each
	''' user the other identifier.
	''' </summary>
	Friend Const CBusyClassId As String = "249B048C-944D-4FD4-A8F6-7CD1D73D3031"
	Friend Const CBusyInterfaceId As String = "DE988C26-9AF8-4CFE-9ADD-1156D48BBD68"
	
	Friend Const CClipBoardClassId As String = "A002DD05-945A-4FE4-B7D5-8F2990E030F6"
	Friend Const CClipBoardInterfaceId As String = "DA82D3B8-E055-4169-BA89-92B089BDDB46"
	
	Friend Const CGlobalsClassId As String = "ACB272CD-D711-4766-AA50-FB4E96B9AEC8"
	Friend Const CGlobalsInterfaceId As String = "4B94CF5A-E314-46F0-80F8-5A7F4594A2AD"
	
	Friend Const CSignalsClassId As String = "C24C281A-88E0-4F9A-ADA0-65DC8734AF4B"
	Friend Const CSignalsInterfaceId As String = "E978377E-60A3-484F-95FF-4BB9422FA13D"
	
	Friend Const CSecurityDescriptorClassId As String = "AD2C308A-3D1F-4C1B-B128-4F03E0C62156"
	Friend Const CSecurityDescriptorInterfaceId As String = "C01D86E8-F6E4-4D38-9A76-AC85A29AF6DD"
	
	Friend Const CSQLClassId As String = "CEB4C77B-5083-44DA-AA5D-82511E511E7F"
	Friend Const CSQLInterfaceId As String = "0ABB4FC6-43F6-4441-8FE4-6D6563A295F9"
	
	Friend Const CUtilityClassId As String = "F404EA00-5B75-48E9-BB99-0AE4896525AD"
	Friend Const CUtilityInterfaceId As String = "ED45B1D2-05FA-4564-8C86-93D2AF2FC987"
	
	Friend Const CMenuItemClassId As String = "9C2E83A1-8DAD-43EA-93EE-7A7256CAC0E4"
	Friend Const CMenuItemInterfaceId As String = "181F3DED-5088-487B-B73F-E74FCA873A24"
	''' <summary>
	''' This prefix, like CContextMenu, ctlCmbPC and frmDataPeriodsAdd, carries a third EventID
	''' constant beside its pair; those four are the only triples here.
	''' </summary>
	Friend Const CMenuItemEventID As String = "4C10B80C-BCD5-406F-BDEA-7AD0EE7ED551"
	
	Friend Const CContextMenuClassId As String = "54B8974D-789C-4967-A1B0-657FD3184B46"
	Friend Const CContextMenuInterfaceId As String = "155AFD23-9118-42A3-B266-81FCBB2997C3"
	Friend Const CContextMenuEventID As String = "BF453A0A-7D7B-47D8-A120-3766984F9B1B"
	
	Friend Const CPeriodClassId As String = "11CE6C12-96E2-42F7-BE6C-77260DFC7668"
	Friend Const CPeriodInterfaceId As String = "2C0F584F-0234-4CDE-87D3-81864BAD74D2"
	
	Friend Const CPluginsClassId As String = "7B85C0E0-31E8-4530-BC7B-8DE04711CD7B"
	Friend Const CPluginsInterfaceId As String = "C8D3AC41-26F4-4B54-BAE4-90C238E933F5"
	
	Friend Const CIniClassId As String = "647C1B4C-804A-46E5-81FB-72A9A1D527CB"
	Friend Const CIniInterfaceId As String = "2DAF0DEF-2AC9-4232-AD6D-D578AB4B5BA8"
	
	Friend Const CPlotTemplateCollectionClassId As String = "FF00BF56-0923-4CDE-BFBE-6CB313209371"
	Friend Const CPlotTemplateCollectionInterfaceId As String = "96C0881A-D7B7-4264-AE99-85AF716F106A"
	
	Friend Const CProfitDataClassId As String = "C6C159C7-03BB-4B7F-8403-2309C70EEFEB"
	Friend Const CProfitDataInterfaceId As String = "62AF5150-7438-4B4F-987D-1D92307ED0E6"
	
	Friend Const CWebRequestClassId As String = "B8B7C333-2A1B-411E-A8DB-15203CEA4CE2"
	Friend Const CWebRequestInterfaceId As String = "9F7FDB27-9A32-452A-9164-80EFF10241D0"
	
	''' <summary>
	''' These names begin with ctl rather than C, so a search by the C prefix misses them.
	''' </summary>
	Friend Const ctlCmbPCClassId As String = "884A146F-81A0-4CCE-BF32-1B65449910A1"
	Friend Const ctlCmbPCInterfaceId As String = "0B332456-2E02-4FD5-A563-3218516B3630"
	Friend Const ctlCmbPCEventID As String = "2741FEAA-97DE-44DF-9E3D-9E16083F4924"
	
	''' <summary>
	''' From here on, several names get a single _GUID constant instead of a ClassId/InterfaceId
	''' pair.
	''' </summary>
	Friend Const TypeProfit_GUID As String = "34823221-3433-4487-984C-91849931A304"
	Friend Const TypeProfitStats_GUID As String = "DB417FA2-24C9-41F2-B8B7-7F614AB22ECD"
	Friend Const enuSigSign_GUID As String = "AEE0CD9B-4F0A-43FB-A8A2-0CD2F932F81A"
	Friend Const enuMultiSelect_GUID As String = "97A53CAA-7663-4479-8542-B31681423DFA"
	Friend Const enuCPeriodDescription_GUID As String = "347B588B-DA44-4B89-8E6E-46CF8EF37D6A"
	Friend Const enuOSVersion_GUID As String = "8F18B578-060D-4B43-ACF6-7980A4F1FDDF"
	Friend Const ListItem_GUID As String = "16287E28-9F32-4EE4-B2CF-B3A03F59BB1B"
	
	Friend Const CMsgBoxClassId As String = "FAFA813B-31C5-40DF-B132-B046B6388E39"
	Friend Const CMsgBoxInterfaceId As String = "A1FB6BB1-1C74-4C59-AF03-B6EC64ED89AB"
	
	Friend Const ctlDropDownButton_GUID As String = "85227C02-8E6D-4F45-A8FF-C120D2E18B54"
	Friend Const ctlHistogramPlot_GUID As String = "F4C025C7-7B72-4279-9B88-16352DC741DB"
	Friend Const ctlCurvePlot_GUID As String = "B2813D31-8A07-4346-BDF5-D881AFD1462B"
	Friend Const ctlPlottableSettings_GUID As String = "AC7D541A-CB8C-4202-B0EC-9BCEB7AE9D3B"
	Friend Const ctlThreadSynch_GUID As String = "272C7D06-E582-4811-AE4F-0848EFEEF973"
	Friend Const ctlListBoxOwnerDrawn_GUID As String = "6B2463E0-0F1D-4608-B97F-81C578C8137A"
	Friend Const enuOwnerDrawn_GUID As String = "4F9B21F3-0765-412D-A191-857C27340443"
	
	''' <summary>
	''' These use ClassID and InterfaceID rather than the Id spelling above; Visual Basic
	''' identifiers ignore case, so references resolve either way.
	''' </summary>
	Friend Const CProfileClassID As String = "E55BFD47-730D-4FF6-B6B5-03CF723C7F53"
	Friend Const CProfileInterfaceID As String = "51D04219-ABD4-4E0F-A96C-E847BA0F4161"
	Friend Const CProfileDSSSettingsClassID As String = "1C4D7C5C-C980-47D3-9079-C69CA781EBC6"
	Friend Const CProfileDSSSettingsInterfaceID As String = "807367E9-BEEC-49BF-9F04-91E4BC181DB7"
	
	Friend Const CEventProcessingManagerClassId As String = "7C1BBDD2-9CA6-447F-B4EA-3CFB45AED884"
	Friend Const CEventProcessingManagerInterfaceId As String = "352B5F36-2598-4E68-A13E-2B0C0EB239C2"
	
	''' <summary>
	''' Single identifiers, following the same _GUID pattern as the names above.
	''' </summary>
	Friend Const IStrategyManager_GUID As String = "A3E0F4EC-994D-4721-A380-76C747647979"
	Friend Const ITradePeriodMgr_GUID As String = "7ED60CAE-9C2D-40DF-8647-34CB4DAF9C71"
	
	Friend Const frmDataPeriodsAddClassID As String = "EC544DA1-04B4-4FEE-8E03-EE73BE58D18D"
	Friend Const frmDataPeriodsAddInterfaceID As String = "82CB2A5D-9631-49FB-9300-1598AD99DEA0"
	Friend Const frmDataPeriodsAddEventID As String = "EEBAA6F3-9839-40E3-A22E-7FE38FE7962C"
	
	''' <summary>
	''' Declared apart from ITradePeriodMgr_GUID above, but it follows the same single-constant
	''' pattern.
	''' </summary>
	Friend Const ITradePeriodNotify_GUID As String = "B70CB0A6-A385-4B4B-AE74-CA44930C8906"
	
End Module
