#Region "Library-modGUIDs"

''' <summary>
''' A VB Module cannot be instantiated and its members are implicitly Shared. Every constant here
''' can therefore be reached by bare name from anywhere in the assembly. There is no object to
''' create, no run-time state and no initialization order to respect, because the module holds
''' nothing but Friend Const strings.
''' </summary>
Module modGUIDs
'****************************************************************
'---------------------------------------------------------------
'Note 1:  This module should be at the top of the project
'         references window
'---------------------------------------------------------------
'Note 2:  This module uses all the names and only the names from
'         all the interface and event source modules
'---------------------------------------------------------------
'****************************************************************
' These constants are meant to be used within the dll being
'   compiled and not any other places
'****************************************************************
Friend Const ASSEMBLY_GUID As String = "B6086212-D810-40F3-8793-1AE1F1C1EDAF"
'****************************************************************
'module GUIDS
'=======================
'dummy CBaseLib CLASS
'=======================
Friend Const CBaseLibClassId As String = "336036FC-87E5-4675-BB44-A8F271CC6AB3"
''' <summary>
''' CBaseLibInterfaceId sits beside CBaseLibClassId under one prefix, but a class identity and an
''' interface identity are separate 128-bit values. If both are applied to the same COM class they
''' must differ, because COM looks classes and interfaces up by these numbers. Neither value is
''' derived from the other.
''' </summary>
Friend Const CBaseLibInterfaceId As String = "54E75B2B-0AB8-44B8-95DC-6CA695660C42"
'------------- alphabetical order -------------
'-- i --
Friend Const INSVotingSignalsGUID As String = "E30CCDBA-233A-412F-B571-7B87F7EAF5CD"
''' <summary>
''' Each value is 36 characters long: 32 hexadecimal digits grouped 8-4-4-4-12, joined by four
''' hyphens, with no surrounding braces. At 4 bits per hex digit, the 32 digits give the 128 bits of
''' a GUID.
''' </summary>
Friend Const INSVoteLineGUID As String = "9E6E7785-A740-4810-BE48-98091103D0FE"
Friend Const INSIndicatorGUID As String = "D6C7BFB7-09F2-47A8-B4A2-762118537C92"
Friend Const INSStopInfoGUID As String = "F6DFFE66-8F55-4DC5-B606-2749FF0B868A"
''' <summary>
''' The '-- i --' style headings group the lines only for reading. A Const's position inside the
''' module has no effect on its value or on any reference to it, so lines can be moved or regrouped
''' freely.
''' </summary>
Friend Const INSStrategyBlockGUID As String = "55C18EA4-FDDF-40BF-AF75-A3B777AE321E"
Friend Const INSMeasureGUID As String = "17E2A0F3-2021-4F13-9A23-A24EF275BE3F"
'-- o --
Friend Const IOTSystemGUID As String = "F48B8AED-9A4D-4A1E-92E5-428C90C39431"
'-- n --
Friend Const INSStopsGUID As String = "65E4C903-A602-4D09-96E4-DC60E24B8CC5"
''' <summary>
''' Friend limits every constant to this assembly. Another assembly cannot refer to these names; it
''' would need its own copy of the literal, and the two copies would then have to be kept in step by
''' hand.
''' </summary>
Friend Const INSSDKTestingGUID As String = "B9E8ADB3-774A-4B12-BD3B-E307AA05976C"
Friend Const INSAnalyzeNotifyGUID As String = "9CC10697-B6DE-47C1-BE19-107A11540060"
''' <summary>
''' Names that differ only by prefix, such as INSDataNotifyGUID here and IOTDataNotifyGUID further
''' down, are distinct constants with distinct strings. Choosing the wrong one still compiles, and
''' it silently gives a type the other one's identity.
''' </summary>
Friend Const INSDataNotifyGUID As String = "BACFE027-A131-44D0-9E00-0C1E0F145826"
'-- close out the I's --
Friend Const INSCalculationsGUID As String = "F86CBF95-9060-42AE-9565-2CB9EA768491"
Friend Const INSMouseGUID As String = "77C64038-59E1-40DD-A22C-300CA821C293"
''' <summary>
''' Const values are compile-time literals, so the compiler copies the string into each place that
''' names it. Editing a value here changes every use in this assembly at the next build. Anything
''' already registered or stored under the old string keeps the old one and no longer matches.
''' </summary>
Friend Const INSMouseCBGUID As String = "CAEDC225-C57F-43E0-8263-FA1DAA8E3C67"
Friend Const INSMouseFormGUID As String = "19F00FAF-9DEA-4351-A073-81B6D7F9F4B2"
Friend Const INSLoadSaveGUID As String = "F2D2C5BF-3EC6-40A5-9254-43490928096C"
'------------- alphabetical order -------------
'-- t --
Friend Const IOTTestingGUID As String = "9020AA7A-79F2-4E43-A946-A9B249F91F17"
'-- v --
Friend Const IOTVBAScriptNotifyGUID As String = "9F0BB098-1472-4B43-8F92-24A5DDA97F85"
'-- w --
Friend Const IOTWalkForwardGUID As String = "FD39F570-539F-4643-BE1C-37E202C5F527"
'-- b --
Friend Const INSBrokerCommGUID As String = "CBA24D36-1A2D-47F2-8797-AAFAC2BA779D"
'-- d --
Friend Const IOTDPMgrGUID As String = "899352C4-8B95-459D-928B-875776B45197"
''' <summary>
''' These are Strings rather than Guid values because a VB Const can hold only a primitive, a
''' String, an enum value or Nothing. Code that needs a System.Guid has to convert at run time, for
''' example with New Guid(INSSymbolGUID).
''' </summary>
Friend Const INSSymbolGUID As String = "AE81EA1D-E225-4A7F-B78A-B1422EBBC106"
Friend Const IOTCotGUID As String = "EA61E613-F7C8-476B-AB46-063F11954D77"
Friend Const IOTCOTCommodityDataGUID As String = "40D82F0C-E031-46AB-80CB-8A9CE33B1FE7"
Friend Const IOTSeasonalityDataGUID As String = "B23D5091-AEA7-4408-9B32-81E66D3CB1ED"
''' <summary>
''' Because they are constant expressions, these strings are legal as attribute arguments, which
''' require values known at compile time. A ReadOnly field, or a Guid built at run time, could not
''' be passed to an attribute in their place.
''' </summary>
Friend Const INSDPGUID As String = "E4070FB6-EB17-42DA-880E-F2FED1EB32A0"
Friend Const INSDisplaySettingsGUID As String = "4E2286ED-344B-417C-A4AA-31ABD9C2C986"
Friend Const INSPlottableGUID As String = "AB5CF5F1-C67C-412E-AAB3-F5599D6E8B4F"
Friend Const INSPlottableSettingsGUID As String = "545B4578-9ED0-4FFA-8F22-164052B88135"
'-- m --
Friend Const INSINIGUID As String = "98100784-363F-47BC-A57D-81B94F790D20"
Friend Const INSIndicatorLibGUID As String = "3E2F957A-D66E-4748-AE5C-BE5A846D29EF"
''' <summary>
''' The text after the apostrophe is a comment, and the space or tab before it is whitespace.
''' Trailing notes on a line never become part of the string value.
''' </summary>
Friend Const IOTRTDataGUID As String = "DFB31BA1-3A3E-4507-8ED1-00F366178AA7" '---- Version 2.5
'-- p --
Friend Const IOTDataNotifyGUID As String = "0D29092D-35E6-4F8C-84DE-B389BF93BFA3"
''' <summary>
''' A value that is not 32 hex digits in this layout makes New Guid throw a FormatException when it
''' is converted. A mistyped digit count therefore surfaces only at the point of conversion, not
''' when this file compiles.
''' </summary>
Friend Const IOTDataNotifyTicksGUID As String = "22717791-207B-4CFF-A703-CC5F4C6845F7"
Friend Const IOTDPGUID As String = "D0C37412-EFC3-4E52-81C3-3FF83CA6180F"
Friend Const INSTradePeriodPCGUID As String = "BD2AC45D-92E4-4607-8B12-5E92D9758A80"
'-- g --
Friend Const IOTGraphGUID As String = "848C62CF-2E28-4671-84C6-D4E0FCFFDCFB"
''' <summary>
''' Guid parsing ignores letter case, but String comparison with = under Option Compare Binary does
''' not. New Guid(IOTGraphManagerGUID).ToString() returns the lower-case form, which is unequal to
''' this upper-case constant. Compare both sides as Guid values, or compare case-insensitively.
''' </summary>
Friend Const IOTGraphManagerGUID As String = "E4CB9F71-0386-4296-93C0-8A7347E3BB03"
'-- r --
Friend Const IOTCollectionGUID As String = "2CB2D284-15A7-4E76-8E88-564A102DD70A"
Friend Const IOTPictureGUID As String = "8F278537-4171-4FB9-99BD-0DD14E414A7F"
Friend Const IOTSystemPlotGUID As String = "85EA10D5-D269-4FBC-9F65-6F10CA9C82C9"
''' <summary>
''' Plain and extended variants, such as IOTSystemPlotGUID and IOTSystemPlotExGUID or IOTSignalsGUID
''' and IOTSignalsExGUID, carry unrelated values. Nothing in one string is derived from the other,
''' so a new variant needs its own freshly generated value rather than an edited copy.
''' </summary>
Friend Const IOTSystemPlotExGUID As String = "F68D42D0-88FB-4104-8A65-80A5F77BA468"
Friend Const IOTSignalsGUID As String = "E2E7200F-C9A6-4DE9-8B8E-24C45AE27231"
Friend Const IOTSignalsExGUID As String = "79500B43-CC6B-48CF-8F27-309FB8867642"
Friend Const IOTDownloadGUID As String = "3257919D-731F-4B78-BC24-D049D9FED298"
Friend Const IOTProcessGUID As String = "AB4FADB5-7B5E-4B27-A71E-E16C76D92BA4"
Friend Const IOTProcessStatusGUID As String = "0F161013-CB63-484E-9262-D83B0A1D8A25"
''' <summary>
''' The suffix style varies through the module: GUID, _GUID, Id and ID all appear. The compiler
''' attaches no meaning to any of them; only the exact identifier matters when a constant is
''' referenced.
''' </summary>
Friend Const IOTProcessV2GUID As String = "C2C68856-0A97-4BED-B759-D09B47B31124"
Friend Const IOTRealTimeV2GUID As String = "C9F72492-1FC5-4026-AED0-1AAA9F529010" '---- Version 2.5
Friend Const IOTRealTimeClientGUID As String = "415CB01C-B150-4534-AA61-250203C2AA8D" '---- Version 2.5
'-- se --
Friend Const INSTimeZoneMgrGUID As String = "E60AF40B-9B30-4E70-B526-6B10A3AFA076"
''' <summary>
''' If another module in the same namespace declares a member with one of these names, a bare
''' reference becomes ambiguous and fails to compile. Qualifying it, as in modGUIDs.INSTimeZoneGUID,
''' resolves which one is meant.
''' </summary>
Friend Const INSTimeZoneGUID As String = "7EF39152-CFCD-4E11-83AF-A026E44CE544"
' -- i --
Friend Const INSChartGUID As String = "21F1065F-8D67-4A4E-A4AE-BFC7B8164F6D"
''' <summary>
''' Nothing ties a constant to the type its name suggests. The link exists only where some
''' declaration or call passes this string, so renaming a type does not rename its constant, and
''' renaming a constant does not rename the type.
''' </summary>
Friend Const INSChartMenuEventsGUID As String = "D5EA913A-2B09-4B04-A53E-8531B7496FDA"
' -- e --
Friend Const enuChartRightClickGUID As String = "2CD9ADD9-EF60-46E6-9750-2DB1B375A8D8"
'*******************************************************************
Friend Const IAccount_GUID As String = "86C272AC-47E7-477B-8F21-9BFE91E5EAF2"
''' <summary>
''' If two constants held the same value, two types would share one identity wherever both are used
''' as identifiers. When adding or pasting a line, make sure the new value does not repeat one
''' already present anywhere in the module.
''' </summary>
Friend Const IAccountCollection_GUID As String = "D7B5D53F-0463-427C-BD9F-634FB6008884"
Friend Const IAccountEventsNotify_GUID As String = "6832F3BB-0F5B-4113-8D10-3B8FB5B5E569"

