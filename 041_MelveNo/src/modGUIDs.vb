' Project-wide constants, with no methods: file names that are joined onto folder paths, three
' parallel tables of DLL name stems, and a long list of GUID strings, each group under a comment
' that names a class, form, control or enum. Most groups are a ClassID and InterfaceID pair, some
' add a third EventID or EventsID, and a few values stand alone, all written as 8-4-4-4-12 hex
' digits without braces. Visual Basic ignores case in names, so the mixed Id and ID spellings do
' not make distinct constants. Every member is Friend, reachable anywhere in this assembly, except
' the Public WEBVERSION.
Option Strict Off
Option Explicit On
''' <summary>
''' As a Module, its members need no instance and no qualifier, so other code in the project can
''' write OTMDB rather than modGUIDs.OTMDB.
''' </summary>
Module modGUIDs

    ''' <summary>
    ''' An absolute drive path, so it resolves the same whatever the current directory is; as a
    ''' Const it is fixed when the project is compiled and no setting can change it.
    ''' </summary>
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\Core.snk"
    ''' <summary>
    ''' The leading backslash means the value is appended to a folder path that has no trailing
    ''' separator: a folder ending in Data gives ...\Data\OT.otd, while a folder that already ends
    ''' in a backslash would get a doubled separator. modMain's INI_DB holds the same text as a
    ''' separate constant, so changing one leaves the other as it is.
    ''' </summary>
    Friend Const OTMDB As String = "\OT.otd"
    ''' <summary>
    ''' Joined onto a folder path the same way as OTMDB, because it also starts with a backslash;
    ''' .chm is the compiled HTML Help file format.
    ''' </summary>
    Friend Const HELPFILENAME As String = "\OmniTrader_Help.chm"
    ''' <summary>
    ''' ReadOnly stops the field from being pointed at a different array, but an element can still
    ''' be overwritten. The array holds one entry, so 0 is its only valid index.
    ''' </summary>
    Friend ReadOnly msLanguageDll() As String = {"\Dlls\OTLanguage2016.dll"}
    ''' <summary>
    ''' Parallel to masSystemDLLs and masProjectEnds: all three hold 13 entries, and index i carries
    ''' the same ending in each, e.g. index 7 is VTIndi30., VTSystems30. and 30.. Each entry here is
    ''' OTIndi or VTIndi followed by the masProjectEnds entry at the same index. These arrays are
    ''' not ReadOnly, so the whole array can be replaced at run time. Keep the three lengths and
    ''' orders in step when adding an entry.
    ''' </summary>
    Friend masProjectDLLs() As String = {"OTIndi2006.", "OTIndi2007.", "OTIndi2008.", "OTIndi2009.", "OTIndi2010.", "OTIndi2011.", "OTIndi2012.", "VTIndi30.", "VTIndi40.", "VTIndi50.", "VTIndi70.", "VTIndi80.", "VTIndi90."}
    ''' <summary>
    ''' Same layout as masProjectDLLs, with OTSystems or VTSystems in front of each ending; index 0
    ''' is OTSystems2006. and index 12 is VTSystems90..
    ''' </summary>
    Friend masSystemDLLs() As String = {"OTSystems2006.", "OTSystems2007.", "OTSystems2008.", "OTSystems2009.", "OTSystems2010.", "OTSystems2011.", "OTSystems2012.", "VTSystems30.", "VTSystems40.", "VTSystems50.", "VTSystems70.", "VTSystems80.", "VTSystems90."}
    ''' <summary>
    ''' The shared endings on their own. The sequence jumps from 50. to 70., so index 9 holds 50.,
    ''' index 10 holds 70., and a lookup for 60. finds no entry.
    ''' </summary>
    Friend masProjectEnds() As String = {"2006.", "2007.", "2008.", "2009.", "2010.", "2011.", "2012.", "30.", "40.", "50.", "70.", "80.", "90."}
    ''' <summary>
    ''' The only Public member in this module, so it is visible outside this assembly. Being a
    ''' Const, its text is copied into any assembly compiled against it, and that assembly keeps the
    ''' old value until it is rebuilt.
    ''' </summary>
    Public Const WEBVERSION As String = "OT2016_URLs"

    '    Boiler-plate GUID constants
    Friend Const ASSEMBLY_GUID As String = "7131BB5D-F217-447F-B57E-29FD2D3E7FDF"

    '    MelveNo GUIDs
    '    Book.cls
    Friend Const CBookClassId As String = "9F6EE3EC-4260-481F-A248-FC771E5E868D"
    ''' <summary>
    ''' Visual Basic matches names without regard to case, so CBookInterfaceID written elsewhere
    ''' resolves to this constant, and declaring a second constant with that spelling would clash
    ''' with it.
    ''' </summary>
    Friend Const CBookInterfaceId As String = "1ACF6C6E-8453-49D4-A9A9-9E2AD39C25A1"
    ' CChart.cls
    Friend Const CChartClassID As String = "CD110F17-5D34-43A6-AFEE-B97B18095E7F"
    Friend Const CChartInterfaceID As String = "C7B8F976-7D56-49C1-AAE0-CE26361F0644"
    ''' <summary>
    ''' The third member of a group, EventID, is declared for only some groups (CChart,
    ''' CChartTemplate, CFLDynamic, CFLField, ctlChart, frmChart, frmSort and others); groups
    ''' without it stop at their InterfaceID.
    ''' </summary>
    Friend Const CChartEventID As String = "82311204-8822-4FB0-A69B-B8C5C569F902"
    ''' <summary>
    ''' CChartTemplate and CChartTemplateMgr sit under the CChart.cls heading but carry their own
    ''' prefixes, and CChartTemplateMgr has only a ClassID and an InterfaceID.
    ''' </summary>
    Friend Const CChartTemplateClassID As String = "357D9574-B5B2-40F0-A7D4-3CAD61C65668"
    Friend Const CChartTemplateInterfaceID As String = "8AC8CE87-1358-447F-A624-776E941A0864"
    Friend Const CChartTemplateEventID As String = "F9B2A39B-99E5-42F4-A367-83F909AB744B"
    Friend Const CChartTemplateMgrClassID As String = "A9BB5996-D772-4EF6-84EB-1F504CDBC62B"
    Friend Const CChartTemplateMgrInterfaceID As String = "56CF2A5E-BBD5-411B-9418-29070428D85E"
    '    CoreLib.cls
    Friend Const CCoreLibClassID As String = "D11CBB7D-112B-4D2D-9276-310D069268AA"
    Friend Const CCoreLibInterfaceID As String = "F346C123-73DA-48A8-A980-CFDE8DA6F5B1"
    '    CFLDynamic.cls
    Friend Const CFLDynamicClassID As String = "29A2EF4D-6950-4E19-B358-91735C5E6BEC"
    Friend Const CFLDynamicInterfaceID As String = "825D33C9-D58C-42B3-B643-65CD147ACFEE"
    ''' <summary>
    ''' Completes the three-value CFLDynamic group: ClassID, InterfaceID and EventID, each with its
    ''' own value.
    ''' </summary>
    Friend Const CFLDynamicEventID As String = "6797F256-9133-40A4-97BB-30B85FBBB688"
    '    CFLField.cls
    Friend Const CFLFieldClassID As String = "8AA05FF0-EF88-4F71-AC13-C4E7449C76B3"
    Friend Const CFLFieldInterfaceID As String = "74ACA31C-02A2-4BE7-BD94-30672E45B5E8"
    ''' <summary>
    ''' CFLField repeats CFLDynamic's three-value layout, and none of its six values is shared with
    ''' CFLDynamic.
    ''' </summary>
    Friend Const CFLFieldEventID As String = "29A937BB-90A9-4F33-84DC-39252A2AC512"
    '    CMoneyZone.cls
    Friend Const CMoneyZoneClassID As String = "39BC55A4-B193-4A6B-8AAF-EAFCE8E814D6"
    Friend Const CMoneyZoneInterfaceID As String = "7C525D07-AE04-417E-8B10-C5E258F8C072"
    '    CForms.cls
    Friend Const CFormsClassID As String = "FBFB094C-5B40-4686-B0A5-BBBB9FD35785"
    Friend Const CFormsInterfaceID As String = "EE2F04DF-3979-4A2F-A37A-9BF3D20F2E40"
    '    Page.cls
    Friend Const CPageClassId As String = "DDEFC3AE-633D-4E31-868D-CAAC9E866BEB"
    Friend Const CPageInterfaceId As String = "8D56BAA8-2EE4-47C9-9A40-D96ED0E7C052"
    '    Testing.cls
    Friend Const CTestingClassId As String = "DB7BB62A-CF6F-44AD-9E1A-71420E2C2F41"
    Friend Const CTestingInterfaceId As String = "4F5EDA7B-64BD-443C-94EA-A8A47FF0D0B7"
    '    CSymbolImport.CLS
    Friend Const CSymbolImportClassID As String = "6AEB16DB-F046-4636-94B5-A3E2985086BB"
    Friend Const CSymbolImportInterfaceID As String = "ABF62186-469A-457E-AC3F-563030124A54"
    '    ctlChart.ctl
    Friend Const ctlChartClassId As String = "22823070-B81E-483F-87A0-230676299782"
    Friend Const ctlChartInterfaceId As String = "42012F43-809F-4960-96A8-9FC1DB483C8C"
    ''' <summary>
    ''' ctlChart is the only control under this heading with an EventID; its prefix is lower-case
    ''' ctl, unlike the C prefix of the classes around it.
    ''' </summary>
    Friend Const ctlChartEventId As String = "07316163-9D0B-4D15-9213-C83E5DDF36D7"
    '    SpecialInstructions.cls
    Friend Const SIDClassID As String = "1E414FEA-FD26-430C-8649-32FC38F59DA2"
    ''' <summary>
    ''' The lower-case i in SIDinterfaceID does not matter, because Visual Basic ignores case in
    ''' names, so SIDInterfaceID written elsewhere resolves to this constant.
    ''' </summary>
    Friend Const SIDinterfaceID As String = "4815CEC0-DA2D-4658-85FE-E1B8C595809B"
    Friend Const SIDEventID As String = "016B902D-176B-4501-82F0-027784B2609A"
    ' ToolPadMDI.cls
    Friend Const CToolPadMDIClassId As String = "073092D8-2CA2-4859-B14C-0434EC22A23A"
    Friend Const CToolPadMDIInterfaceId As String = "2537282C-7CFE-46EA-9434-AB81B5BA6D77"

    '    MelveNo Form GUIDs
    '    frmAutoTimer.frm
    Friend Const frmAutoTimerClassID As String = "1E9B6B56-01B9-4B26-AD4C-3B71ACB95FF5"
    Friend Const frmAutoTimerInterfaceID As String = "2279D892-26C1-474B-9CD3-25B1B3CC7360"
    '    frmChart.frm
    Friend Const frmChartClassID As String = "FD301274-A40E-468E-B82E-B2D25475F662"
    Friend Const frmChartInterfaceID As String = "DB74C417-A51B-48D4-AF9F-C5D535EE8CB4"
    ''' <summary>
    ''' frmChart's three values are separate from CChart's and ctlChart's, even though all three
    ''' groups share the Chart stem.
    ''' </summary>
    Friend Const frmChartEventID As String = "F60F9E2B-E666-4D25-9051-C2DBE3940987"
    '    frmChartPrint.frm
    Friend Const frmChartPrintClassID As String = "3F855BC7-C22C-4506-A1E7-66851F46C73A"
    Friend Const frmChartPrintInterfaceID As String = "4EFC0BAA-9EA8-4BE6-A134-EDFFD5B9F912"
    '    frmDataPeriodsAdd.frm
    Friend Const frmDataPeriodsAddClassID As String = "F051918C-53D2-465C-BDAD-149F857D9054"
    Friend Const frmDataPeriodsAddInterfaceID As String = "96DDE1F7-BE01-4D4C-A2AE-EB951423E331"
    '    frmDeleteData.frm
    Friend Const frmDeleteDataClassID As String = "98DB9401-4460-43C1-B596-A9288D1A6232"
    Friend Const frmDeleteDataInterfaceID As String = "8F62A3BD-BC15-43C6-8AC0-45EF703C5C91"
    '    frmDBUpdateSplash.frm
    Friend Const frmDBUpdateSplashClassID As String = "9E1D98EC-3C2E-49EE-AA5C-8C3FE58CAEE9"
    Friend Const frmDBUpdateSplashInterfaceID As String = "294256C4-844B-424B-B3FD-724F931F252D"

    '    frmDynamicTrendProperties.frm
    Friend Const frmDynamicTrendPropertiesClassID As String = "6CF1A8DE-2E6B-458B-A79C-FCD791F85159"
    Friend Const frmDynamicTrendPropertiesInterfaceID As String = "4E7927CD-5BE1-43A4-9C91-5A11C2951A61"
    '    frmEditNotes.frm
    Friend Const frmEditNotesClassID As String = "ACF1E847-D295-43D3-B090-FF10CF5F67A2"
    Friend Const frmEditNotesInterfaceID As String = "C0E3D7C4-B822-4DC6-AA7D-EA2F5AEE3B63"
    '    frmExit.frm
    Friend Const frmExitClassID As String = "49E10CB6-546F-44A1-9816-85A2F83AD292"
    Friend Const frmExitInterfaceID As String = "D2D29819-9CFD-4A77-85F3-512DFAA63082"
    ''' <summary>
    ''' frmExit is the first form group in this list to carry an EventID alongside its pair.
    ''' </summary>
    Friend Const frmExitEventID As String = "7EF1E8CC-FEB0-4DBF-9AAC-46982402A22D"
    '    frmGameOptions.frm
    Friend Const frmGameOptionsClassID As String = "50CCFAB7-6C95-44DB-8D3E-3FF0AD31D167"
    Friend Const frmGameOptionsInterfaceID As String = "A2DDA33E-5F29-4985-868A-AEEA0956D58C"
    '    frmGameNew.frm
    Friend Const frmGameNewClassID As String = "A4719F0D-E5C0-4890-B425-4B02ECA68A76"
    Friend Const frmGameNewInterfaceID As String = "8F52C73B-52F5-4F1E-9F03-D94D12FE96CF"
    '    frmImportSettings.frm
    Friend Const frmImportSettingsClassId As String = "652851F0-D316-4402-9FB1-B2898BAF6846"
    Friend Const frmImportSettingsInterfaceId As String = "C06C27D8-2A51-42D7-9CE8-A96FACE22695"
    '    frmLabmodeBegin.frm
    Friend Const frmLabmodeBeginClassID As String = "B4AF8005-C832-409D-88F4-F77BCDD86BEA"
    ''' <summary>
    ''' The prefix here starts frmfrm while its partner above starts frmLabmodeBegin, so any
    ''' reference has to use this name exactly as it is spelled.
    ''' </summary>
    Friend Const frmfrmLabmodeBeginInterfaceID As String = "45E15ACF-F16A-4B19-A428-9A0A3793A703"
    '    frmLabModeContinue.frm
    Friend Const frmLabModeContinueClassID As String = "AF2C33FF-64E2-49C8-A9D8-B03FFFA1F985"
    ''' <summary>
    ''' This group spells LabMode with a capital M and the group above spells Labmode; since Visual
    ''' Basic ignores case, either spelling reaches these constants.
    ''' </summary>
    Friend Const frmLabModeContinueInterfaceID As String = "73BEDCAF-A474-448B-8227-776AEB30F11F"
    '    frmMsgBoxDontShowAgain.frm
    Friend Const frmMsgBoxDontShowAgainClassId As String = "CC7B0360-731E-4411-AE62-06E2CBBFD523"
    Friend Const frmMsgBoxDontShowAgainInterfaceId As String = "895165DB-F31D-4AD1-8ADF-69841B3A0F9F"
    '    frmOptions.frm
    Friend Const frmOptionsClassID As String = "E564E171-51B9-428C-A849-FF3D86DB4839"
    Friend Const frmOptionsInterfaceID As String = "67192DD1-C124-4C4C-8881-746D4C55212B"
    '    frmProfileCopy.frm
    Friend Const frmProfileCopyClassID As String = "3A28390B-BED8-4FA2-A15C-7D34B94FB306"
    Friend Const frmProfileCopyInterfaceID As String = "FF296087-34E4-48E5-9A74-580BC23F2686"
    '    frmProfileDelete.frm
    Friend Const frmProfileDeleteClassID As String = "1EAEEA5F-26D3-4F7C-8A87-0BB5C26FA02B"
    Friend Const frmProfileDeleteInterfaceID As String = "559AC1BC-4388-49A4-88E3-2D4A78118107"
    '    frmProfileNew.frm
    Friend Const frmProfileNewClassID As String = "6CF70B19-FDBF-4AB9-AACB-662C8888DACC"
    Friend Const frmProfileNewInterfaceID As String = "8CBB3DB5-BCA4-41C8-B95A-EF11A6749CD2"
    '    frmProfileOpen.frm
    Friend Const frmProfileOpenClassID As String = "3027238D-8154-4BEF-B251-90B46AB3A441"
    Friend Const frmProfileOpenInterfaceID As String = "778640FE-2C60-4D40-84C2-341CD0D7BF69"
    '    frmRepair.frm
    Friend Const frmRepairClassID As String = "78E83988-AB3D-456A-92F5-84815E1C9126"
    Friend Const frmRepairInterfaceID As String = "FFF5CD21-FD4F-4DA6-811B-429D499DF275"
    '    frmSelectSymbol.frm
    Friend Const frmSelectSymbolLocClassId As String = "C87B0276-8846-48E5-A88E-93A924D04436"
    ''' <summary>
    ''' Listed under the frmSelectSymbol.frm heading but named with the prefix frmSelectSymbolLoc,
    ''' so a search for the full constant name needs the Loc part.
    ''' </summary>
    Friend Const frmSelectSymbolLocInterfaceId As String = "5AFD0831-E23A-44F1-B4F5-E5CE74F29951"
    '    frmSort.frm
    Friend Const frmSortClassID As String = "287B40BA-4982-4960-B934-CA6D8300A30C"
    Friend Const frmSortInterfaceID As String = "A4DE2443-B6CF-48B4-BDAE-C88A21B7CB8B"
    ''' <summary>
    ''' frmSort, frmSplits and frmSplitAdd each carry an EventID as the third constant of their
    ''' group.
    ''' </summary>
    Friend Const frmSortEventID As String = "71FC6D50-1438-4975-97BF-BF6A99850362"
    '    frmSplits.frm
    Friend Const frmSplitsClassID As String = "CE104784-401E-470B-908E-9C906CA0FC54"
    Friend Const frmSplitsInterfaceID As String = "4DB690D4-B8CF-4852-BEA1-6769DE915C84"
    Friend Const frmSplitsEventID As String = "B42068BC-8EE6-4F0C-8A29-FFE60D983816"
    '    frmSplitAdd.frm
    Friend Const frmSplitAddClassID As String = "9DB3710D-1AD4-43FE-AAA1-78ECB75BB5B7"
    Friend Const frmSplitAddInterfaceID As String = "8F0BCC10-C4EF-4189-B753-7F598BCFDCE3"
    ''' <summary>
    ''' Last of the three consecutive form groups here that end in an EventID.
    ''' </summary>
    Friend Const frmSplitAddEventID As String = "7FE25A3F-B5BF-4828-B5D1-2EF7B72746D4"
    '    Seasonality.CLS
    Friend Const CSeasonalityClassID As String = "861DCDE5-4ACF-47C1-AE7C-2590FD5499E6"
    Friend Const CSeasonalityInterfaceID As String = "3F228E25-4786-4A9D-9CDB-0747D8367D28"
    '    frmStrategyNew.frm
    Friend Const frmStrategyNewClassID As String = "99065E73-9DC3-49E7-A142-15C78B24D711"
    Friend Const frmStrategyNewInterfaceID As String = "B8D5B7FF-9BAA-43F1-851E-7CC1B80F569E"
    '    frmToDoList.frm
    Friend Const frmToDoListClassId As String = "3F09A955-61A4-4444-9464-0057E5C8657E"
    Friend Const frmToDoListInterfaceId As String = "CC1B5263-6E64-4EBE-B9FB-21F0FD3C76C9"
    '    frmPlottableSettings.FRM
    Friend Const frmPlottableSettingsClassId As String = "791B64DD-0265-4A1F-98CE-30122AF8717E"
    Friend Const frmPlottableSettingsInterfaceId As String = "E1FBD9C2-2E13-4921-A464-7993246AF390"
    '    CPortfolioSimulation.cls
    Friend Const frmPortfolioSimulationClassID As String = "CB8E2CE8-65AE-471D-9D79-638512E81EE0"
    ''' <summary>
    ''' Named with the frm prefix but listed under the CPortfolioSimulation.cls heading. Their
    ''' values differ from CPortfolioSimulationClassID and CPortfolioSimulationInterfaceID further
    ''' down, so the two pairs are not interchangeable.
    ''' </summary>
    Friend Const frmPortfolioSimulationInterfaceID As String = "0E145E67-938E-4576-8364-53C7485CE565"
    '    frmWebLink.frm
    Friend Const frmWebLinkClassID As String = "EA00B73D-8301-4739-8B4E-64B5179077EE"
    Friend Const frmWebLinkInterfaceID As String = "45E818F6-F2E8-487D-9757-2A13CBE6EB59"

    '   MelveNo Class GUIDs
    '    portfolioSimulation.cs
    Friend Const CPortfolioSimulationClassID As String = "1822BE44-FCBC-4621-A15D-708D518B0B2E"
    ''' <summary>
    ''' This pair sits under the portfolioSimulation.cs heading, and its values are distinct from
    ''' the frmPortfolioSimulation pair above.
    ''' </summary>
    Friend Const CPortfolioSimulationInterfaceID As String = "601BD9F1-98D7-4309-89C4-1722A9C29A3D"
    ' CHotStrategyFinder.cls
    Friend Const CHotStrategyFinderClassID As String = "DA41C576-2051-489F-BB30-5141ECDF3610"
    Friend Const CHotStrategyFinderInterfaceID As String = "A8036331-7103-4649-8DBA-868BEA0ACA5B"
    '    Security.cls
    Friend Const CSecurityClassId As String = "70E72F89-2B4C-4496-AE97-060AAB095CDF"
    Friend Const CSecurityInterfaceId As String = "4410F13C-7327-43C0-A797-3CA576D5B68D"
    ''' <summary>
    ''' CSecurity's group ends in an EventID, like the other three-value groups above.
    ''' </summary>
    Friend Const CSecurityEventID As String = "EC48740C-0801-4258-9DA0-399DA341DA7A"
    '    CDirectoryTree.CLS
    Friend Const CDirectoryTreeClassID As String = "7B9E727D-0CB6-419E-B784-B394DCF126EA"
    Friend Const CDirectoryTreeInterfaceID As String = "709EE23D-87DC-4EC6-90E9-D923611AA276"

    '--------------------------------------- OCXs ------------------------------------
    '- ctlcmbPC.ocx
    Friend Const ctlCmbPC_GUID As String = "5C854A1C-83EC-4960-9435-771C6EF551C6"
    '--------------------------------------- OCXs -------------------------------------'
    ' frmAbout.frm 
    Friend Const frmAboutClassID As String = "2E9D8999-56FB-4EBA-B912-D2D1CB8BAC6C"
    ''' <summary>
    ''' Declared after the closing OCX divider, so frmAbout is grouped with the forms, not with
    ''' ctlCmbPC_GUID.
    ''' </summary>
    Friend Const frmAboutInterfaceID As String = "0AE4BE12-66DD-44C2-A821-065BA4E9FD90"
    ' frmCustomSymbolStrategies.frm
    Friend Const frmCustomSymbolStrategiesClassID As String = "AC7CFCA8-0796-4C60-BA37-1F90B1015B46"
    Friend Const frmCustomSymbolStrategiesInterfaceID As String = "3B59ECF1-668A-4E9A-9BA1-56422B376DE4"
    ' frmGetMyCDKeys.frm
    Friend Const frmGetMyCDKeysClassID As String = "948D5AF0-DE30-4026-AFAE-D59F3B1413AB"
    Friend Const frmGetMyCDKeysInterfaceID As String = "2FF8673B-58EF-41C4-8D5F-B6DF601CBBF7"
    ' mdiMain.MDI
    Friend Const mdiMainClassId As String = "E8CFC054-7B9D-4FC6-BC26-5E8019A6AF61"
    Friend Const mdiMainInterfaceId As String = "34DEF356-1F74-4803-BD42-7AFD6A25D7F2"
    ' CPlotTemplateCollectionCore.cls
    Friend Const CPlotTemplateCollectionCoreClassId As String = "D055ABAF-DBB4-4583-95CA-45261BD17AE1"
    Friend Const CPlotTemplateCollectionCoreInterfaceId As String = "92DE1DD2-1592-49D0-B807-E2EBF17D08FF"
    ' ctlcmbpc.ctl
    Friend Const ctlCmbPCClassId As String = "66BE1AF4-499D-4EE7-8FFC-A894269EC45D"
    ''' <summary>
    ''' Holds a different value from ctlCmbPC_GUID under the OCX heading, so the two are separate
    ''' identifiers despite sharing the ctlCmbPC prefix.
    ''' </summary>
    Friend Const ctlCmbPCInterfaceId As String = "0A17258F-3333-42AB-9C8B-5A3FFE6F2299"
    ''' <summary>
    ''' Completes ctlCmbPC's three-value group: ClassId, InterfaceId and EventID.
    ''' </summary>
    Friend Const ctlCmbPCEventID As String = "88735177-073F-4183-B045-FD6071460CAA"
    ' frmForexContract.FRM
    Friend Const frmForexContractClassID As String = "26C0A487-169B-42F2-A1EA-78E00C49CD0D"
    Friend Const frmForexContractInterfaceID As String = "5B7D6273-04DF-46AA-B357-89BFDE98F13F"
    ''' <summary>
    ''' frmForexContract ends in an EventID like the other three-value groups.
    ''' </summary>
    Friend Const frmForexContractEventID As String = "D5159382-9A84-4674-8196-61529C3AA0A4"
    ' frmUpdateRelease.FRM
    Friend Const frmUpdateReleaseClassID As String = "CB0DD0F0-8505-4843-B134-2B4047E5DC17"
    Friend Const frmUpdateReleaseInterfaceID As String = "B89DF89C-0202-43B9-88CC-842C999AE4B4"
    ' frmAddIndicatorColumn.FRM
    Friend Const frmAddIndicatorColumnClassID As String = "261EBBD1-FB3D-42BA-949A-9D900D612E46"
    ''' <summary>
    ''' Closes the run of form and class pairs that comes before the block of single GUIDs for the
    ''' enums.
    ''' </summary>
    Friend Const frmAddIndicatorColumnInterfaceID As String = "168C73DC-0759-4DD7-AE17-491F37BA1A98"

    '    enuEditChart.enum
    Friend Const enuEditChartGUID As String = "C9BDDF0B-339D-4C35-96F5-7AA567945ABF"
    '    enumQuestionStyle.enum
    Friend Const enumQuestionStyleGUID As String = "D3B08171-4E31-458E-9F6A-6BB5ED94CA0F"
    '    enumQuestionResult.enum
    Friend Const enumQuestionResultGUID As String = "2967DDDD-A1D3-4126-A48D-FB428DD501B4"
    '    enuTemplateCategory.enum
    Friend Const enuTemplateCategoryGUID As String = "1EC5DEC5-3C92-48F8-9BD5-54F1FC1DB081"
    '    enuTemplateUpdate.enum
    Friend Const enuTemplateUpdateGUID As String = "DB4491D6-F79F-4F78-A99F-3FF9C5F069D2"

    '    frmConfig.frm
    Friend Const frmConfigClassID As String = "44EB86C8-B94A-4186-9FC4-9A3958F436EF"
    Friend Const frmConfigInterfaceID As String = "53EBE185-9856-4467-BAB6-A6D31F5EBEB0"
    ''' <summary>
    ''' frmConfig's group ends in an EventID, like frmExit and frmSort above.
    ''' </summary>
    Friend Const frmConfigEventID As String = "8A5806EE-4F6C-46C1-B231-B668EBE807E0"

    '   frmScreenCapture.frm
    Friend Const frmScreenCaptureID As String = "10222D98-2DC9-4053-B341-E7E874F8F2BF"
    ''' <summary>
    ''' Its partner is frmScreenCaptureID, whose name has no Class in it, so the pair does not share
    ''' the usual ClassID and InterfaceID endings.
    ''' </summary>
    Friend Const frmScreenCaptureInterfaceID As String = "CD9C0BA2-0A2B-44CB-B9C5-7C16D9451FF3"
    '    frmEasySetupsEditor.frm
    Friend Const frmEasySetupsEditorClassID As String = "B965255B-B812-4A84-918D-D0DEF24891C7"
    ''' <summary>
    ''' Paired with frmEasySetupsEditorClassID; this interface constant drops Editor from the
    ''' prefix.
    ''' </summary>
    Friend Const frmEasySetupsInterfaceID As String = "BD19DF3C-2DBF-403A-B4AF-A3EF274F6FFD"
    '    frmAddEasyColumn.frm
    Friend Const frmAddEasyColumnClassID As String = "B95AD6C2-D518-42D4-B345-F44C67BC6F59"
    ''' <summary>
    ''' frmAddEasyColumn follows the plain ClassID and InterfaceID pattern.
    ''' </summary>
    Friend Const frmAddEasyColumnInterfaceID As String = "6A95F150-4D96-4CB6-A712-1EF7D6E2FC89"
    'CPairTrader.cls
    Friend Const CPairTraderClassID As String = "C5A394E9-E161-4AF9-BB4C-A9C7115D595A"
    ''' <summary>
    ''' CPairTrader's pair follows the same ClassID and InterfaceID order as the other class groups.
    ''' </summary>
    Friend Const CPairTraderInterfaceID As String = "9A8458A3-FE96-41DA-A98D-87C77C323A9F"

    'frmSelectDefaultCountryExchange.frm
    Friend Const frmSelectDefaultCountryExchangeClassID As String = "222F6D36-E14C-4C11-BD95-E4DDB7E918D5"
    ''' <summary>
    ''' frmSelectDefaultCountryExchange keeps its full name in both constants of the pair.
    ''' </summary>
    Friend Const frmSelectDefaultCountryExchangeInterfaceID As String = "BD731941-1315-481C-BB74-A165B02FEDC4"

    'frmQuickStart
    Friend Const frmQuickStartClassID As String = "B4EC1134-2DE2-428C-AD84-6C0186F53443"
    ''' <summary>
    ''' frmQuickStart's pair is ClassID and InterfaceID, with no EventID.
    ''' </summary>
    Friend Const frmQuickStartInterfaceID As String = "420ECDBA-C52E-483E-A0BA-D7D9489E2CCE"

    'ctlResearchTab
    Friend Const ctlResearchTab_GUID As String = "E2831C4E-D3F7-4C02-AF0E-7492FA7EC519"
    ''' <summary>
    ''' The ctlResearchTab group names its first value with a _GUID suffix rather than ClassID, then
    ''' follows it with InterfaceID and EventsID.
    ''' </summary>
    Friend Const ctlResearchTabInterfaceID As String = "AB128099-721B-4687-AED0-4A8AE6201D05"
    ''' <summary>
    ''' EventsID is plural here, unlike the EventID of the older groups; ctlBrowser and
    ''' ctlSnapAnalyzerTab below use the same spelling.
    ''' </summary>
    Friend Const ctlResearchTabEventsID As String = "B863E437-67E6-4598-9EAB-272BF70F7DD2"

    'ctlBrowser
    Friend Const ctlBrowser_GUID As String = "539F205B-241E-4B44-A941-F5E17D3BB00A"
	''' <summary>
	''' ctlBrowser repeats ctlResearchTab's layout: a _GUID value, then InterfaceID and EventsID.
	''' </summary>
	Friend Const ctlBrowserInterfaceID As String = "34C1A8A6-F644-464C-8A73-31581C96A339"
	Friend Const ctlBrowserEventsID As String = "098B5552-3A36-45E9-9A37-4078B99947D1"

    'frmNirvanaAccountSettings
    Friend Const frmNirvanaAccountSettingsClassID As String = "4F8F47D0-5DDC-403A-92E8-4E2756C33C5A"
    ''' <summary>
    ''' frmNirvanaAccountSettings has a ClassID and InterfaceID pair only.
    ''' </summary>
    Friend Const frmNirvanaAccountSettingsInterfaceID As String = "B2F302FB-3A5A-4195-8584-553EDF63F97F"

	'ctlSnapAnalyzerTab
	Friend Const ctlSnapAnalyzerTab_GUID As String = "F17F110D-E94C-4CCC-81A2-580EE4C64232"
	''' <summary>
	''' ctlSnapAnalyzerTab is the third group to use the _GUID, InterfaceID and EventsID naming.
	''' </summary>
	Friend Const ctlSnapAnalyzerTabInterfaceID As String = "C6E8E79E-F591-4749-8E57-6626009BBD41"
	Friend Const ctlSnapAnalyzerTabEventsID As String = "5553B08E-62EF-4A4C-A16F-CC56F4962181"

    'frmAddQuickIndicator
    Friend Const frmAddQuickIndicatorClassID As String = "FC55BD62-B44E-4F0A-BF34-DC30868E4C3B"
    ''' <summary>
    ''' The last pair in the module, ClassID first and InterfaceID second, like most groups above.
    ''' </summary>
    Friend Const frmAddQuickIndicatorInterfaceID As String = "954BFF93-721F-4880-929C-6845B8954C82"

End Module
