Imports OTVBA2016
Imports DrasaDex
Imports OTOmniPilotLanguage2016
Imports OTUtility2016
Imports OTWeb2016
Imports OTVotingEngine2016
Imports OTBrokerageEngine2016
Imports Editor
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits DrasaDex.frmBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tabBuild = New System.Windows.Forms.TabPage()
        Me.txtBuild = New System.Windows.Forms.TextBox()
        Me.tabRuntime = New System.Windows.Forms.TabPage()
        Me.txtRuntimeErrors = New System.Windows.Forms.TextBox()
        Me.tabActions = New System.Windows.Forms.TabPage()
        Me.txtDebug = New System.Windows.Forms.TextBox()
        Me.SplitterBottom = New System.Windows.Forms.Splitter()
        Me.pnlTopFill = New System.Windows.Forms.Panel()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.cmdCompile = New System.Windows.Forms.Button()
        Me.moUserControl = New OmniPilot2016.UserControlSynchronization()
        Me.SplitterRight = New System.Windows.Forms.Splitter()
        Me.pnlTopRight = New System.Windows.Forms.Panel()
        Me.cmdInsert = New System.Windows.Forms.Button()
        Me.chkInsertParams = New System.Windows.Forms.CheckBox()
        Me.ctlFormulaBuildingBlocks1 = New OTVBA2016.ctlFormulaBuildingBlocks()
        Me.SplitterLeft = New System.Windows.Forms.Splitter()
        Me.pnlTopLeft = New System.Windows.Forms.Panel()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.mnuMainMenu = New System.Windows.Forms.MainMenu()
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuFileNew = New System.Windows.Forms.MenuItem()
        Me.mnuFileSave = New System.Windows.Forms.MenuItem()
        Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem()
        Me.mnuFileDelete = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuFilePrint = New System.Windows.Forms.MenuItem()
        Me.mnuFileSetActive = New System.Windows.Forms.MenuItem()
        Me.menuFileSeperator = New System.Windows.Forms.MenuItem()
        Me.mnuFileExit = New System.Windows.Forms.MenuItem()
        Me.mnuEdit = New System.Windows.Forms.MenuItem()
        Me.mnuEditUndo = New System.Windows.Forms.MenuItem()
        Me.mnuEditRedo = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuEditCut = New System.Windows.Forms.MenuItem()
        Me.mnuEditCopy = New System.Windows.Forms.MenuItem()
        Me.mnuEditPaste = New System.Windows.Forms.MenuItem()
        Me.mnuEditDelete = New System.Windows.Forms.MenuItem()
        Me.mnuEditSeparator1 = New System.Windows.Forms.MenuItem()
        Me.mnuEditSelectAll = New System.Windows.Forms.MenuItem()
        Me.mnuEditSeparator2 = New System.Windows.Forms.MenuItem()
        Me.mnuEditGoTo = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuEditComment = New System.Windows.Forms.MenuItem()
        Me.mnuEditUncomment = New System.Windows.Forms.MenuItem()
        Me.mnuEditIncreaseIndent = New System.Windows.Forms.MenuItem()
        Me.mnuEditDecreaseIndent = New System.Windows.Forms.MenuItem()
        Me.mnuBuild = New System.Windows.Forms.MenuItem()
        Me.mnuBuildCompile = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mnuOPLogNone = New System.Windows.Forms.MenuItem()
        Me.mnuOPLogCritical = New System.Windows.Forms.MenuItem()
        Me.mnuOPLogInformation = New System.Windows.Forms.MenuItem()
        Me.mnuOPLogVerbose = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.mnuScriptLogNone = New System.Windows.Forms.MenuItem()
        Me.mnuScriptLogCritical = New System.Windows.Forms.MenuItem()
        Me.mnuScriptLogInformation = New System.Windows.Forms.MenuItem()
        Me.mnuScriptLogVerbose = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuHelpContents = New System.Windows.Forms.MenuItem()
        Me.mnuHelpIndex = New System.Windows.Forms.MenuItem()
        Me.mnuHelpSearch = New System.Windows.Forms.MenuItem()
        Me.mnuHelpSeparator = New System.Windows.Forms.MenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem()
        Me.mnuPopup = New System.Windows.Forms.ContextMenu()
        Me.mnuPopupNew = New System.Windows.Forms.MenuItem()
        Me.mnuPopupSave = New System.Windows.Forms.MenuItem()
        Me.mnuPopupSaveAs = New System.Windows.Forms.MenuItem()
        Me.mnuPopupDelete = New System.Windows.Forms.MenuItem()
        Me.mnuPopupSeparator = New System.Windows.Forms.MenuItem()
        Me.mnuPopupPrint = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuPopupSetActive = New System.Windows.Forms.MenuItem()
        Me.mnuPopupCompile = New System.Windows.Forms.MenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.moImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.trmStatus = New System.Windows.Forms.Timer(Me.components)
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.mnuBuildSettings = New System.Windows.Forms.MenuItem()
        Me.pnlBottom.SuspendLayout()
        Me.tabControl.SuspendLayout()
        Me.tabBuild.SuspendLayout()
        Me.tabRuntime.SuspendLayout()
        Me.tabActions.SuspendLayout()
        Me.pnlTopFill.SuspendLayout()
        Me.pnlTopRight.SuspendLayout()
        Me.pnlTopLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.tabControl)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 389)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(924, 88)
        Me.pnlBottom.TabIndex = 7
        '
        'tabControl
        '
        Me.tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl.Controls.Add(Me.tabBuild)
        Me.tabControl.Controls.Add(Me.tabRuntime)
        Me.tabControl.Controls.Add(Me.tabActions)
        Me.tabControl.Location = New System.Drawing.Point(4, 4)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.ShowToolTips = True
        Me.tabControl.Size = New System.Drawing.Size(920, 84)
        Me.tabControl.TabIndex = 10
        '
        'tabBuild
        '
        Me.tabBuild.Controls.Add(Me.txtBuild)
        Me.tabBuild.Location = New System.Drawing.Point(4, 22)
        Me.tabBuild.Name = "tabBuild"
        Me.tabBuild.Size = New System.Drawing.Size(912, 58)
        Me.tabBuild.TabIndex = 0
        Me.tabBuild.Text = "Build"
        '
        'txtBuild
        '
        Me.txtBuild.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBuild.Location = New System.Drawing.Point(4, 4)
        Me.txtBuild.Multiline = True
        Me.txtBuild.Name = "txtBuild"
        Me.txtBuild.ReadOnly = True
        Me.txtBuild.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBuild.Size = New System.Drawing.Size(905, 56)
        Me.txtBuild.TabIndex = 3
        Me.txtBuild.Text = ""
        '
        'tabRuntime
        '
        Me.tabRuntime.Controls.Add(Me.txtRuntimeErrors)
        Me.tabRuntime.Location = New System.Drawing.Point(4, 22)
        Me.tabRuntime.Name = "tabRuntime"
        Me.tabRuntime.Size = New System.Drawing.Size(912, 58)
        Me.tabRuntime.TabIndex = 1
        Me.tabRuntime.Text = "Runtime Errors"
        Me.tabRuntime.Visible = False
        '
        'txtRuntimeErrors
        '
        Me.txtRuntimeErrors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRuntimeErrors.Location = New System.Drawing.Point(4, 4)
        Me.txtRuntimeErrors.Multiline = True
        Me.txtRuntimeErrors.Name = "txtRuntimeErrors"
        Me.txtRuntimeErrors.ReadOnly = True
        Me.txtRuntimeErrors.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRuntimeErrors.Size = New System.Drawing.Size(905, 56)
        Me.txtRuntimeErrors.TabIndex = 0
        Me.txtRuntimeErrors.Text = ""
        '
        'tabActions
        '
        Me.tabActions.Controls.Add(Me.txtDebug)
        Me.tabActions.Location = New System.Drawing.Point(4, 22)
        Me.tabActions.Name = "tabActions"
        Me.tabActions.Size = New System.Drawing.Size(912, 58)
        Me.tabActions.TabIndex = 2
        Me.tabActions.Text = "Actions"
        Me.tabActions.Visible = False
        '
        'txtDebug
        '
        Me.txtDebug.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDebug.Location = New System.Drawing.Point(4, 4)
        Me.txtDebug.Multiline = True
        Me.txtDebug.Name = "txtDebug"
        Me.txtDebug.ReadOnly = True
        Me.txtDebug.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDebug.Size = New System.Drawing.Size(905, 56)
        Me.txtDebug.TabIndex = 1
        Me.txtDebug.Text = ""
        '
        'SplitterBottom
        '
        Me.SplitterBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitterBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitterBottom.Location = New System.Drawing.Point(0, 383)
        Me.SplitterBottom.MinSize = 20
        Me.SplitterBottom.Name = "SplitterBottom"
        Me.SplitterBottom.Size = New System.Drawing.Size(924, 6)
        Me.SplitterBottom.TabIndex = 8
        Me.SplitterBottom.TabStop = False
        '
        'pnlTopFill
        '
        Me.pnlTopFill.Controls.Add(Me.cmdStop)
        Me.pnlTopFill.Controls.Add(Me.cmdStart)
        Me.pnlTopFill.Controls.Add(Me.cmdCompile)
        Me.pnlTopFill.Controls.Add(Me.moUserControl)
        Me.pnlTopFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTopFill.Location = New System.Drawing.Point(170, 0)
        Me.pnlTopFill.Name = "pnlTopFill"
        Me.pnlTopFill.Size = New System.Drawing.Size(560, 383)
        Me.pnlTopFill.TabIndex = 6
        '
        'cmdStop
        '
        Me.cmdStop.Enabled = False
        Me.cmdStop.Location = New System.Drawing.Point(140, 4)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(60, 24)
        Me.cmdStop.TabIndex = 14
        Me.cmdStop.Text = "Stop"
        '
        'cmdStart
        '
        Me.cmdStart.Enabled = False
        Me.cmdStart.Location = New System.Drawing.Point(76, 4)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(60, 24)
        Me.cmdStart.TabIndex = 13
        Me.cmdStart.Text = "Start"
        '
        'cmdCompile
        '
        Me.cmdCompile.Location = New System.Drawing.Point(4, 4)
        Me.cmdCompile.Name = "cmdCompile"
        Me.cmdCompile.Size = New System.Drawing.Size(60, 24)
        Me.cmdCompile.TabIndex = 12
        Me.cmdCompile.Text = "Compile"
        '
        'moUserControl
        '
        Me.moUserControl.Location = New System.Drawing.Point(4, 32)
        Me.moUserControl.Name = "moUserControl"
        Me.moUserControl.Size = New System.Drawing.Size(204, 20)
        Me.moUserControl.TabIndex = 11
        Me.moUserControl.Visible = False
        '
        'SplitterRight
        '
        Me.SplitterRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitterRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitterRight.Location = New System.Drawing.Point(730, 0)
        Me.SplitterRight.MinExtra = 100
        Me.SplitterRight.MinSize = 10
        Me.SplitterRight.Name = "SplitterRight"
        Me.SplitterRight.Size = New System.Drawing.Size(6, 383)
        Me.SplitterRight.TabIndex = 4
        Me.SplitterRight.TabStop = False
        '
        'pnlTopRight
        '
        Me.pnlTopRight.Controls.Add(Me.cmdInsert)
        Me.pnlTopRight.Controls.Add(Me.chkInsertParams)
        Me.pnlTopRight.Controls.Add(Me.ctlFormulaBuildingBlocks1)
        Me.pnlTopRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlTopRight.Location = New System.Drawing.Point(736, 0)
        Me.pnlTopRight.Name = "pnlTopRight"
        Me.pnlTopRight.Size = New System.Drawing.Size(188, 383)
        Me.pnlTopRight.TabIndex = 3
        '
        'cmdInsert
        '
        Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.Location = New System.Drawing.Point(120, 354)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(64, 24)
        Me.cmdInsert.TabIndex = 0
        Me.cmdInsert.Text = "Insert"
        '
        'chkInsertParams
        '
        Me.chkInsertParams.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkInsertParams.Checked = True
        Me.chkInsertParams.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInsertParams.Location = New System.Drawing.Point(4, 334)
        Me.chkInsertParams.Name = "chkInsertParams"
        Me.chkInsertParams.Size = New System.Drawing.Size(176, 16)
        Me.chkInsertParams.TabIndex = 2
        Me.chkInsertParams.Text = "Insert Parameters"
        '
        'ctlFormulaBuildingBlocks1
        '
        Me.ctlFormulaBuildingBlocks1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlFormulaBuildingBlocks1.InsertCodeOnly = False
        Me.ctlFormulaBuildingBlocks1.InsertLongNames = False
        Me.ctlFormulaBuildingBlocks1.InsertParameters = False
        Me.ctlFormulaBuildingBlocks1.Location = New System.Drawing.Point(0, 0)
        Me.ctlFormulaBuildingBlocks1.Name = "ctlFormulaBuildingBlocks1"
        Me.ctlFormulaBuildingBlocks1.Size = New System.Drawing.Size(188, 338)
        Me.ctlFormulaBuildingBlocks1.TabIndex = 1
        Me.ctlFormulaBuildingBlocks1.UserType = Editor.Enums.UserType.Technical
        '
        'SplitterLeft
        '
        Me.SplitterLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitterLeft.Location = New System.Drawing.Point(164, 0)
        Me.SplitterLeft.MinExtra = 100
        Me.SplitterLeft.MinSize = 10
        Me.SplitterLeft.Name = "SplitterLeft"
        Me.SplitterLeft.Size = New System.Drawing.Size(6, 383)
        Me.SplitterLeft.TabIndex = 5
        Me.SplitterLeft.TabStop = False
        '
        'pnlTopLeft
        '
        Me.pnlTopLeft.Controls.Add(Me.TreeView1)
        Me.pnlTopLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTopLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopLeft.Name = "pnlTopLeft"
        Me.pnlTopLeft.Size = New System.Drawing.Size(164, 383)
        Me.pnlTopLeft.TabIndex = 2
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = -1
        Me.TreeView1.Location = New System.Drawing.Point(4, 4)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.Size = New System.Drawing.Size(156, 376)
        Me.TreeView1.TabIndex = 0
        '
        'mnuMainMenu
        '
        Me.mnuMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuBuild, Me.MenuItem2, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.mnuFileSave, Me.mnuFileSaveAs, Me.mnuFileDelete, Me.MenuItem4, Me.mnuFilePrint, Me.mnuFileSetActive, Me.menuFileSeperator, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.Text = "&New..."
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Index = 1
        Me.mnuFileSave.Text = "&Save"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Index = 2
        Me.mnuFileSaveAs.Text = "Save As..."
        '
        'mnuFileDelete
        '
        Me.mnuFileDelete.Index = 3
        Me.mnuFileDelete.Text = "&Delete"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Index = 5
        Me.mnuFilePrint.Text = "Print"
        '
        'mnuFileSetActive
        '
        Me.mnuFileSetActive.Index = 6
        Me.mnuFileSetActive.Text = "Set as Active"
        '
        'menuFileSeperator
        '
        Me.menuFileSeperator.Index = 7
        Me.menuFileSeperator.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 8
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditUndo, Me.mnuEditRedo, Me.MenuItem3, Me.mnuEditCut, Me.mnuEditCopy, Me.mnuEditPaste, Me.mnuEditDelete, Me.mnuEditSeparator1, Me.mnuEditSelectAll, Me.mnuEditSeparator2, Me.mnuEditGoTo, Me.MenuItem1, Me.mnuEditComment, Me.mnuEditUncomment, Me.mnuEditIncreaseIndent, Me.mnuEditDecreaseIndent})
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Index = 0
        Me.mnuEditUndo.Text = "Undo"
        '
        'mnuEditRedo
        '
        Me.mnuEditRedo.Index = 1
        Me.mnuEditRedo.Text = "Redo"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mnuEditCut
        '
        Me.mnuEditCut.Index = 3
        Me.mnuEditCut.Text = "Cu&t"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Index = 4
        Me.mnuEditCopy.Text = "&Copy"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Index = 5
        Me.mnuEditPaste.Text = "&Paste"
        '
        'mnuEditDelete
        '
        Me.mnuEditDelete.Index = 6
        Me.mnuEditDelete.Text = "&Delete"
        '
        'mnuEditSeparator1
        '
        Me.mnuEditSeparator1.Index = 7
        Me.mnuEditSeparator1.Text = "-"
        '
        'mnuEditSelectAll
        '
        Me.mnuEditSelectAll.Index = 8
        Me.mnuEditSelectAll.Text = "Select &All"
        '
        'mnuEditSeparator2
        '
        Me.mnuEditSeparator2.Index = 9
        Me.mnuEditSeparator2.Text = "-"
        '
        'mnuEditGoTo
        '
        Me.mnuEditGoTo.Index = 10
        Me.mnuEditGoTo.Text = "Go To"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 11
        Me.MenuItem1.Text = "-"
        '
        'mnuEditComment
        '
        Me.mnuEditComment.Index = 12
        Me.mnuEditComment.Text = "Comment Selection"
        '
        'mnuEditUncomment
        '
        Me.mnuEditUncomment.Index = 13
        Me.mnuEditUncomment.Text = "Uncomment Selection"
        '
        'mnuEditIncreaseIndent
        '
        Me.mnuEditIncreaseIndent.Index = 14
        Me.mnuEditIncreaseIndent.Text = "Increase Line Indent"
        '
        'mnuEditDecreaseIndent
        '
        Me.mnuEditDecreaseIndent.Index = 15
        Me.mnuEditDecreaseIndent.Text = "Decrease Line Indent"
        '
        'mnuBuild
        '
        Me.mnuBuild.Index = 2
        Me.mnuBuild.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBuildCompile, Me.MenuItem8, Me.mnuBuildSettings})
        Me.mnuBuild.Text = "Build"
        '
        'mnuBuildCompile
        '
        Me.mnuBuildCompile.Index = 0
        Me.mnuBuildCompile.Text = "Compile"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 3
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem7})
        Me.MenuItem2.Text = "Logging"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOPLogNone, Me.mnuOPLogCritical, Me.mnuOPLogInformation, Me.mnuOPLogVerbose})
        Me.MenuItem6.Text = "OmniPilot"
        '
        'mnuOPLogNone
        '
        Me.mnuOPLogNone.Index = 0
        Me.mnuOPLogNone.Text = "None"
        '
        'mnuOPLogCritical
        '
        Me.mnuOPLogCritical.Index = 1
        Me.mnuOPLogCritical.Text = "Critical"
        '
        'mnuOPLogInformation
        '
        Me.mnuOPLogInformation.Index = 2
        Me.mnuOPLogInformation.Text = "Information"
        '
        'mnuOPLogVerbose
        '
        Me.mnuOPLogVerbose.Index = 3
        Me.mnuOPLogVerbose.Text = "Verbose"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuScriptLogNone, Me.mnuScriptLogCritical, Me.mnuScriptLogInformation, Me.mnuScriptLogVerbose})
        Me.MenuItem7.Text = "Script"
        '
        'mnuScriptLogNone
        '
        Me.mnuScriptLogNone.Index = 0
        Me.mnuScriptLogNone.Text = "None"
        '
        'mnuScriptLogCritical
        '
        Me.mnuScriptLogCritical.Index = 1
        Me.mnuScriptLogCritical.Text = "Critical"
        '
        'mnuScriptLogInformation
        '
        Me.mnuScriptLogInformation.Index = 2
        Me.mnuScriptLogInformation.Text = "Information"
        '
        'mnuScriptLogVerbose
        '
        Me.mnuScriptLogVerbose.Index = 3
        Me.mnuScriptLogVerbose.Text = "Verbose"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 4
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpContents, Me.mnuHelpIndex, Me.mnuHelpSearch, Me.mnuHelpSeparator, Me.mnuHelpAbout})
        Me.mnuHelp.Text = "Help"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Index = 0
        Me.mnuHelpContents.Text = "Contents"
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Index = 1
        Me.mnuHelpIndex.Text = "Index"
        '
        'mnuHelpSearch
        '
        Me.mnuHelpSearch.Index = 2
        Me.mnuHelpSearch.Text = "Search"
        '
        'mnuHelpSeparator
        '
        Me.mnuHelpSeparator.Index = 3
        Me.mnuHelpSeparator.Text = "-"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 4
        Me.mnuHelpAbout.Text = "About"
        '
        'mnuPopup
        '
        Me.mnuPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPopupNew, Me.mnuPopupSave, Me.mnuPopupSaveAs, Me.mnuPopupDelete, Me.mnuPopupSeparator, Me.mnuPopupPrint, Me.MenuItem5, Me.mnuPopupSetActive, Me.mnuPopupCompile})
        '
        'mnuPopupNew
        '
        Me.mnuPopupNew.Index = 0
        Me.mnuPopupNew.Text = "New..."
        '
        'mnuPopupSave
        '
        Me.mnuPopupSave.Index = 1
        Me.mnuPopupSave.Text = "Save"
        '
        'mnuPopupSaveAs
        '
        Me.mnuPopupSaveAs.Index = 2
        Me.mnuPopupSaveAs.Text = "Save As..."
        '
        'mnuPopupDelete
        '
        Me.mnuPopupDelete.Index = 3
        Me.mnuPopupDelete.Text = "Delete..."
        '
        'mnuPopupSeparator
        '
        Me.mnuPopupSeparator.Index = 4
        Me.mnuPopupSeparator.Text = "-"
        '
        'mnuPopupPrint
        '
        Me.mnuPopupPrint.Index = 5
        Me.mnuPopupPrint.Text = "Print"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 6
        Me.MenuItem5.Text = "-"
        '
        'mnuPopupSetActive
        '
        Me.mnuPopupSetActive.Index = 7
        Me.mnuPopupSetActive.Text = "Set as Active"
        '
        'mnuPopupCompile
        '
        Me.mnuPopupCompile.Index = 8
        Me.mnuPopupCompile.Text = "Compile"
        '
        'moImageList
        '
        Me.moImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.moImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.moImageList.ImageStream = CType(resources.GetObject("moImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.moImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'trmStatus
        '
        Me.trmStatus.Enabled = True
        Me.trmStatus.Interval = 2000
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.Text = "-"
        '
        'mnuBuildSettings
        '
        Me.mnuBuildSettings.Index = 2
        Me.mnuBuildSettings.Text = "Settings"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(924, 477)
        Me.Controls.Add(Me.pnlTopFill)
        Me.Controls.Add(Me.SplitterRight)
        Me.Controls.Add(Me.pnlTopRight)
        Me.Controls.Add(Me.SplitterLeft)
        Me.Controls.Add(Me.pnlTopLeft)
        Me.Controls.Add(Me.SplitterBottom)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMainMenu
        Me.Name = "frmMain"
        Me.Text = "OmniPilot"
        Me.pnlBottom.ResumeLayout(False)
        Me.tabControl.ResumeLayout(False)
        Me.tabBuild.ResumeLayout(False)
        Me.tabRuntime.ResumeLayout(False)
        Me.tabActions.ResumeLayout(False)
        Me.pnlTopFill.ResumeLayout(False)
        Me.pnlTopRight.ResumeLayout(False)
        Me.pnlTopLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