Friend Const IAlert_GUID As String = "AD5A812D-37B0-4F79-A3E9-37887560421D"
''' <summary>
''' IFulcrumNotify_GUID is grouped here beside the alert constants rather than with IFulcrum_GUID
''' further down. The grouping is for reading only and does not affect how either constant is used.
''' </summary>
Friend Const IAlertManager_GUID As String = "1C4304FD-05D8-4E14-92F2-87C127D0D780"
Friend Const IAlertNotify_GUID As String = "358B43C4-FDBD-4536-9F77-71B7479AF5C6"
Friend Const IFulcrumNotify_GUID As String = "84AC6309-4AEB-41B5-909F-5ADFF8619DDA"

Friend Const IAnalyze_GUID As String = "ACFEB817-33E7-49D1-832C-B843848E3DFE"
Friend Const IAnalyzeManager_GUID As String = "54623512-3175-46F4-BF7D-9ECB4A168148"

Friend Const IBrokerClient_GUID As String = "80DF98D9-B6BD-4D69-972C-1D751892FD70"
''' <summary>
''' A collection and its element, such as IBrokerClient_GUID and IBrokerClientCollection_GUID, are
''' independent identities with unrelated values. Matching one string never matches the other.
''' </summary>
Friend Const IBrokerClientCollection_GUID As String = "2ACE88B9-30EE-44FC-8819-4EEAEF9DD5AA"
Friend Const IBrokerEventsNotify_GUID As String = "A8323A88-1555-4639-ADBE-5F1CF0539651"
Friend Const IBrokerManager_GUID As String = "406A5044-B4CF-46D4-B3B8-49DABE1313F9"

Friend Const ICIDE_GUID As String = "E8005866-882C-4C0A-8534-4E80AF20AE53"

Friend Const IDataManager_GUID As String = "521E4E3F-FA9F-42B4-9FAA-76F5D26CBE48"

Friend Const IGameControl_GUID As String = "B3758787-9E96-4D21-92AA-97B242747925"

Friend Const ILabControl_GUID As String = "06D33044-CBA6-4D09-AE2A-19C1194D7686"

