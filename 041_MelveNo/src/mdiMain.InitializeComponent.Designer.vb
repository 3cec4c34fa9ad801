Partial Class mdiMain

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiMain))
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileDivider0 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportSymbolList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileImportSymbolListBrowse = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportProfile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportDataFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileDivider1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFilePrintCharts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePrintReports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileDivider2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileRecentProfile1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile4 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile5 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile6 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile7 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile8 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile9 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentProfile10 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileDivider3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditDataSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditPatterns = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditStrategy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditOmniLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditDataPeriods = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditExchangeInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditHolidayInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditTemplates = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditBrokerage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditTradeplans = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewFL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewToDoList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewDivider0 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewChartOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewModeBar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewDivider1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewPortfolio = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewAlerts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewDivider2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewToolbars = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMode = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuModeReal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuModeRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuModeGame = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuModeLab = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuModeAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuModeSimulation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsInitRealtime = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolsImportPriorSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsRepairDB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindows = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowCascade = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowTileHorizontal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowTileVertical = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowArrangeAutomatically = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuWindowCloseAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpWhatsNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpQuickStart = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSystems = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpManuals = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpManualsARM2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpManual = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOmniScan = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOnline = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOnlineNirvana = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOnlineSignalWatch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOnlineNirvanaClub = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOnlineTechSupport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOnlineForum = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpOnlineMessageCenter = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpTutorials = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpRegistration = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDebug = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDebugPatternManagerTool = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDebugStrategyModified = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDebugForceGC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStrategyFinder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTest = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrAnimation = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSimulationMode = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTestVisibleDelay = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTesting = New System.Windows.Forms.Timer(Me.components)
        Me.tmrGame = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPeriodicTasks = New System.Windows.Forms.Timer(Me.components)
        Me.tmrProcessCmds = New System.Windows.Forms.Timer(Me.components)
        Me.tmrProcessSymbol = New System.Windows.Forms.Timer(Me.components)
        Me.sbStatus = New System.Windows.Forms.StatusStrip
        Me.sbStatusImage = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ImageListAnimation = New System.Windows.Forms.ImageList(Me.components)
        Me.picToolpadLeft = New System.Windows.Forms.PictureBox
        Me.picToolpadBottom = New System.Windows.Forms.PictureBox
        Me.picToolpadRight = New System.Windows.Forms.PictureBox
        Me.picToolpadTop = New System.Windows.Forms.PictureBox
        Me.mnuStatusbar = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSB_InsertPanel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_RemovePanel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_Separator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSB_ProcessMajor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_ProcessMajorPercent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_LocalTime = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSB_TimeSinceLastUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_SymbolsDone = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_Events = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_EventsProcessed = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_EventsUnprocessed = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_EventsQueued = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_EventsPerSecond = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_EventsPerSymbolSecond = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_Stats = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_AnalyzeTime = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSB_AnalyzeCommandsQueued = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStripMain.SuspendLayout()
        Me.sbStatus.SuspendLayout()
        CType(Me.picToolpadLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picToolpadBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picToolpadRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picToolpadTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuStatusbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuMode, Me.mnuTools, Me.mnuWindows, Me.mnuHelp, Me.mnuDebug, Me.mnuStrategyFinder, Me.mnuTest})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.MdiWindowListItem = Me.mnuWindows
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Padding = New System.Windows.Forms.Padding(0)
        Me.MenuStripMain.Size = New System.Drawing.Size(665, 24)
        Me.MenuStripMain.TabIndex = 5
        Me.MenuStripMain.Text = "MenuStrip"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuFileDivider0, Me.mnuFileCopy, Me.mnuFileImport, Me.mnuFileDelete, Me.mnuFileDivider1, Me.mnuFilePrintCharts, Me.mnuFilePrintReports, Me.mnuFileDivider2, Me.mnuFileRecentProfile1, Me.mnuFileRecentProfile2, Me.mnuFileRecentProfile3, Me.mnuFileRecentProfile4, Me.mnuFileRecentProfile5, Me.mnuFileRecentProfile6, Me.mnuFileRecentProfile7, Me.mnuFileRecentProfile8, Me.mnuFileRecentProfile9, Me.mnuFileRecentProfile10, Me.mnuFileDivider3, Me.mnuFileExit})
        Me.mnuFile.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 24)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Image = CType(resources.GetObject("mnuFileNew.Image"), System.Drawing.Image)
        Me.mnuFileNew.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileNew.Text = "&New..."
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Image = CType(resources.GetObject("mnuFileOpen.Image"), System.Drawing.Image)
        Me.mnuFileOpen.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileOpen.Text = "&Open..."
        '
        'mnuFileDivider0
        '
        Me.mnuFileDivider0.Name = "mnuFileDivider0"
        Me.mnuFileDivider0.Size = New System.Drawing.Size(184, 6)
        '
        'mnuFileCopy
        '
        Me.mnuFileCopy.Name = "mnuFileCopy"
        Me.mnuFileCopy.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileCopy.Text = "Copy..."
        '
        'mnuFileImport
        '
        Me.mnuFileImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileImportSymbolList, Me.mnuFileImportProfile, Me.mnuFileImportDataFile})
        Me.mnuFileImport.Name = "mnuFileImport"
        Me.mnuFileImport.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileImport.Text = "Import"
        '
        'mnuFileImportSymbolList
        '
        Me.mnuFileImportSymbolList.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.mnuFileImportSymbolListBrowse})
        Me.mnuFileImportSymbolList.Name = "mnuFileImportSymbolList"
        Me.mnuFileImportSymbolList.Size = New System.Drawing.Size(139, 22)
        Me.mnuFileImportSymbolList.Text = "Symbol List"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(129, 6)
        '
        'mnuFileImportSymbolListBrowse
        '
        Me.mnuFileImportSymbolListBrowse.Name = "mnuFileImportSymbolListBrowse"
        Me.mnuFileImportSymbolListBrowse.Size = New System.Drawing.Size(132, 22)
        Me.mnuFileImportSymbolListBrowse.Text = "Browse..."
        '
        'mnuFileImportProfile
        '
        Me.mnuFileImportProfile.Name = "mnuFileImportProfile"
        Me.mnuFileImportProfile.Size = New System.Drawing.Size(139, 22)
        Me.mnuFileImportProfile.Text = "Profile..."
        '
        'mnuFileImportDataFile
        '
        Me.mnuFileImportDataFile.Name = "mnuFileImportDataFile"
        Me.mnuFileImportDataFile.Size = New System.Drawing.Size(139, 22)
        Me.mnuFileImportDataFile.Text = "Data File..."
        '
        'mnuFileDelete
        '
        Me.mnuFileDelete.Name = "mnuFileDelete"
        Me.mnuFileDelete.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileDelete.Text = "Delete..."
        '
        'mnuFileDivider1
        '
        Me.mnuFileDivider1.Name = "mnuFileDivider1"
        Me.mnuFileDivider1.Size = New System.Drawing.Size(184, 6)
        '
        'mnuFilePrintCharts
        '
        Me.mnuFilePrintCharts.Image = CType(resources.GetObject("mnuFilePrintCharts.Image"), System.Drawing.Image)
        Me.mnuFilePrintCharts.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuFilePrintCharts.Name = "mnuFilePrintCharts"
        Me.mnuFilePrintCharts.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrintCharts.Size = New System.Drawing.Size(187, 22)
        Me.mnuFilePrintCharts.Text = "&Print Chart..."
        '
        'mnuFilePrintReports
        '
        Me.mnuFilePrintReports.Name = "mnuFilePrintReports"
        Me.mnuFilePrintReports.Size = New System.Drawing.Size(187, 22)
        Me.mnuFilePrintReports.Text = "Print Reports..."
        '
        'mnuFileDivider2
        '
        Me.mnuFileDivider2.Name = "mnuFileDivider2"
        Me.mnuFileDivider2.Size = New System.Drawing.Size(184, 6)
        '
        'mnuFileRecentProfile1
        '
        Me.mnuFileRecentProfile1.Name = "mnuFileRecentProfile1"
        Me.mnuFileRecentProfile1.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile1.Text = "1"
        '
        'mnuFileRecentProfile2
        '
        Me.mnuFileRecentProfile2.Name = "mnuFileRecentProfile2"
        Me.mnuFileRecentProfile2.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile2.Text = "2"
        '
        'mnuFileRecentProfile3
        '
        Me.mnuFileRecentProfile3.Name = "mnuFileRecentProfile3"
        Me.mnuFileRecentProfile3.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile3.Text = "3"
        '
        'mnuFileRecentProfile4
        '
        Me.mnuFileRecentProfile4.Name = "mnuFileRecentProfile4"
        Me.mnuFileRecentProfile4.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile4.Text = "4"
        '
        'mnuFileRecentProfile5
        '
        Me.mnuFileRecentProfile5.Name = "mnuFileRecentProfile5"
        Me.mnuFileRecentProfile5.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile5.Text = "5"
        '
        'mnuFileRecentProfile6
        '
        Me.mnuFileRecentProfile6.Name = "mnuFileRecentProfile6"
        Me.mnuFileRecentProfile6.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile6.Text = "6"
        '
        'mnuFileRecentProfile7
        '
        Me.mnuFileRecentProfile7.Name = "mnuFileRecentProfile7"
        Me.mnuFileRecentProfile7.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile7.Text = "7"
        '
        'mnuFileRecentProfile8
        '
        Me.mnuFileRecentProfile8.Name = "mnuFileRecentProfile8"
        Me.mnuFileRecentProfile8.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile8.Text = "8"
        '
        'mnuFileRecentProfile9
        '
        Me.mnuFileRecentProfile9.Name = "mnuFileRecentProfile9"
        Me.mnuFileRecentProfile9.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile9.Text = "9"
        '
        'mnuFileRecentProfile10
        '
        Me.mnuFileRecentProfile10.Name = "mnuFileRecentProfile10"
        Me.mnuFileRecentProfile10.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileRecentProfile10.Text = "10"
        '
        'mnuFileDivider3
        '
        Me.mnuFileDivider3.Name = "mnuFileDivider3"
        Me.mnuFileDivider3.Size = New System.Drawing.Size(184, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(187, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditDataSettings, Me.mnuEditPatterns, Me.mnuEditStrategy, Me.mnuEditOmniLanguage, Me.ToolStripSeparator6, Me.mnuEditDataPeriods, Me.mnuEditExchangeInfo, Me.mnuEditHolidayInfo, Me.mnuEditTemplates, Me.mnuEditBrokerage, Me.mnuEditTradeplans})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(37, 24)
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEditDataSettings
        '
        Me.mnuEditDataSettings.Name = "mnuEditDataSettings"
        Me.mnuEditDataSettings.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditDataSettings.Text = "Data Settings..."
        '
        'mnuEditPatterns
        '
        Me.mnuEditPatterns.Name = "mnuEditPatterns"
        Me.mnuEditPatterns.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditPatterns.Text = "Patterns..."
        '
        'mnuEditStrategy
        '
        Me.mnuEditStrategy.Name = "mnuEditStrategy"
        Me.mnuEditStrategy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuEditStrategy.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditStrategy.Text = "Trading Strategy..."
        '
        'mnuEditOmniLanguage
        '
        Me.mnuEditOmniLanguage.Name = "mnuEditOmniLanguage"
        Me.mnuEditOmniLanguage.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditOmniLanguage.Text = "OmniLanguage..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(213, 6)
        '
        'mnuEditDataPeriods
        '
        Me.mnuEditDataPeriods.Name = "mnuEditDataPeriods"
        Me.mnuEditDataPeriods.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditDataPeriods.Text = "Data Periods..."
        '
        'mnuEditExchangeInfo
        '
        Me.mnuEditExchangeInfo.Name = "mnuEditExchangeInfo"
        Me.mnuEditExchangeInfo.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditExchangeInfo.Text = "Exchange Information..."
        '
        'mnuEditHolidayInfo
        '
        Me.mnuEditHolidayInfo.Name = "mnuEditHolidayInfo"
        Me.mnuEditHolidayInfo.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditHolidayInfo.Text = "Holiday Information..."
        '
        'mnuEditTemplates
        '
        Me.mnuEditTemplates.Name = "mnuEditTemplates"
        Me.mnuEditTemplates.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditTemplates.Text = "Manage Templates..."
        '
        'mnuEditBrokerage
        '
        Me.mnuEditBrokerage.Name = "mnuEditBrokerage"
        Me.mnuEditBrokerage.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditBrokerage.Text = "Broker Settings..."
        '
        'mnuEditTradeplans
        '
        Me.mnuEditTradeplans.Name = "mnuEditTradeplans"
        Me.mnuEditTradeplans.Size = New System.Drawing.Size(216, 22)
        Me.mnuEditTradeplans.Text = "Trade Plans..."
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewFL, Me.mnuViewToDoList, Me.mnuViewDivider0, Me.mnuViewChartOptions, Me.mnuViewModeBar, Me.mnuViewDivider1, Me.mnuViewPortfolio, Me.mnuViewAlerts, Me.mnuViewDivider2, Me.mnuViewToolbars})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(41, 24)
        Me.mnuView.Text = "&View"
        '
        'mnuViewFL
        '
        Me.mnuViewFL.Name = "mnuViewFL"
        Me.mnuViewFL.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuViewFL.Size = New System.Drawing.Size(182, 22)
        Me.mnuViewFL.Text = "Focus list"
        '
        'mnuViewToDoList
        '
        Me.mnuViewToDoList.Name = "mnuViewToDoList"
        Me.mnuViewToDoList.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuViewToDoList.Size = New System.Drawing.Size(182, 22)
        Me.mnuViewToDoList.Text = "To Do List..."
        '
        'mnuViewDivider0
        '
        Me.mnuViewDivider0.Name = "mnuViewDivider0"
        Me.mnuViewDivider0.Size = New System.Drawing.Size(179, 6)
        '
        'mnuViewChartOptions
        '
        Me.mnuViewChartOptions.Name = "mnuViewChartOptions"
        Me.mnuViewChartOptions.Size = New System.Drawing.Size(182, 22)
        Me.mnuViewChartOptions.Text = "Chart Options..."
        '
        'mnuViewModeBar
        '
        Me.mnuViewModeBar.Name = "mnuViewModeBar"
        Me.mnuViewModeBar.Size = New System.Drawing.Size(182, 22)
        Me.mnuViewModeBar.Text = "Modebar"
        '
        'mnuViewDivider1
        '
        Me.mnuViewDivider1.Name = "mnuViewDivider1"
        Me.mnuViewDivider1.Size = New System.Drawing.Size(179, 6)
        '
        'mnuViewPortfolio
        '
        Me.mnuViewPortfolio.Name = "mnuViewPortfolio"
        Me.mnuViewPortfolio.Size = New System.Drawing.Size(182, 22)
        Me.mnuViewPortfolio.Text = "Portfolio"
        '
        'mnuViewAlerts
        '
        Me.mnuViewAlerts.Name = "mnuViewAlerts"
        Me.mnuViewAlerts.Size = New System.Drawing.Size(182, 22)
        Me.mnuViewAlerts.Text = "Alerts"
        '
        'mnuViewDivider2
        '
        Me.mnuViewDivider2.Name = "mnuViewDivider2"
        Me.mnuViewDivider2.Size = New System.Drawing.Size(179, 6)
        '
        'mnuViewToolbars
        '
        Me.mnuViewToolbars.Name = "mnuViewToolbars"
        Me.mnuViewToolbars.Size = New System.Drawing.Size(182, 22)
        Me.mnuViewToolbars.Text = "Toolbars..."
        '
        'mnuMode
        '
        Me.mnuMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuModeReal, Me.mnuModeRemote, Me.mnuModeGame, Me.mnuModeLab, Me.mnuModeAuto, Me.mnuModeSimulation})
        Me.mnuMode.Name = "mnuMode"
        Me.mnuMode.Size = New System.Drawing.Size(45, 24)
        Me.mnuMode.Text = "Mode"
        '
        'mnuModeReal
        '
        Me.mnuModeReal.Name = "mnuModeReal"
        Me.mnuModeReal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuModeReal.Size = New System.Drawing.Size(212, 22)
        Me.mnuModeReal.Text = "Real"
        '
        'mnuModeRemote
        '
        Me.mnuModeRemote.Name = "mnuModeRemote"
        Me.mnuModeRemote.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuModeRemote.Size = New System.Drawing.Size(212, 22)
        Me.mnuModeRemote.Text = "Remote"
        '
        'mnuModeGame
        '
        Me.mnuModeGame.Name = "mnuModeGame"
        Me.mnuModeGame.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuModeGame.Size = New System.Drawing.Size(212, 22)
        Me.mnuModeGame.Text = "Game"
        '
        'mnuModeLab
        '
        Me.mnuModeLab.Name = "mnuModeLab"
        Me.mnuModeLab.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuModeLab.Size = New System.Drawing.Size(212, 22)
        Me.mnuModeLab.Text = "Lab"
        '
        'mnuModeAuto
        '
        Me.mnuModeAuto.Name = "mnuModeAuto"
        Me.mnuModeAuto.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuModeAuto.Size = New System.Drawing.Size(212, 22)
        Me.mnuModeAuto.Text = "Auto"
        '
        'mnuModeSimulation
        '
        Me.mnuModeSimulation.Name = "mnuModeSimulation"
        Me.mnuModeSimulation.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.mnuModeSimulation.Size = New System.Drawing.Size(212, 22)
        Me.mnuModeSimulation.Text = "Portfolio Simulation"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsOptions, Me.mnuToolsInitRealtime, Me.ToolStripSeparator11, Me.mnuToolsImportPriorSettings, Me.mnuToolsRepairDB})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(44, 24)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsOptions
        '
        Me.mnuToolsOptions.Name = "mnuToolsOptions"
        Me.mnuToolsOptions.Size = New System.Drawing.Size(196, 22)
        Me.mnuToolsOptions.Text = "&Options..."
        '
        'mnuToolsInitRealtime
        '
        Me.mnuToolsInitRealtime.Name = "mnuToolsInitRealtime"
        Me.mnuToolsInitRealtime.Size = New System.Drawing.Size(196, 22)
        Me.mnuToolsInitRealtime.Text = "Initialize Realtime"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(193, 6)
        '
        'mnuToolsImportPriorSettings
        '
        Me.mnuToolsImportPriorSettings.Name = "mnuToolsImportPriorSettings"
        Me.mnuToolsImportPriorSettings.Size = New System.Drawing.Size(196, 22)
        Me.mnuToolsImportPriorSettings.Text = "Import Prior Settings..."
        '
        'mnuToolsRepairDB
        '
        Me.mnuToolsRepairDB.Name = "mnuToolsRepairDB"
        Me.mnuToolsRepairDB.Size = New System.Drawing.Size(196, 22)
        Me.mnuToolsRepairDB.Text = "Repair Database..."
        '
        'mnuWindows
        '
        Me.mnuWindows.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWindowCascade, Me.mnuWindowTileHorizontal, Me.mnuWindowTileVertical, Me.mnuWindowArrangeAutomatically, Me.ToolStripSeparator12, Me.mnuWindowCloseAll})
        Me.mnuWindows.Name = "mnuWindows"
        Me.mnuWindows.Size = New System.Drawing.Size(62, 24)
        Me.mnuWindows.Text = "&Windows"
        '
        'mnuWindowCascade
        '
        Me.mnuWindowCascade.Name = "mnuWindowCascade"
        Me.mnuWindowCascade.Size = New System.Drawing.Size(191, 22)
        Me.mnuWindowCascade.Text = "&Cascade"
        '
        'mnuWindowTileHorizontal
        '
        Me.mnuWindowTileHorizontal.Name = "mnuWindowTileHorizontal"
        Me.mnuWindowTileHorizontal.Size = New System.Drawing.Size(191, 22)
        Me.mnuWindowTileHorizontal.Text = "Tile &Horizontal"
        '
        'mnuWindowTileVertical
        '
        Me.mnuWindowTileVertical.Name = "mnuWindowTileVertical"
        Me.mnuWindowTileVertical.Size = New System.Drawing.Size(191, 22)
        Me.mnuWindowTileVertical.Text = "Tile &Vertical"
        '
        'mnuWindowArrangeAutomatically
        '
        Me.mnuWindowArrangeAutomatically.Name = "mnuWindowArrangeAutomatically"
        Me.mnuWindowArrangeAutomatically.Size = New System.Drawing.Size(191, 22)
        Me.mnuWindowArrangeAutomatically.Text = "&Arrange Automatically"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(188, 6)
        '
        'mnuWindowCloseAll
        '
        Me.mnuWindowCloseAll.Name = "mnuWindowCloseAll"
        Me.mnuWindowCloseAll.Size = New System.Drawing.Size(191, 22)
        Me.mnuWindowCloseAll.Text = "C&lose All"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuHelpIndex, Me.mnuHelpSearch, Me.mnuHelpWhatsNew, Me.mnuHelpQuickStart, Me.mnuHelpSystems, Me.mnuHelpManuals, Me.mnuHelpOnline, Me.mnuHelpTutorials, Me.ToolStripSeparator8, Me.mnuHelpRegistration, Me.ToolStripSeparator13, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 24)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.mnuHelpContents.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpContents.Text = "&Contents"
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Image = CType(resources.GetObject("mnuHelpIndex.Image"), System.Drawing.Image)
        Me.mnuHelpIndex.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuHelpIndex.Name = "mnuHelpIndex"
        Me.mnuHelpIndex.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpIndex.Text = "&Index"
        '
        'mnuHelpSearch
        '
        Me.mnuHelpSearch.Image = CType(resources.GetObject("mnuHelpSearch.Image"), System.Drawing.Image)
        Me.mnuHelpSearch.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuHelpSearch.Name = "mnuHelpSearch"
        Me.mnuHelpSearch.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpSearch.Text = "&Search"
        Me.mnuHelpSearch.Visible = False
        '
        'mnuHelpWhatsNew
        '
        Me.mnuHelpWhatsNew.Name = "mnuHelpWhatsNew"
        Me.mnuHelpWhatsNew.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpWhatsNew.Text = "What's New"
        Me.mnuHelpWhatsNew.Visible = False
        '
        'mnuHelpQuickStart
        '
        Me.mnuHelpQuickStart.Name = "mnuHelpQuickStart"
        Me.mnuHelpQuickStart.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpQuickStart.Text = "Quick Start..."
        '
        'mnuHelpSystems
        '
        Me.mnuHelpSystems.Name = "mnuHelpSystems"
        Me.mnuHelpSystems.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpSystems.Text = "Indicators and Systems..."
        '
        'mnuHelpManuals
        '
        Me.mnuHelpManuals.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpManualsARM2, Me.mnuHelpManual, Me.mnuHelpOmniScan})
        Me.mnuHelpManuals.Name = "mnuHelpManuals"
        Me.mnuHelpManuals.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpManuals.Text = "Manuals"
        '
        'mnuHelpManualsARM2
        '
        Me.mnuHelpManualsARM2.Name = "mnuHelpManualsARM2"
        Me.mnuHelpManualsARM2.Size = New System.Drawing.Size(168, 22)
        Me.mnuHelpManualsARM2.Text = "ARM2"
        '
        'mnuHelpManual
        '
        Me.mnuHelpManual.Name = "mnuHelpManual"
        Me.mnuHelpManual.Size = New System.Drawing.Size(168, 22)
        Me.mnuHelpManual.Text = "Place Holder"
        Me.mnuHelpManual.Visible = False
        '
        'mnuHelpOmniScan
        '
        Me.mnuHelpOmniScan.Name = "mnuHelpOmniScan"
        Me.mnuHelpOmniScan.Size = New System.Drawing.Size(168, 22)
        Me.mnuHelpOmniScan.Text = "OmniScan Help..."
        '
        'mnuHelpOnline
        '
        Me.mnuHelpOnline.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpOnlineNirvana, Me.mnuHelpOnlineSignalWatch, Me.mnuHelpOnlineNirvanaClub, Me.mnuHelpOnlineTechSupport, Me.mnuHelpOnlineForum, Me.mnuHelpOnlineMessageCenter})
        Me.mnuHelpOnline.Name = "mnuHelpOnline"
        Me.mnuHelpOnline.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpOnline.Text = "Vendor on the Web"
        '
        'mnuHelpOnlineNirvana
        '
        Me.mnuHelpOnlineNirvana.Name = "mnuHelpOnlineNirvana"
        Me.mnuHelpOnlineNirvana.Size = New System.Drawing.Size(174, 22)
        Me.mnuHelpOnlineNirvana.Text = "Vendor Home"
        '
        'mnuHelpOnlineSignalWatch
        '
        Me.mnuHelpOnlineSignalWatch.Name = "mnuHelpOnlineSignalWatch"
        Me.mnuHelpOnlineSignalWatch.Size = New System.Drawing.Size(174, 22)
        Me.mnuHelpOnlineSignalWatch.Text = "SignalWatch Home"
        '
        'mnuHelpOnlineNirvanaClub
        '
        Me.mnuHelpOnlineNirvanaClub.Name = "mnuHelpOnlineNirvanaClub"
        Me.mnuHelpOnlineNirvanaClub.Size = New System.Drawing.Size(174, 22)
        Me.mnuHelpOnlineNirvanaClub.Text = "Vendor Club"
        '
        'mnuHelpOnlineTechSupport
        '
        Me.mnuHelpOnlineTechSupport.Name = "mnuHelpOnlineTechSupport"
        Me.mnuHelpOnlineTechSupport.Size = New System.Drawing.Size(174, 22)
        Me.mnuHelpOnlineTechSupport.Text = "Technical Support"
        '
        'mnuHelpOnlineForum
        '
        Me.mnuHelpOnlineForum.Name = "mnuHelpOnlineForum"
        Me.mnuHelpOnlineForum.Size = New System.Drawing.Size(174, 22)
        Me.mnuHelpOnlineForum.Text = "Forum"
        '
        'mnuHelpOnlineMessageCenter
        '
        Me.mnuHelpOnlineMessageCenter.Name = "mnuHelpOnlineMessageCenter"
        Me.mnuHelpOnlineMessageCenter.Size = New System.Drawing.Size(174, 22)
        Me.mnuHelpOnlineMessageCenter.Text = "Message Center"
        '
        'mnuHelpTutorials
        '
        Me.mnuHelpTutorials.Name = "mnuHelpTutorials"
        Me.mnuHelpTutorials.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpTutorials.Text = "Tutorials"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(206, 6)
        '
        'mnuHelpRegistration
        '
        Me.mnuHelpRegistration.Name = "mnuHelpRegistration"
        Me.mnuHelpRegistration.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpRegistration.Text = "Registration..."
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(206, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelpAbout.Text = "&About ..."
        '
        'mnuDebug
        '
        Me.mnuDebug.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDebugPatternManagerTool, Me.mnuDebugStrategyModified, Me.mnuDebugForceGC})
        Me.mnuDebug.Name = "mnuDebug"
        Me.mnuDebug.Size = New System.Drawing.Size(50, 24)
        Me.mnuDebug.Text = "Debug"
        '
        'mnuDebugPatternManagerTool
        '
        Me.mnuDebugPatternManagerTool.Name = "mnuDebugPatternManagerTool"
        Me.mnuDebugPatternManagerTool.Size = New System.Drawing.Size(196, 22)
        Me.mnuDebugPatternManagerTool.Text = "Pattern Manager Tool"
        '
        'mnuDebugStrategyModified
        '
        Me.mnuDebugStrategyModified.Name = "mnuDebugStrategyModified"
        Me.mnuDebugStrategyModified.Size = New System.Drawing.Size(196, 22)
        Me.mnuDebugStrategyModified.Text = "Strategy Modified Date"
        '
        'mnuDebugForceGC
        '
        Me.mnuDebugForceGC.Name = "mnuDebugForceGC"
        Me.mnuDebugForceGC.Size = New System.Drawing.Size(196, 22)
        Me.mnuDebugForceGC.Text = "Force GC"
        '
        'mnuStrategyFinder
        '
        Me.mnuStrategyFinder.Name = "mnuStrategyFinder"
        Me.mnuStrategyFinder.Size = New System.Drawing.Size(94, 24)
        Me.mnuStrategyFinder.Text = "Strategy Finder"
        '
        'mnuTest
        '
        Me.mnuTest.Name = "mnuTest"
        Me.mnuTest.Size = New System.Drawing.Size(40, 24)
        Me.mnuTest.Text = "Test"
        '
        'sbStatus
        '
        Me.sbStatus.AutoSize = False
        Me.sbStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbStatusImage, Me.ToolStripStatusLabel2})
        Me.sbStatus.Location = New System.Drawing.Point(0, 305)
        Me.sbStatus.Name = "sbStatus"
        Me.sbStatus.Size = New System.Drawing.Size(665, 18)
        Me.sbStatus.TabIndex = 7
        Me.sbStatus.Text = "StatusStrip"
        '
        'sbStatusImage
        '
        Me.sbStatusImage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.sbStatusImage.Name = "sbStatusImage"
        Me.sbStatusImage.Size = New System.Drawing.Size(0, 13)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel2.Margin = New System.Windows.Forms.Padding(0, 2, 0, -1)
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(75, 17)
        Me.ToolStripStatusLabel2.Text = "ProcessMajor"
        '
        'ImageListAnimation
        '
        Me.ImageListAnimation.ImageStream = CType(resources.GetObject("ImageListAnimation.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListAnimation.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageListAnimation.Images.SetKeyName(0, "")
        Me.ImageListAnimation.Images.SetKeyName(1, "")
        Me.ImageListAnimation.Images.SetKeyName(2, "")
        Me.ImageListAnimation.Images.SetKeyName(3, "")
        Me.ImageListAnimation.Images.SetKeyName(4, "")
        Me.ImageListAnimation.Images.SetKeyName(5, "")
        Me.ImageListAnimation.Images.SetKeyName(6, "")
        Me.ImageListAnimation.Images.SetKeyName(7, "")
        Me.ImageListAnimation.Images.SetKeyName(8, "")
        Me.ImageListAnimation.Images.SetKeyName(9, "")
        Me.ImageListAnimation.Images.SetKeyName(10, "")
        Me.ImageListAnimation.Images.SetKeyName(11, "")
        Me.ImageListAnimation.Images.SetKeyName(12, "")
        Me.ImageListAnimation.Images.SetKeyName(13, "")
        Me.ImageListAnimation.Images.SetKeyName(14, "")
        '
        'picToolpadLeft
        '
        Me.picToolpadLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picToolpadLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.picToolpadLeft.Location = New System.Drawing.Point(0, 52)
        Me.picToolpadLeft.Name = "picToolpadLeft"
        Me.picToolpadLeft.Size = New System.Drawing.Size(86, 229)
        Me.picToolpadLeft.TabIndex = 9
        Me.picToolpadLeft.TabStop = False
        '
        'picToolpadBottom
        '
        Me.picToolpadBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picToolpadBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picToolpadBottom.Location = New System.Drawing.Point(0, 281)
        Me.picToolpadBottom.Name = "picToolpadBottom"
        Me.picToolpadBottom.Size = New System.Drawing.Size(665, 24)
        Me.picToolpadBottom.TabIndex = 10
        Me.picToolpadBottom.TabStop = False
        '
        'picToolpadRight
        '
        Me.picToolpadRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picToolpadRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.picToolpadRight.Location = New System.Drawing.Point(639, 52)
        Me.picToolpadRight.Name = "picToolpadRight"
        Me.picToolpadRight.Size = New System.Drawing.Size(26, 229)
        Me.picToolpadRight.TabIndex = 11
        Me.picToolpadRight.TabStop = False
        '
        'picToolpadTop
        '
        Me.picToolpadTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picToolpadTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.picToolpadTop.Location = New System.Drawing.Point(0, 24)
        Me.picToolpadTop.Name = "picToolpadTop"
        Me.picToolpadTop.Size = New System.Drawing.Size(665, 28)
        Me.picToolpadTop.TabIndex = 12
        Me.picToolpadTop.TabStop = False
        '
        'mnuStatusbar
        '
        Me.mnuStatusbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSB_InsertPanel, Me.mnuSB_RemovePanel, Me.mnuSB_Separator1, Me.mnuSB_ProcessMajor, Me.mnuSB_ProcessMajorPercent, Me.mnuSB_LocalTime, Me.ToolStripSeparator3, Me.mnuSB_TimeSinceLastUpdate, Me.mnuSB_SymbolsDone, Me.mnuSB_Events, Me.mnuSB_EventsProcessed, Me.mnuSB_EventsUnprocessed, Me.mnuSB_EventsQueued, Me.mnuSB_EventsPerSecond, Me.mnuSB_EventsPerSymbolSecond, Me.mnuSB_Stats, Me.mnuSB_AnalyzeTime, Me.mnuSB_AnalyzeCommandsQueued})
        Me.mnuStatusbar.Name = "mnuStatusbar"
        Me.mnuStatusbar.Size = New System.Drawing.Size(273, 368)
        '
        'mnuSB_InsertPanel
        '
        Me.mnuSB_InsertPanel.Name = "mnuSB_InsertPanel"
        Me.mnuSB_InsertPanel.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_InsertPanel.Text = "Insert Panel"
        '
        'mnuSB_RemovePanel
        '
        Me.mnuSB_RemovePanel.Name = "mnuSB_RemovePanel"
        Me.mnuSB_RemovePanel.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_RemovePanel.Text = "Remove Panel"
        '
        'mnuSB_Separator1
        '
        Me.mnuSB_Separator1.Name = "mnuSB_Separator1"
        Me.mnuSB_Separator1.Size = New System.Drawing.Size(269, 6)
        '
        'mnuSB_ProcessMajor
        '
        Me.mnuSB_ProcessMajor.Name = "mnuSB_ProcessMajor"
        Me.mnuSB_ProcessMajor.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_ProcessMajor.Text = "Current Process"
        '
        'mnuSB_ProcessMajorPercent
        '
        Me.mnuSB_ProcessMajorPercent.Name = "mnuSB_ProcessMajorPercent"
        Me.mnuSB_ProcessMajorPercent.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_ProcessMajorPercent.Text = "Process percent"
        '
        'mnuSB_LocalTime
        '
        Me.mnuSB_LocalTime.Name = "mnuSB_LocalTime"
        Me.mnuSB_LocalTime.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_LocalTime.Text = "Local time"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(269, 6)
        '
        'mnuSB_TimeSinceLastUpdate
        '
        Me.mnuSB_TimeSinceLastUpdate.Name = "mnuSB_TimeSinceLastUpdate"
        Me.mnuSB_TimeSinceLastUpdate.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_TimeSinceLastUpdate.Text = "RT-Time since last update"
        '
        'mnuSB_SymbolsDone
        '
        Me.mnuSB_SymbolsDone.Name = "mnuSB_SymbolsDone"
        Me.mnuSB_SymbolsDone.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_SymbolsDone.Text = "RT-Symbols"
        '
        'mnuSB_Events
        '
        Me.mnuSB_Events.Name = "mnuSB_Events"
        Me.mnuSB_Events.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_Events.Text = "RT-Events"
        '
        'mnuSB_EventsProcessed
        '
        Me.mnuSB_EventsProcessed.Name = "mnuSB_EventsProcessed"
        Me.mnuSB_EventsProcessed.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_EventsProcessed.Text = "RT-Processed events"
        '
        'mnuSB_EventsUnprocessed
        '
        Me.mnuSB_EventsUnprocessed.Name = "mnuSB_EventsUnprocessed"
        Me.mnuSB_EventsUnprocessed.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_EventsUnprocessed.Text = "RT-Unprocessed events"
        '
        'mnuSB_EventsQueued
        '
        Me.mnuSB_EventsQueued.Name = "mnuSB_EventsQueued"
        Me.mnuSB_EventsQueued.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_EventsQueued.Text = "RT-Queued events"
        '
        'mnuSB_EventsPerSecond
        '
        Me.mnuSB_EventsPerSecond.Name = "mnuSB_EventsPerSecond"
        Me.mnuSB_EventsPerSecond.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_EventsPerSecond.Text = "RT-Events per second"
        '
        'mnuSB_EventsPerSymbolSecond
        '
        Me.mnuSB_EventsPerSymbolSecond.Name = "mnuSB_EventsPerSymbolSecond"
        Me.mnuSB_EventsPerSymbolSecond.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_EventsPerSymbolSecond.Text = "RT-Events per symbol per second"
        '
        'mnuSB_Stats
        '
        Me.mnuSB_Stats.Name = "mnuSB_Stats"
        Me.mnuSB_Stats.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_Stats.Text = "Debug Stats"
        '
        'mnuSB_AnalyzeTime
        '
        Me.mnuSB_AnalyzeTime.Name = "mnuSB_AnalyzeTime"
        Me.mnuSB_AnalyzeTime.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_AnalyzeTime.Text = "Average Analyze Time (milliseconds)"
        '
        'mnuSB_AnalyzeCommandsQueued
        '
        Me.mnuSB_AnalyzeCommandsQueued.Name = "mnuSB_AnalyzeCommandsQueued"
        Me.mnuSB_AnalyzeCommandsQueued.Size = New System.Drawing.Size(272, 22)
        Me.mnuSB_AnalyzeCommandsQueued.Text = "Number of Analyze Commands Queued"
        '
        'mdiMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(665, 323)
        Me.Controls.Add(Me.picToolpadRight)
        Me.Controls.Add(Me.picToolpadLeft)
        Me.Controls.Add(Me.picToolpadTop)
        Me.Controls.Add(Me.picToolpadBottom)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Controls.Add(Me.sbStatus)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "mdiMain"
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.sbStatus.ResumeLayout(False)
        Me.sbStatus.PerformLayout()
        CType(Me.picToolpadLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picToolpadBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picToolpadRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picToolpadTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuStatusbar.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileDivider0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportSymbolList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileImportSymbolListBrowse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportDataFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileDivider1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilePrintCharts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilePrintReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileDivider2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileRecentProfile1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProfile10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileDivider3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditDataSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditPatterns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditStrategy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditOmniLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditDataPeriods As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditExchangeInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditHolidayInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditTemplates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditBrokerage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditTradeplans As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewFL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewToDoList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewDivider0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewChartOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewModeBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewDivider1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewPortfolio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewAlerts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewDivider2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewToolbars As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeReal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeGame As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeLab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeSimulation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsInitRealtime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsImportPriorSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsRepairDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowCascade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowTileHorizontal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowTileVertical As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowArrangeAutomatically As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuWindowCloseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpContents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpWhatsNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpQuickStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSystems As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpManuals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpManualsARM2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpManual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOmniScan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnlineNirvana As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnlineSignalWatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnlineNirvanaClub As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnlineTechSupport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnlineForum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnlineMessageCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpTutorials As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpRegistration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugPatternManagerTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugStrategyModified As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugForceGC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStrategyFinder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents tmrAnimation As System.Windows.Forms.Timer
    Friend WithEvents tmrSimulationMode As System.Windows.Forms.Timer
    Friend WithEvents tmrTestVisibleDelay As System.Windows.Forms.Timer
    Friend WithEvents tmrTesting As System.Windows.Forms.Timer
    Friend WithEvents tmrGame As System.Windows.Forms.Timer
    Friend WithEvents tmrPeriodicTasks As System.Windows.Forms.Timer
    Friend WithEvents tmrProcessCmds As System.Windows.Forms.Timer
    Friend WithEvents tmrProcessSymbol As System.Windows.Forms.Timer
    Friend WithEvents sbStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents sbStatusImage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents picToolpadLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picToolpadBottom As System.Windows.Forms.PictureBox
    Friend WithEvents picToolpadRight As System.Windows.Forms.PictureBox
    Friend WithEvents picToolpadTop As System.Windows.Forms.PictureBox
    Friend WithEvents mnuStatusbar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSB_InsertPanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_RemovePanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSB_ProcessMajor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_ProcessMajorPercent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_LocalTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSB_TimeSinceLastUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_SymbolsDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_Events As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_EventsProcessed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_EventsUnprocessed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_EventsQueued As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_EventsPerSecond As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_EventsPerSymbolSecond As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_Stats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_AnalyzeTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSB_AnalyzeCommandsQueued As System.Windows.Forms.ToolStripMenuItem
End Class
