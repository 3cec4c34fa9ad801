Option Strict Off
Option Explicit On

Imports OTUtility2016

Namespace My

    ' The program's start: error log, globals, splash, mdiMain set going through its own methods, timers, Application.Run.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = modStart.StartProgram()
        End Sub

    End Class

End Namespace

Public Module modStart

    ' Everything up to the message loop: returns the main window, shown
    Public Function StartProgram() As mdiMain
        Dim oSplash As frmSplash
        Dim oMain As mdiMain
        Dim aoToolPads(4) As OTToolbars2016.INSToolPad
        Dim frmFL As frmFocusList
        Dim oToolbarExecute As CToolbarExecute

        ' First of all: the log, and with it the Catch filters under Mono
        DrasaDex.modOTError.InitError(AppPath(), "\Logs\" & PROJECT_NAMESPACE & ".log")
        goBaseLib = New CBaseLib
        goBaseLib.InitError(AppPath(), "\Logs\" & PROJECT_NAMESPACE & ".log", New CBusy, Nothing)

        goGlobals = New CGlobals
        goGlobals.goIni = New CIni(AppPath() & INI_DB, INI_TABLE)
        goGlobals.Mode = enuMode.en_Init
        goSecurity = New CSecurity
        goSecurity.Initialize()
        ' The exchanges and their trade periods (defaults as Edit > Exchange Info saves them), the data files' load/save object
        Dim oTPMgr As New OTExchangeMgr2016.CTradePeriodMgr
        oTPMgr.Initialize(AppPath() & OTMDB, goGlobals.goIni.LoadData(INI_SECT_OPTIONS, INI_ITEM_OPTIONS_DEFCOUNTRY, ""), goGlobals.goIni.LoadData(INI_SECT_OPTIONS, INI_ITEM_OPTIONS_DEFEXCHANGE, ""), goGlobals.goIni.LoadData(INI_SECT_OPTIONS, "CountrySymbolsDB", ""))
        goTradePeriodMgr = oTPMgr
        ' The symbols database of the country the exchanges name (AppPath\SymbolsDB\<country>\Symbols32.mdb, as frmSelectDefaultCountryExchange finds them)
        IO.Directory.CreateDirectory(AppPath() & "\SymbolsDB\" & oTPMgr.SymbolsDBCountry)
        goGlobals.gdbSymbols = goDBEngine().OpenDatabase(AppPath() & "\SymbolsDB\" & oTPMgr.SymbolsDBCountry & "\Symbols32.mdb")
        ' A new one holds, empty, the tables CSymbol's lookups seek: one a symbol type, the futures' commodities, the data paths
        If goGlobals.gdbSymbols.TableDefs.Count = 0 Then
            For Each sTable As String In {"Stocks", "Industries", "CustomGroups", "Indexes", "AllSpreads", "Commodities", "Futures", "Funds", "Options"}
                goGlobals.gdbSymbols.Execute("CREATE TABLE [" & sTable & "] ([Symbol] TEXT(20), [Name] TEXT(50), [Country] TEXT(50), [Exchange] TEXT(50), [Commodity] TEXT(20), [source] LONG)")
                goGlobals.gdbSymbols.Execute("CREATE INDEX [" & sTable & "_SymbolKey] ON [" & sTable & "] ([Symbol])")
            Next
            goGlobals.gdbSymbols.Execute("CREATE INDEX [Commodities_CommodityKey] ON [Commodities] ([Commodity])")
            goGlobals.gdbSymbols.Execute("CREATE TABLE [RPaths] ([source] LONG, [Path] TEXT(255))")
            goGlobals.gdbSymbols.Execute("CREATE INDEX [RPaths_SourceKey] ON [RPaths] ([source])")
        End If
        goGlobals.goLSCSVData = New OTLoadSave2016.CLSCSV
        ' The scan library (symbol lists, scans, fundamentals) under 015's and 047's names; its technical scans read bars through the data manager
        OTProcess2016.modMain.goOmniScans = New ZalneVo.COmniScans
        goGlobals.goOmniScans = OTProcess2016.modMain.goOmniScans
        ZalneVo.modNSDataMain.goDPMgr = New CDPMgr
        Call New OTProcess2016.CProcessLib().Init()
        goDataServer = New CDataServer
        goDataSymbolObject = New CSymbol
        goVote = New OTVotingEngine2016.CStrategyManager
        goAnalyzeServer = New CAnalyzeServer
        ' The strategy-runner server's client (the program's StrategyRunnerServerAddress), logged in as the licence's user
        modUtilityMain.goStrategyRunnerManager = New CStrategyRunnerManager
        modUtilityMain.goStrategyRunnerManager.Initialize(goSecurity.UserName, "")
        modUtilityMain.goStrategyRunnerManager.Connect()
        modUtilityMain.goBrokerManager = New OTBrokerageEngine2016.CBrokerManager
        goGlobals.goOptionsDataManager = New OTOptionsData.COptionsDataManager
        goVotingEngineLib = New OTVotingEngine2016.CVotingEngineLib
        ' The built-in indicator library (035, LibraryID 0) is listed beside the plug-ins
        OTVotingEngine2016.CVotingEngineLib.RegisterAssembly(GetType(OTIndi2016.CIndicatorLib).Assembly)
        OTVotingEngine2016.CVotingEngineLib.LoadPlugins()
        Call New OTLanguage2016.CLanguageLib().InitSDK(OTVotingEngine2016.modSDK.gcolAllIndicators)
        goIDE = OTVBA2016.CIDE.GetInstance()
        goPatternEngineLib = New OTPatternEngine2016.CPatternEngineLib
        goPatternMgr = OTPatternEngine2016.modMain.goPatternMgr
        ' The ProfitViews (dynamic trends) the analysis and the charts read, compiled
        goDynamicTrendManager = New CDynamicTrendManager
        goDynamicTrendManager.Load(AppPath() & "\ProfitViews")
        goDynamicTrendManager.Compile()

        oSplash = New frmSplash
        oSplash.Initialize("", My.Application.Info.Version.ToString)
        oSplash.Show()
        oSplash.Refresh()

        oMain = New mdiMain
        oMain.Initialize()
        oMain.StatusDisplayInit()
        oMain.LoadStatusBarConfig()
        oMain.InitMenus()
        oMain.SetProfileMenuSelections()
        goProcess = oMain
        goGlobals.DotNetMainWindow = oMain

        oMain.InitToolPads(aoToolPads)
        frmFL = New frmFocusList
        oToolbarExecute = New CToolbarExecute(oMain, frmFL)
        Call New OTToolbars2016.CToolBars().Initialize(AppPath() & INI_DB, oToolbarExecute, oToolbarExecute, frmFL, aoToolPads, oMain.Handle.ToInt32)

        goOTProcessCallback = New CCoreLib(oMain)
        ' The walk-forward and signal-watch engines the control objects (OT2016.CCtrlWalkforward/CCtrlSignalWatch) drive
        DrasaDex.modMain.goOTWalkForward = New OTControl2016.CWalkForward
        DrasaDex.modMain.goOTSignalWatch = New OTControl2016.CSignalWatch

        oMain.FormSizeAndPositionRestore()
        oMain.ChartControlsRestore()
        ' The designer sets no timer going; the IOTProcessStatus properties do
        goProcess.tmrProcessCmdsInterval = 100 : goProcess.tmrProcessCmdsEnabled = True
        goProcess.tmrProcessSymbolInterval = 100 : goProcess.tmrProcessSymbolEnabled = True
        goProcess.tmrPeriodicTasksInterval = 1000 : goProcess.tmrPeriodicTasksEnabled = True
        goProcess.tmrAnimationInterval = 100 : goProcess.tmrAnimationEnabled = True
        goGlobals.Mode = enuMode.STARTUP_MODE
        oMain.MenusEnabled = True
        oMain.Display()
        oMain.Redraw()

        oSplash.Close()
        Return oMain
    End Function

End Module