Friend Const INSBrokerage_GUID As String = "FB270E98-33D6-436F-9D27-C1192E19200E"
''' <summary>
''' A new entry needs a freshly generated value. Guid.NewGuid().ToString("D").ToUpperInvariant()
''' produces the same 36-character, upper-case, brace-free layout used throughout this file.
''' </summary>
Friend Const INSCollection_GUID As String = "A9A43D67-43AF-4064-867A-652EB4944101"
Friend Const INSGenericCallback_GUID As String = "62FFC0F8-F6AE-45E6-997D-86A23DD5D990"

Friend Const IOrder_GUID As String = "8E0996D1-2F7B-4F1D-B6A0-E0FF39AD71F1"
Friend Const IOrderNotification_GUID As String = "8FB862B3-5F27-4370-888C-D49F8324AC98"
Friend Const IOrderNotificationCollection_GUID As String = "8154DC42-77CE-4A4F-9C02-0908441431FC"
Friend Const IOrderSupport_GUID As String = "A17DA600-D8C0-4C61-A905-A4D7F043CFF6"
Friend Const IOrderCollection_GUID As String = "7F0A135A-EF16-44B5-9CFA-A8CE804E6ABE"
Friend Const IOrderEventsNotify_GUID As String = "0A7A58B1-DD62-4BE3-B582-1C64AD674811"
Friend Const IOrderHistoryList_GUID As String = "970980DB-1549-4AA9-B54A-B4EAC380DE83"

Friend Const IOTAnalyzeNotify_GUID As String = "CC3D32F2-03A1-4361-8C8B-3016A1781C79"
Friend Const IOTGraphNotify_GUID As String = "F71CA767-7820-47B3-8230-BDB169CDB245"
Friend Const IOTSignalWatch_GUID As String = "8ABB7F18-0921-449F-A90C-EEAF73A72DED"
Friend Const IOTUIDataServer_GUID As String = "D48AE52E-5E67-4180-87BC-1B10D6E5FDBD"
''' <summary>
''' The IOT-prefixed entries in this block use the _GUID suffix, while the IOT entries earlier omit
''' the underscore. Both forms compile the same way, so a search for a constant has to use the exact
''' spelling.
''' </summary>
Friend Const IOTUtility_GUID As String = "370E1D23-C79B-4872-8FCA-B2FE4FD711C4"

Friend Const IOrderNotificationEventsNotify_GUID As String = "92F36918-49D5-4020-B539-9DFAA9E2736D"

Friend Const IPosition_GUID As String = "1A9AD615-B989-4E0D-8516-DC10B1634061"
Friend Const IPositionManager_GUID As String = "4663D205-C8AA-452D-8312-8EA4D5F3A45E"
Friend Const IPositionCollection_GUID As String = "83902F65-5AC8-491A-B526-C800FBDC1B95"
''' <summary>
''' The history and current collections, IPositionHistCollection_GUID and IPositionCollection_GUID,
''' hold different values. Anything that must recognise both has to check against both strings.
''' </summary>
Friend Const IPositionHistCollection_GUID As String = "DF18520C-CA6A-4B83-8113-A18E8C770773"
Friend Const IPositionEventsNotify_GUID As String = "0AF23F92-754F-4508-AA10-94EF0CD1BAE3"

Friend Const IQuoteEventsNotify_GUID As String = "8932B529-67FE-4731-90E0-6CF5E2DA4810"
Friend Const IQuoteManager_GUID As String = "297DF662-B588-4B23-BED1-4CF9E455FEC4"

Friend Const IRoute_GUID As String = "8FEA4F24-D7BE-4E38-87FA-6B460FEFEDD4"
Friend Const IRouteCollection_GUID As String = "1669FACE-C0F3-430C-8D1A-FC3F9BD58E68"

Friend Const IRTManagerEvents_GUID As String = "E47CC660-E657-4C15-B331-54278C4AC202"

Friend Const IFulcrum_GUID As String = "28415E5C-C59E-4E62-8E95-A4DFA7D4EFD5"

'*****Version 2.5 Pick List*****
Friend Const IFulcrumManager_GUID As String = "ED2E7101-6C92-4BAD-8636-48D654B41CC5"
''' <summary>
''' "{" &amp; IMoneyZoneModuleBase_GUID &amp; "}" is still a constant expression. It gives the
''' 38-character braced form (36 characters plus two braces) that COM uses under registry CLSID keys
''' and that Guid.Parse also accepts. The stored value itself stays brace-free.
''' </summary>
Friend Const IMoneyZoneModuleBase_GUID As String = "2148485F-F7D2-4F74-8687-B0CD0079C67A"
Friend Const ISeasonalityModuleBase_GUID As String = "7765F73B-9CA5-45CF-B120-15750F1799A3" '---- Version 2.5
Friend Const ITradeCondition_GUID As String = "B5789A75-8726-4ED6-9311-6C023E16124B"
Friend Const ITradePlan_GUID As String = "4F2720D5-C24F-4EFA-9A5E-F72B14ABF133"
Friend Const ITradePlanTemplate_GUID As String = "0BAA4D86-D56D-42B9-96A8-8FA85E2FE85E"
''' <summary>
''' Friend controls name access, not what ships. Each Const is emitted as a literal field in the
''' assembly metadata, where reflection can read it. An InternalsVisibleTo attribute on this
''' assembly would let a named friend assembly refer to these constants directly.
''' </summary>
Friend Const ITradePlanManager_GUID As String = "9FF88AAE-B42C-4C87-A9B6-06DBB84A64D7"
Friend Const enuInvestmentMethod_GUID As String = "2EA6F2B5-5E20-4790-9547-EFF8CD0431FE"
Friend Const ITradePlanOrder_GUID As String = "2A35D7D0-07C1-49E4-A405-4A6E2A78FC4A"
Friend Const ITradePlanState_GUID As String = "BE3B84D7-0F7C-4EC2-98C2-0463BF329C89"
Friend Const ITradeStep_GUID As String = "69DA5095-85C2-4CFB-AF44-965DAC500E17"
Friend Const IMultiLeg_GUID As String = "C893C930-567E-4016-9E35-03DEB87D0847" 'MultiLeg
'Notifications
Friend Const ITradePlanEventsNotify_GUID As String = "F693C0C9-1025-4B41-A967-05A7F085FB7C"
'*******************************************************************
Friend Const IWindowInfo_GUID As String = "0E0E7D50-688A-402B-9E33-2672F1D4BE49"

Friend Const IDataStoreResult_GUID As String = "1C2432B4-3157-4FAC-AE61-DE3159E7F831"
Friend Const IProfitData_GUID As String = "3B68DC5E-ABE8-4058-B763-9BA4B3D1A184"

Friend Const ICommandProcessor_GUID As String = "61CE010E-4B9E-4AAF-B165-598F5EF328F2"

Friend Const IOTListBoxOwnerDrawn_GUID As String = "FC22E6CF-51CD-4068-AAAA-C6C474E4F895"
Friend Const IWorld_GUID As String = "84BCC535-8FEB-4D8D-A1BA-8DFDBFAAF641"
Friend Const IOmniScans_GUID As String = "8A2729FD-6D9A-4C61-BCBF-A8B53F3D9767"
''' <summary>
''' Whether a constant serves a class, an interface or a record cannot be told from its string,
''' because every value shares one format. The name is the only label, so it has to be kept accurate
''' by hand.
''' </summary>
Friend Const IOmniScansList_GUID As String = "428500DF-2141-4A73-B739-5010821550CF"

Friend Const IDataServer_GUID As String = "3B471F14-6FDF-43E0-AB65-2F108EA7D858"

'Easy Setup
Friend Const IEasySetupManager_GUID As String = "D5C0E8BD-26BC-4B4C-89DA-02D2582DA257"
Friend Const IEasySetup_GUID As String = "5F19E879-62CA-4C55-90BB-7D085DCA58EB"
Friend Const IEasySetupColumn_GUID As String = "6060B3A1-E147-4535-A717-822573C8B668"

'Dynamic Trend
Friend Const IDynamicTrendManager_GUID As String = "459A035D-95AE-4B72-A769-9F728CC5DD41"
Friend Const IDynamicTrend_GUID As String = "6F245415-E6DB-4EB3-B5ED-1A8E88F05F78"

'Options Enhancements.
Friend Const IOptionContract_GUID As String = "17FEB846-C0F8-4761-9A26-EE4E370C9B73"
Friend Const IOptionable_GUID As String = "7A107DE0-D4A5-4EAE-BA53-CC5033A809A8"
Friend Const IOptionsManager_GUID As String = "7720AEB3-3CB9-4B4A-99D9-9227E4840A71"
'FINDER
Friend Const IOptionFinderSettings_GUID As String = "5138EF45-A8BF-4F0E-AB14-64CD55A7477D"
Friend Const IOptionSearchSettings_GUID As String = "506B9657-9E91-44C6-88DD-F57D5894C0C0"
Friend Const IOptionSearchEquivalency_GUID As String = "B93384BE-0E91-428E-9AFB-AE87218E56B2"
Friend Const IOptionSearchDistance_GUID As String = "1C417A5F-043A-411C-A9A7-77EF3760457B"

'Omni Data Downloader
Friend Const IOmniDataDownload_GUID As String = "BAEAD6B4-B419-4281-AAAE-8E7A78A8DB67"
Friend Const IOmniDataBatchDownload_GUID As String = "DFC1E7AE-4C93-4C47-8D3A-683599876920"

'2.5.5
Friend Const IPairTraderModuleBase_GUID As String = "DA9EAB99-7054-4F5D-92B3-79F252203B55"
Friend Const IPeriod_GUID As String = "B590CCFD-F03F-4FE7-ADE9-33725940E031"

'Dynamic Strategy Section
Friend Const IDSSManager_GUID As String = "1D51BAA4-628C-4756-8A21-919AB531A71F"

'Strategy Runner
Friend Const IStrategyRunnerManager_GUID As String = "6DDEFB8F-0259-499F-AA7E-F9DE43BE2C04"
''' <summary>
''' Guid.Parse and New Guid both accept this 36-character form. Guid.TryParse returns False instead
''' of throwing, which suits checking a string read from outside before comparing it with these
''' constants.
''' </summary>
Friend Const IStrategyRunnerSubscriber_GUID As String = "EB3C9B98-4B6A-437D-BE1D-7BF7C78E7FC4"

'SDK
Friend Const ISDKAuthorize_GUID As String = "B6BB7050-D0B9-4D57-9AFF-55F32C56CB8D"

'VotingEngine
Friend Const IVotingEngineLib_GUID As String = "088D7381-430B-4A30-81B1-77FF34F61875"	'Voting Engine

'CSF Data
Friend Const CSFDataClassID As String = "0B72A7FD-4CFB-47E0-A387-3D65DB9521AE"
''' <summary>
''' CSFDataInterfaceID ends in ID while CBaseLibInterfaceId ends in Id. VB identifiers ignore case,
''' so that difference matters only to text searches. For the same reason, two declarations here
''' that differed only in case would clash and fail to compile.
''' </summary>
Friend Const CSFDataInterfaceID As String = "E8448B77-0CDE-4ADE-9B6E-19D9776F3746"

'START OF ENU
Friend Const enuAccountValues_GUID As String = "EFFBC433-A6D1-47A2-B337-602977A8E6D5"
''' <summary>
''' From here the names carry enu or enum prefixes. A string in this module takes effect only where
''' something applies it, for instance a GuidAttribute on the matching enum. The prefix is part of
''' the identifier and must be typed as it stands: enuMode_GUID, but enumShutdownMethod_GUID.
''' </summary>
Friend Const enuBarPos_GUID As String = "D40B9337-9293-45E8-8E2B-3270E9BAF722"
Friend Const enuBrokerService_GUID As String = "2D0232B6-07E8-4680-99A5-D9CEC197D05F"
Friend Const enuBasketType_GUID As String = "6F4EE794-F0FB-4B05-8146-7A2212470733"
Friend Const enuBoxStyle_GUID As String = "9848A84B-9F36-4B6B-9196-83140C277282"
Friend Const enuCalculationMethod_GUID As String = "7A0ABC7C-4E32-47D4-A8D1-25DF06DED577"
Friend Const enuBrokerHistory_GUID As String = "D10E811F-CA3A-4CCC-A2E4-33519434E8D5"
Friend Const enuCalculationType_GUID As String = "7EE1BA4E-99B5-4550-8EFA-E4D7F59DA272"
Friend Const enuChartColorScheme_GUID As String = "7EC096E6-6CF6-47FC-ABCE-642CE90F4B5F"
Friend Const enuChartField_GUID As String = "038E7DC3-7D4B-4EA4-9BF6-618E297DA1EA"
Friend Const enuDataChangedType_GUID As String = "8E7CA5A3-7F25-4F5C-B004-2B1B861E3250"
Friend Const enuDPCalculationType_GUID As String = "5B558F17-C771-439A-8C6E-5A175BF8AAFB"
Friend Const enuErrorCode_GUID As String = "4B8E9595-39F7-4F80-B29A-9259956A1F2F"
Friend Const enuFieldType_GUID As String = "CE3C9EC2-54D7-4CE2-B7E9-A715D684129C"
Friend Const enuGraphProp_GUID As String = "22A39AAD-907D-4AF0-909E-E927136337C4"
Friend Const enuGraphType_GUID As String = "13C65389-398E-4A82-9CC6-EC7180C9875E"
Friend Const enuAITrain_GUID As String = "0F3B7943-5B69-4769-A8FE-809C1210169E"
Friend Const enuChartType_GUID As String = "5B5F30EF-1CFD-4C3B-9E25-F178CF76FC30"
Friend Const enuTargetMethod_GUID As String = "60EA64B7-B61D-497B-B968-E39983CBA541"
Friend Const enuTargetMode_GUID As String = "C6829015-658B-402C-AA13-4826A4545168"
Friend Const enuDirection_GUID As String = "2CB3A08F-4691-4550-B8AA-D4F7A07C773F"
Friend Const enuDPConfirmation_GUID As String = "4FC6CD39-4F79-4250-ABDB-704D2832CF8F"
Friend Const enuField_GUID As String = "1D22610F-01D5-4429-ADB0-766F4BA90286"
Friend Const enuFillStyle_GUID As String = "A197DCB2-095C-401C-A66B-1A0F09B1C188"
Friend Const enuKeyMasks_GUID As String = "F61E2207-AB46-4C9C-8DC3-9784394D56CB"
Friend Const enuLineStyle_GUID As String = "9F21F928-4F6F-45F8-B19B-6AAB011DFFBC"
Friend Const enuLockType_GUID As String = "114A7876-386F-4671-9877-8B8F40324E59"
Friend Const enuIndicatorType_GUID As String = "7322D123-69C4-46E2-AC69-32425B5F63FE"
Friend Const enuLineFlags_GUID As String = "77A9EE9B-E02A-4A42-B9ED-0D62CD6113F2"
Friend Const enumAcceptableSignals_GUID As String = "C568D2A9-BECF-423A-B34E-6F31AEBE1855"
Friend Const enumCalculationArrayType_GUID As String = "A25EEAC4-6C3D-4716-AEAE-83B15ACDE1D3"
Friend Const enumNotifyPriority_GUID As String = "1A3399AC-412F-4846-B6E0-AB0E5F3E3AC9"
Friend Const enuMode_GUID As String = "FD70F0A2-7173-40AF-B89F-B98357A28FB1"
Friend Const enuMouseButtons_GUID As String = "A4FD1249-0E6D-4DEE-9B6F-464265C2D1E0"
Friend Const enumShutdownMethod_GUID As String = "E6714FC2-E5A6-4449-BFA1-15B1E2D3BCDD"
Friend Const enuNeuralNetworkPass_GUID As String = "2E9A3587-6D53-4494-A725-14578EEDECF5"
Friend Const enuAnalyzedStrategies_GUID As String = "8FDC6A6E-88F1-4FF3-91F6-DFFD8A15099F"
Friend Const enuOrderModification_GUID As String = "8F9E97C7-35AB-4B79-9E01-75F96B72F15B"
Friend Const enuOrderTransactions_GUID As String = "08A280A3-7BEF-4D38-AC81-803E4E79F8CA"
Friend Const enuMousePointers_GUID As String = "A6C7E9FF-3C7F-430D-A5CB-83F23903B1D2"
Friend Const enumVBAScriptType_GUID As String = "0EBAA1BA-C25F-49CF-B29E-41AC06B15D15"
Friend Const enuNSTimeZone_GUID As String = "FC4A79FE-9716-495B-BA3B-3F65D799B661"
''' <summary>
''' GuidAttribute takes the GUID in this brace-free form. Braces needed elsewhere should be added
''' around the constant at the point of use, not stored in it, so that one stored form serves both
''' purposes.
''' </summary>
Friend Const enuParamType_GUID As String = "8EC75B9D-47D0-4012-89F3-99BB474E9A65"	'Fix 07-12-01
Friend Const enuPatternPower_GUID As String = "4DC52734-54D1-4DF4-AEDB-A78D1BB606FD"
Friend Const enuPCDChartZone_GUID As String = "16E6155A-720C-44E4-8816-3FF50B0CE06C"
Friend Const enuPCDGraphMode_GUID As String = "2C06509E-31D3-452E-94E6-33D97D88FFCD"
Friend Const enuPeriodicity_GUID As String = "A235D34C-838C-4725-AB5F-D9FD3B7552B7"
Friend Const enuPlotScale_GUID As String = "C77F09C9-7401-409F-8346-5453BD6BCA34"
Friend Const enuPriceScalePosition_GUID As String = "8A14DF1E-4C98-4E21-9F29-CB86929541D5"
Friend Const enuPriority_GUID As String = "2C28740C-564E-4CA4-91F4-27B39EE89D89"
Friend Const enuReportTypes_GUID As String = "3B98C33B-2566-4FB3-8FAF-AA4B3F158A85"
Friend Const enuPlaceOrderResult_GUID As String = "230FD09A-5605-42B7-93A7-A3D9911ADF70"
Friend Const enuPCDDrawMode_GUID As String = "6BBB2606-3500-4D1F-83D4-86D244F58712"
Friend Const enuPlotType_GUID As String = "5C64999F-3443-40AF-9500-2C34D9728421"	'Version 2.5
Friend Const enuRecalcChart_GUID As String = "4FF59445-08B3-4362-AD31-25FC8728833A"
Friend Const enuRTStatistic_GUID As String = "61B0428E-13E8-4129-981D-AEFB8D01DFDC"
Friend Const enuService_GUID As String = "5C9738D7-51A4-405A-9F70-F720DF0B82B7"
Friend Const enuSignalSign_GUID As String = "9FC3CAB6-4DEC-4C0B-A1BA-9267DCB6012C"
Friend Const enuSymbolClass_GUID As String = "5AC2B479-CB86-4076-80DB-9EC08D1FCD6A"
Friend Const enuSystemClass_GUID As String = "3F40FC6E-B064-4008-BB15-8D1535F3528B"
Friend Const enuTerm_GUID As String = "4AA7D6AF-E2E4-4ECB-A425-9EEE2075E488"
Friend Const enuSystemSignalsMethod_GUID As String = "456F8A76-1DA3-42DC-B259-DB1B9F82ADCD"
Friend Const enuTextAlign_GUID As String = "930AB6E8-EFD1-46A7-8BB4-DABD526C7399"
Friend Const enuTrackType_GUID As String = "71F3414F-3348-4342-BDB4-3F00202A8214"
Friend Const enuVotingStrategy_GUID As String = "B9C6C739-F3B7-4DFF-94D7-AA228D6E10A8"
Friend Const enuZOrder_GUID As String = "E16AB4B6-143A-464F-B190-164F5A113A7B"
Friend Const enuOrderTimeFrame_GUID As String = "2F57EFDC-C13C-4868-B9A9-A05692992F3E"
Friend Const enuPatternDirection_GUID As String = "A8DCB449-4EBF-4BE6-A17F-3E79C32C992D"
Friend Const enuPatternType_GUID As String = "6BE9E33F-7578-4158-B636-6EB38825927A"
Friend Const enuPCDPalette_GUID As String = "10DDA679-0CFA-459F-830A-4FB0E6EC64BB"
Friend Const enuPriceUnit_GUID As String = "341A55A9-C0C9-4A6E-B914-A05BDCA5EF0F"
Friend Const enuMoneyZoneUnit_GUID As String = "2C1A10C0-8613-48B6-A6D4-B4DC22C01EC3"
Friend Const enuMoneyZoneHistorical_GUID As String = "8109F3E4-0CED-422C-B425-3FE351502C8F"
Friend Const enuRTStartup_GUID As String = "B9D70332-B862-4ECC-897D-01F8DE635045"
Friend Const enuSignals_GUID As String = "20CACED0-6B69-49BE-874A-B7B453FF85CA"
Friend Const enuSymbolType_GUID As String = "38DB5E63-34C6-4DE7-9DE6-3FF0961598FE"
Friend Const enuSystemPlotType_GUID As String = "A81F7B37-14BC-4745-B58F-3A99900627B0"
Friend Const enuTextFormat_GUID As String = "27B3E1B3-382F-4D9B-A332-F7D978ADCA07"
Friend Const enuVBACompileProject_GUID As String = "7E5590A0-224A-41B8-8C79-89E425DA3198"
Friend Const ScrollDirection_GUID As String = "EFDF9054-1EB5-4DC1-9126-B193109813F4"
Friend Const enuRTStatusCode_GUID As String = "B16DA56E-D326-46EC-9357-047E24EA6EE7"	'Version 2.5
Friend Const enuStops_GUID As String = "F1E4B5A3-291F-4B78-B9A5-75049C85B6A7"	'Version 2.6
Friend Const enuSystemPalette_GUID As String = "A4B3D01A-84B5-421B-8BED-6C3E48FAC7BD"	'Version 2.6
Friend Const enuTestPeriodType_GUID As String = "ADD52646-2844-41BE-B5D1-8C5C94226B45"	'Version 2.5
Friend Const enuUnitType_GUID As String = "9B52C293-DC7E-47BE-A709-AA7990594542"
''' <summary>
''' GivenProperty_GUID, like ScrollDirection_GUID above it, lacks the enu prefix yet sits in the
''' enum block. Placement in the module says nothing reliable about what kind of type a constant
''' serves.
''' </summary>
Friend Const GivenProperty_GUID As String = "1C3365B2-0089-4B30-A7EF-3C43A9CE79F4"	'Version 2.6
Friend Const enuGlobalCurrencyIndicator_GUID As String = "58FD1372-DCF1-4FFA-9347-C8EA475F5E8E"
Friend Const enuAccountType_GUID As String = "5DB53C76-52EF-40F3-B332-F8B80142302B"
Friend Const enuAlertStatus_GUID As String = "C9CDC854-F4CA-4FB4-B421-1A90244BDD9B"
Friend Const enuAlertType_GUID As String = "1DF2E2E4-8707-4EB9-AC07-F1E957E08366"
Friend Const enuAnalysisChangedType_GUID As String = "62438D5C-77CE-4A2D-9EBB-58FED4BBEB76"
Friend Const enuCheckState_GUID As String = "9EA5C335-38E9-43C4-82B5-F10313044C1C"
Friend Const enuCommissionReference_GUID As String = "6C82A969-30FD-4477-A193-8A08569C93DA"
Friend Const enuBadTicksFilter_GUID As String = "EFA23976-7ACD-47EF-B6C2-73FC33F154D2"	 '---- Version 2.5
Friend Const enuTemplateTarget_GUID As String = "CC67E7FD-6CE9-4400-AA4F-417AFC7B60A3"	 '---- Version 2.6
' Options Enhancements.
Friend Const enuOptionsClass_GUID As String = "C9472A04-36CD-42C5-91CC-A4143A3D525B"
' Screener Enhancements.
Friend Const enuConditionType_GUID As String = "33684E64-2896-4054-B1D8-19E2BC288ACB"
Friend Const enuEntryType_GUID As String = "B92C12F2-A014-40BA-ABE8-3A835F447F32"
Friend Const enuMarketSide_GUID As String = "B29E975E-DBAB-45EF-9226-6FD225DAC748"
''' <summary>
''' The enuFulcrum constants are unrelated 128-bit values. Adjacent names do not imply adjacent or
''' sequential values, and no value can be computed from another.
''' </summary>
Friend Const enuFulcrumTradeRule_GUID As String = "C2D97C54-C546-4633-AA54-7773D5304C67" ' --- Version 2.5
Friend Const enuFulcrumArmedRule_GUID As String = "41E9FC64-1E35-4747-A302-984595574C28"
Friend Const enuFulcrumTradeCondition_GUID As String = "87C92B55-6057-4926-9A42-09926F4E8C09"
Friend Const enuFulcrumState_GUID As String = "35ABDDBE-3BBD-452C-B581-247CABEB5022" ' --- Version 2.5
Friend Const enuOrderAction_GUID As String = "DC308AFE-15B5-44EB-B583-3F340A2772A7" ' --- Version 2.6.1
Friend Const enuOrderEvent_GUID As String = "262C7592-F5DB-479D-A424-4BCDEB700940" ' --- Version 2.6.1
Friend Const enuOrderType_GUID As String = "B80B7194-1654-4435-A859-8EC44166F509"
' *** Order Class
Friend Const enuOrderClass_GUID As String = "DC9F5F1B-5593-4B92-AEB1-0DBC1EA75D9B"
' ***** Trade Plan Management
Friend Const enuOffsetDirection_GUID As String = "2843944B-2B56-4610-B4B7-DD3B9913B30C"
Friend Const enuOffsetUnit_GUID As String = "CBEED148-5CFE-4089-B854-5A2B94501A69"
'065-02 - Simulation.
Friend Const enuSDKCollectionType_GUID As String = "4F3AC203-AF47-4004-A98F-0AF8FFA71BD4"
Friend Const enuTaxType_GUID As String = "1916D7DE-5884-4630-AC17-AD66BD033706"
Friend Const enuTimeInForce_GUID As String = "D8A818AE-6F14-4503-92E4-D8CF1B11422B"
Friend Const enuTransactionType_GUID As String = "DB562AA8-4B95-43C3-B27A-0C69C3493A22"
Friend Const enuTSType_GUID As String = "F4635391-1DD6-425B-8C0C-CCFEB9F28D96"

Friend Const enuValidationError_GUID As String = "8B97E131-C3BF-44DF-891D-BFF24FE568D4"
Friend Const enuVirtualType_GUID As String = "D17C966A-7D18-46E6-A775-925AEBFDC0C4"
Friend Const enuSimulationPeriod_GUID As String = "4E3D1616-6753-4E90-BD4B-2BD6A9050912" ' --- Version 2.8
Friend Const enuSymbolSource_GUID As String = "A8D85016-E949-4D55-9463-469C50E2C7F6" ' --- Version 2.8
Friend Const enuAllocationMode_GUID As String = "B35FBA74-FB61-408F-91FE-B0C625F5E853"
' --- Version 4.0, Position Unit used to display either as shares or Dollars
Friend Const enuPositionUnit_GUID As String = "A56C38D1-2A88-4F0C-95C9-5665C86222F4"
'enuCommande
Friend Const enuCommandId_GUID As String = "AC432E0C-F2EC-4F1C-BBD3-3BA3B079CC48"
Friend Const enuDrawCommand_GUID As String = "C714FB01-D8A6-4027-990A-B0E65F8842C8"
Friend Const enuProfileMode_GUID As String = "1682801D-EE96-48C6-ABF2-2083F4ECCBFC"
Friend Const enuProfileType_GUID As String = "0AE888BD-D080-407B-A261-B2E3EF543689"
Friend Const enuEntryCalcOptions_GUID As String = "B276BB31-32D8-4E9C-93B6-4F5DA0B23465"
Friend Const enuOwnerDrawn_GUID As String = "5BECCA94-BF45-4FB0-8EA0-1FF39149D55F"
Friend Const enuScanList_GUID As String = "5B2CEB20-D22A-43D5-8371-53FD104B558B"
Friend Const enuSymbolCommand_GUID As String = "80C4FB08-F5EE-48A5-B265-DA591F46039C"
Friend Const enuSymbolTestPriority_GUID As String = "C3F45911-E13C-4264-89B3-36255FBAEF8A"
Friend Const enuProcessRequire_GUID As String = "BA346D44-3EFC-4CDD-9183-FF3EF78591D2"	'Version 2.5
Friend Const enuOptionTargetType_GUID As String = "58453188-FA51-4F6F-9802-88D9C35B7A26"
Friend Const enuOptionFinderDirection_GUID As String = "D2041573-D702-47F7-927D-B598338309AE"
Friend Const enuOptionLabelJustify_GUID As String = "F024CFFA-92AF-4660-B329-EBF561B26E43"
Friend Const enuOptionSearchObjective_GUID As String = "E3B841C5-84C5-44E6-8CAD-2C52CC69CDFA"
Friend Const enuLegOperator_GUID As String = "AFE170D4-2510-46BD-A55B-579C0C3666C3"

''' <summary>
''' Every value here is exactly 36 characters, so Len(enuReleaseType_GUID) = 36 is a quick check on
''' a pasted value that looks suspect. A length of 35 or 37 means a lost or extra character, which
''' New Guid would reject.
''' </summary>
Friend Const enuReleaseType_GUID As String = "A1561A76-3C7B-436E-B280-4E696BE4414B"	'FA-1747 New Enu for Release Update Dialog

Friend Const TSTATS_GUID As String = "BE24FB68-19D8-4826-8EB9-2DDB4E8C852D"
Friend Const tTrendLine_GUID As String = "3C0C58BD-FE18-4B51-BE0C-865E4130F0F6"
Friend Const TypeOrderRec_GUID As String = "ABB7C6AC-EA2D-46D5-8C7F-F781B5BB5E73"
Friend Const TypePatternData_GUID As String = "B5A95DDD-80C3-4914-BBCA-A15EDD7EE5A9"
Friend Const TypePlotTemplate_GUID As String = "CE55E655-A629-475F-8BAF-59863B913455"
Friend Const TypeSymbolInfo_GUID As String = "86D5B3AD-6F82-4789-A4CF-D5079FD93D67"
Friend Const TypeResult_GUID As String = "A24BBD02-326F-4286-BAB9-4EBF3E497455"
Friend Const TypePatternResult_GUID As String = "8392146F-8F00-4538-9305-274359217AF5"
Friend Const TypeAnalyzeSettings_GUID As String = "E803E715-EF95-4C76-AD1E-88C09521B891"
Friend Const tSymbol_GUID As String = "C9D7977D-CA2D-4E28-92E3-DDF087A89FEA"
Friend Const TypeSysStats_GUID As String = "0251BEB6-F98A-4284-9114-C73AC260858F"
Friend Const TypeTradeCommissions_GUID As String = "2178B09E-EF03-45CB-B09D-8EB693125B91"
Friend Const TypeAccountTransaction_GUID As String = "8D9FE8E3-F7E7-4F89-BEEF-0B6FE763560D"
Friend Const TypeAccountCommission_GUID As String = "09366B30-9D4A-4A34-9C24-C6773CF58835"
Friend Const TypeLevel2Quote_GUID As String = "7D4AA578-9F49-46A5-8CEE-DF810334EC03"
Friend Const TypePositionTransaction_GUID As String = "2637FF5F-84C3-4D9E-9D00-368ECC77F035"
Friend Const TypeQuote_GUID As String = "76299AAD-5FA1-4252-9826-D6E0CD6C7AF8"
Friend Const TypeTradePlanState_GUID As String = "E3AE55FD-980A-4A7B-9B8C-9F562C375D56"
''' <summary>
''' TypeTradePlanState_GUID and its Virtual, Fulcrum and Order variants are four separate values
''' with no relationship between them. Code that must recognise the whole family has to list all
''' four strings.
''' </summary>
Friend Const TypeTradePlanStateVirtual_GUID As String = "4B106C6E-F385-4BC0-9908-FEEFC2C2825E"
Friend Const TypeTradePlanStateFulcrum_GUID As String = "55D2A795-5613-482B-9AAD-EA5DBBDFC25E"
Friend Const TypeTradePlanStateOrder_GUID As String = "86B82972-B239-4F48-B020-0342391C5697"
Friend Const TypeTSQuote_GUID As String = "D5CB4EAB-231A-4722-85D8-94A242FBBC46"
Friend Const TypePlaceOrderDetails_GUID As String = "F64BC113-1285-4DD2-BCA3-53ACDF5CD492"
Friend Const TypeExitInfo_GUID As String = "91D7AF75-45C8-4B0F-876F-2B17691C3F3F" ' --- Version 2.4
Friend Const TypeStopInfo_GUID As String = "77E2019E-D9EB-45C6-B2E5-CA1C609A0616"	'Version 2.5
Friend Const TypeSimulationParams_GUID As String = "FADDBF17-3CC0-4373-A537-0EA1D2CB3F6E"
Friend Const TypeHotStrategyFinderSettings_GUID As String = "0BF48C5C-87E4-4676-B17D-37700FF5F38F"	'Version 2.6
Friend Const TypeStrategyRecord_GUID As String = "13AB212D-5884-4669-A131-992F8AD4E987"	'Version 2.6
Friend Const TypeHotStrategyFinderStats_GUID As String = "503EDFF6-7011-4865-8AA0-91D4EF5398D0"	'Version 2.6
Friend Const TypeHotStrategyFinderResults_GUID As String = "78E5D285-1BB0-4A7C-8C45-D6CDBB09C886"	'Version 2.6
Friend Const TypeHotStrategyFinderBin_GUID As String = "626A80AC-58AC-43FB-8E95-D627684768AD"	'Version 2.6
Friend Const TypeHotStrategyFinderRunResults_GUID As String = "B9D520F5-C1D5-4575-AF9F-011B34B1FB8B"	'Version 2.6
''' <summary>
''' tScale_GUID and TypeUserScale_GUID carry the same trailing note but hold different strings. A
''' shared note does not mean a shared identity.
''' </summary>
Friend Const tScale_GUID As String = "578F47E9-1777-4378-A897-79B4E2A6867D" 'user defined scales
Friend Const TypeUserScale_GUID As String = "803599FE-DD18-439E-81E5-FFE0C84663C8" 'user defined scales
Friend Const COrderStrategy_GUID As String = "7BE05A8B-5395-45F1-AEDE-965E1734A5A0"	'Version 2.5
Friend Const COrderTradePlan_GUID As String = "B7877F25-711D-47AF-AD00-2AF2E013AFA4"
Friend Const CEquityParameters_GUID As String = "05956278-CEAF-4FE7-BAB1-20291351FE9A"	'Portfolio Simulation
Friend Const CEquityOrder_GUID As String = "6388CB19-D8DC-4180-961B-BC8B9718A7BE"
Friend Const CEquityStatistics_GUID As String = "27E4E1B2-1E11-4A69-9569-CF88532A1F5B"
Friend Const CEquityRunDetails_GUID As String = "CC0D5F28-3713-4935-8D00-1CB032CD58B5"	'Portfolio Simulation
Friend Const CEntryDetails_GUID As String = "08A62720-9515-42EE-BD6B-F8B4C633132D"	'Version 2.8
Friend Const CChromosome_GUID As String = "50A3F7D4-4A39-4DB0-AB39-81CCEB88D0C8" 'HSF
Friend Const CPNFBox_GUID As String = "0BA498EA-2B76-4124-899D-AD4131FE7B1B" ' PNF Services
Friend Const CPNFColumn_GUID As String = "F3FC4A36-1180-43FD-A033-EA0D62646F5B" ' PNF Services
Friend Const enuGroupVotingMethod_GUID As String = "ACFF088E-AAF2-4D1E-B7F2-241F38B579E8"	'Version 2.82
Friend Const TypeGroupTraderSettings_GUID As String = "A917D620-1683-4E48-81A2-8DF4925FC38B"	'Version 2.82
Friend Const enuTrendlineProp_GUID As String = "2599D1EC-F887-4B12-B4FA-318392ADFD51"	'Version 2.85
Friend Const enuFulcrumProp_GUID As String = "26D40FA0-CBF2-4908-9370-8610D425F334"	'Version 2.85
Friend Const TypePoint_GUID As String = "3DE4E50C-CA4D-43B3-9EB6-DEEC36FF6C09"
''' <summary>
''' The underscore after t is part of the name as declared. VB ignores case in identifiers but not
''' underscores, so tRTFieldChange_GUID would be a different, undeclared name and would fail to
''' compile.
''' </summary>
Friend Const t_RTFieldChange_GUID As String = "10C66866-EA3B-44CD-AD8A-71326B1E76D5"
Friend Const TypeBarInfo_GUID As String = "B3F47A7D-8C7E-4527-9603-043921820B7D"	'Version 3.2
Friend Const TypeQuoteInfo_GUID As String = "EA79E476-2AAC-4819-B950-6ABBAD0EEC3B"	'Version 3.2
Friend Const enuChartSpeed_GUID As String = "CA8398B9-95B0-4127-A395-1DDF431EB318"	'Version 3.8
Friend Const enumRunType_GUID As String = "65C91891-53BC-4DCA-8C9B-17E83D673436"	'Version 3.8
Friend Const enuTradeTypes_GUID As String = "BB2E6C87-42B7-400F-A850-1F46D04CE1AD"
Friend Const enuListRunOptions_GUID As String = "EC967858-78B8-423E-83F2-84BA066D16D6"	'Version 4.0 ListRun
Friend Const enuStrategyExitType_GUID As String = "83EBDCA3-1722-498B-94D7-4EBC1D8FDD6D"	'Version 4.1 HSFX
Friend Const enuStrategyOptimizationType_GUID As String = "624E0644-CC3A-4FD7-82CD-C76A6B6B7D93"	'Version 4.1 HSFX
Friend Const enuPortSimCompareField_GUID As String = "741119C3-DBC5-4F29-838B-C4AE4611F16D" 'Portfolio Simulation
Friend Const typePortSimCompareField_GUID As String = "C5797751-7BC6-4ADD-9A0A-6D8820DBEF59" 'Portfolio Simulation
Friend Const enuPivotPointType_GUID As String = "B390C81B-CBAD-4C02-A33A-5548530E0AD3"	'Fulcrum PivotPoint Enhancement
Friend Const TypeSortRecord_GUID As String = "9E026EE5-3688-424F-A4F3-A17A7717A2FE"	'Fulcrum PivotPoint Enhancement
Friend Const enuSortType_GUID As String = "27375EA0-1C3B-416B-A5CB-7564B61C3374"	'Fulcrum PivotPoint Enhancement
Friend Const enuPrice_GUID As String = "2BA2D943-C478-479F-8FE0-C97025C36935"	'Fulcrum PivotPoint Enhancement
Friend Const enuFLGrid_GUID As String = "DBC5AF2B-2EC8-4FB6-BFFC-B855BC26B5A1"	'Fulcrum PivotPoint Enhancement
Friend Const enuDeleteData_GUID As String = "2957C310-2272-4D7A-A9F6-9BB651D9EF9E"	'Fulcrum PivotPoint Enhancement
Friend Const enuImportType_GUID As String = "48BA946C-0098-4774-BB83-BF0C66E5F464"	'Fulcrum PivotPoint Enhancement
Friend Const enuSignalAlertDirection_GUID As String = "7681AE9F-216F-4B49-B8E4-EA87E1C207F1"	'Dynamic Signals
Friend Const TypePatterinfo_GUID As String = "8222472E-22F1-4EB8-AD65-35F81F2F7134"	'FA-2391
Friend Const TypeCCSymbol_GUID As String = "03053784-0FAC-43C6-8D58-B0F0B4D859D5"	'FA-6373 Continuous Contract
Friend Const enuPitchforkProp_GUID As String = "DC1034DC-B619-46BC-B653-5D6901819C3C"	'FA-6380 PitchFork
Friend Const enuOutRangeProp_GUID As String = "7A4A8821-3DCF-43A1-AA36-E9B889FA426E"
Friend Const TypeOptionCurvesInfo_GUID As String = "1C33B518-2A01-4921-ACFE-1D32A115DF6A"	'Option Curve Display
Friend Const TypeThrottleTrade_GUID As String = "6C1278FB-F9A2-409A-A489-F1F03BA81C16"	'Throttle Trade
Friend Const enuFLColumnClass_GUID As String = "F06DA13B-C877-45C5-9BEB-3B1A72CF87DE"	'Fulcrum Level Grid
Friend Const enuHigherTimeframesMethod_GUID As String = "053B5554-3316-4808-843B-AB29EFD77D52"	'Fulcrum Level GridHigher Timeframe
Friend Const enuTradingSession_GUID As String = "E4D32A6D-33E0-4F69-BE62-BB6B4CBEF472"	'FA-12485 Combine Trade Sessions with DataPacks
Friend Const enuOptionType_GUID As String = "94824DDF-2BC2-4A20-BF34-F1F91D8ED671"	'Historic Option Security master
Friend Const enuModelingDataUpdate_GUID As String = "9A51BFF3-70D8-4101-849E-37B17BE29AE8"	'FA-12760 Adding a toggle if modeling data should be updated
Friend Const enuNTBCalcPrice_GUID As String = "6AB180A9-9806-4390-9AC8-548E5DFF0705"
Friend Const enuSeasonalityPeriodicity_GUID As String = "DEF038E2-A347-4C80-846C-2ACCB63C3A64"
Friend Const enuSeasonalityFloatingPeriod_GUID As String = "B1E6CE37-172F-4583-8356-222DF1603CD3"
Friend Const enuEventPriority_GUID As String = "3958D588-0D68-4116-84CA-0B53DE984435"
Friend Const enuSectorPlacement_GUID As String = "C3E9A02E-746F-4DB2-A9F9-2E4F31CD7CAC"
Friend Const enuFundamentalHistoricalField_GUID As String = "B2B57C79-C6CC-403C-8DD9-3B609653036B"
''' <summary>
''' This is the last enum entry before the closing heading. New enum constants placed here stay
''' visually grouped, though the compiler would accept them anywhere inside the module.
''' </summary>
Friend Const enuOmniScanListType_GUID As String = "6F1B86FF-086F-4CF7-8340-E9D1A6CF1145"
'End of enums

'Templates
Friend Const ctlBase_GUID As String = "55FA3154-BB1F-44AA-9C7E-145ABB5FC4E7"
''' <summary>
''' The control-template constants are plain strings like the rest. Declaring them creates or
''' registers no control; they take effect only where some control declaration uses them.
''' </summary>
Friend Const ctlNSListViewExtended_GUID As String = "7A03EC28-C5FD-49FF-8EB7-8FE26C724118"
Friend Const ctlVB6UserControlBase_GUID As String = "9A4CA5E5-A763-4052-93C9-E0D810A1909C"

''' <summary>
''' These three values have the shape of the classID, interfaceID and eventID arguments that
''' Microsoft.VisualBasic.ComClassAttribute accepts in that order. When they are supplied together,
''' all three must be distinct. The attribute also has shorter constructors that omit the trailing
''' arguments.
''' </summary>
Friend Const frmMsgBoxClassID As String = "23C470A7-5171-4454-9E89-FA1A01DCAA9C"
Friend Const frmMsgBoxInterfaceID As String = "11D11D3F-FA41-44B7-838E-D5228905A771"
''' <summary>
''' The event identifier is a full, independent GUID like its two neighbours. It is not derived from
''' the class or interface value, so changing either of those leaves it untouched.
''' </summary>
Friend Const frmMsgBoxEventID As String = "731BBBB6-0FFB-4F7D-AA87-CE301DAC39ED"

End Module
#End Region
