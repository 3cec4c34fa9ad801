Partial Class frmStrategyMaker
    Inherits DrasaDex.frmBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStrategyMaker))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdPause = New System.Windows.Forms.Button()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.tdbStatistics = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.tabStrategyMaker = New System.Windows.Forms.TabControl()
        Me.tabSettings = New System.Windows.Forms.TabPage()
        Me.fraStrategy = New System.Windows.Forms.GroupBox()
        Me.fraConfiguration = New System.Windows.Forms.GroupBox()
        Me.chkAutomatic = New System.Windows.Forms.CheckBox()
        Me.lblTimeToCompletion = New System.Windows.Forms.Label()
        Me.lblPermutations = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.lblctlStrategySelector = New System.Windows.Forms.Label()
        Me.lblctlViewFlowChart = New System.Windows.Forms.Label()
        Me.fraTemplate = New System.Windows.Forms.GroupBox()
        Me.lblctlBaseFlowChart = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbStrategy = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbTimeFrame = New System.Windows.Forms.ComboBox()
        Me.tabOutput = New System.Windows.Forms.TabPage()
        Me.cmdConfigureGrid = New System.Windows.Forms.Button()
        Me.cmdCreateStrategy = New System.Windows.Forms.Button()
        Me.tabGraph2D = New System.Windows.Forms.TabPage()
        Me.chkDisplayAvg = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbSize = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.c1cOutput2D = New C1.Win.C1Chart.C1Chart()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbShape = New System.Windows.Forms.ComboBox()
        Me.cmbOutput = New System.Windows.Forms.ComboBox()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.cmbParam1 = New System.Windows.Forms.ComboBox()
        Me.lblParam1 = New System.Windows.Forms.Label()
        Me.tabGraph3D = New System.Windows.Forms.TabPage()
        Me.lbl3dColor2 = New System.Windows.Forms.Label()
        Me.cmd3DColor2 = New System.Windows.Forms.Button()
        Me.lbl3dColor1 = New System.Windows.Forms.Label()
        Me.cmd3DColor1 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbStyle = New System.Windows.Forms.ComboBox()
        Me.cmb3DParam2 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmb3DOutput = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmb3DParam1 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.vscZAxis = New System.Windows.Forms.VScrollBar()
        Me.hscRotate = New System.Windows.Forms.HScrollBar()
        Me.c1cOutput3D = New C1.Win.C1Chart3D.C1Chart3D()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.sbMainStatus = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.cmdEditSettings = New System.Windows.Forms.Button()
        CType(Me.tdbStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabStrategyMaker.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.fraStrategy.SuspendLayout()
        Me.fraConfiguration.SuspendLayout()
        Me.fraTemplate.SuspendLayout()
        Me.tabOutput.SuspendLayout()
        Me.tabGraph2D.SuspendLayout()
        CType(Me.c1cOutput2D, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.tabGraph3D.SuspendLayout()
        CType(Me.c1cOutput3D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdPause
        '
        Me.cmdPause.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPause.Enabled = False
        Me.cmdPause.Location = New System.Drawing.Point(620, 612)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.Size = New System.Drawing.Size(64, 24)
        Me.cmdPause.TabIndex = 8
        Me.cmdPause.Text = "&Pause"
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRun.Location = New System.Drawing.Point(759, 612)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(64, 24)
        Me.cmdRun.TabIndex = 7
        Me.cmdRun.Text = "&Run"
        '
        'tdbStatistics
        '
        Me.tdbStatistics.AllowArrows = False
        Me.tdbStatistics.AllowColSelect = False
        Me.tdbStatistics.AllowRowSelect = False
        Me.tdbStatistics.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbStatistics.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tdbStatistics.ExtendRightColumn = True
        Me.tdbStatistics.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
        Me.tdbStatistics.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbStatistics.Images.Add(CType(resources.GetObject("tdbStatistics.Images"), System.Drawing.Image))
        Me.tdbStatistics.Location = New System.Drawing.Point(0, 3)
        Me.tdbStatistics.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.tdbStatistics.Name = "tdbStatistics"
        Me.tdbStatistics.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbStatistics.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbStatistics.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbStatistics.PrintInfo.PageSettings = CType(resources.GetObject("tdbStatistics.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbStatistics.RecordSelectors = False
        Me.tdbStatistics.Size = New System.Drawing.Size(807, 541)
        Me.tdbStatistics.TabIndex = 1
        Me.tdbStatistics.PropBag = resources.GetString("tdbStatistics.PropBag")
        '
        'tabStrategyMaker
        '
        Me.tabStrategyMaker.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabStrategyMaker.Controls.Add(Me.tabSettings)
        Me.tabStrategyMaker.Controls.Add(Me.tabOutput)
        Me.tabStrategyMaker.Controls.Add(Me.tabGraph2D)
        Me.tabStrategyMaker.Controls.Add(Me.tabGraph3D)
        Me.tabStrategyMaker.Location = New System.Drawing.Point(4, 4)
        Me.tabStrategyMaker.Name = "tabStrategyMaker"
        Me.tabStrategyMaker.SelectedIndex = 0
        Me.tabStrategyMaker.Size = New System.Drawing.Size(819, 602)
        Me.tabStrategyMaker.TabIndex = 22
        Me.tabStrategyMaker.Tag = ""
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.fraStrategy)
        Me.tabSettings.Controls.Add(Me.fraTemplate)
        Me.tabSettings.Location = New System.Drawing.Point(4, 22)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.Size = New System.Drawing.Size(811, 576)
        Me.tabSettings.TabIndex = 1
        Me.tabSettings.Text = "Experiment"
        Me.tabSettings.UseVisualStyleBackColor = True
        '
        'fraStrategy
        '
        Me.fraStrategy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraStrategy.Controls.Add(Me.fraConfiguration)
        Me.fraStrategy.Controls.Add(Me.lblctlStrategySelector)
        Me.fraStrategy.Controls.Add(Me.lblctlViewFlowChart)
        Me.fraStrategy.Location = New System.Drawing.Point(4, 220)
        Me.fraStrategy.Name = "fraStrategy"
        Me.fraStrategy.Size = New System.Drawing.Size(799, 353)
        Me.fraStrategy.TabIndex = 31
        Me.fraStrategy.TabStop = False
        Me.fraStrategy.Text = "Block Selection"
        '
        'fraConfiguration
        '
        Me.fraConfiguration.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraConfiguration.Controls.Add(Me.chkAutomatic)
        Me.fraConfiguration.Controls.Add(Me.lblTimeToCompletion)
        Me.fraConfiguration.Controls.Add(Me.lblPermutations)
        Me.fraConfiguration.Controls.Add(Me.cmdClear)
        Me.fraConfiguration.Location = New System.Drawing.Point(467, 8)
        Me.fraConfiguration.Name = "fraConfiguration"
        Me.fraConfiguration.Size = New System.Drawing.Size(327, 157)
        Me.fraConfiguration.TabIndex = 62
        Me.fraConfiguration.TabStop = False
        Me.fraConfiguration.Text = "Configuration"
        '
        'chkAutomatic
        '
        Me.chkAutomatic.AutoSize = True
        Me.chkAutomatic.Location = New System.Drawing.Point(9, 19)
        Me.chkAutomatic.Name = "chkAutomatic"
        Me.chkAutomatic.Size = New System.Drawing.Size(277, 17)
        Me.chkAutomatic.TabIndex = 47
        Me.chkAutomatic.Text = "Automatically Select Components Matching Template"
        Me.chkAutomatic.UseVisualStyleBackColor = True
        '
        'lblTimeToCompletion
        '
        Me.lblTimeToCompletion.Location = New System.Drawing.Point(9, 69)
        Me.lblTimeToCompletion.Name = "lblTimeToCompletion"
        Me.lblTimeToCompletion.Size = New System.Drawing.Size(312, 21)
        Me.lblTimeToCompletion.TabIndex = 46
        Me.lblTimeToCompletion.Text = "Time to Complete:"
        '
        'lblPermutations
        '
        Me.lblPermutations.Location = New System.Drawing.Point(9, 42)
        Me.lblPermutations.Name = "lblPermutations"
        Me.lblPermutations.Size = New System.Drawing.Size(312, 21)
        Me.lblPermutations.TabIndex = 45
        Me.lblPermutations.Text = "Total Permutations: 0"
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.Location = New System.Drawing.Point(257, 127)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(64, 24)
        Me.cmdClear.TabIndex = 37
        Me.cmdClear.Text = "Reset"
        '
        'lblctlStrategySelector
        '
        Me.lblctlStrategySelector.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlStrategySelector.BackColor = System.Drawing.SystemColors.Control
        Me.lblctlStrategySelector.Location = New System.Drawing.Point(4, 16)
        Me.lblctlStrategySelector.Name = "lblctlStrategySelector"
        Me.lblctlStrategySelector.Size = New System.Drawing.Size(457, 149)
        Me.lblctlStrategySelector.TabIndex = 60
        Me.lblctlStrategySelector.Text = "ctlStrategySelector"
        Me.lblctlStrategySelector.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlStrategySelector.Visible = False
        '
        'lblctlViewFlowChart
        '
        Me.lblctlViewFlowChart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlViewFlowChart.BackColor = System.Drawing.SystemColors.Control
        Me.lblctlViewFlowChart.Location = New System.Drawing.Point(6, 176)
        Me.lblctlViewFlowChart.Name = "lblctlViewFlowChart"
        Me.lblctlViewFlowChart.Size = New System.Drawing.Size(789, 174)
        Me.lblctlViewFlowChart.TabIndex = 61
        Me.lblctlViewFlowChart.Text = "ctlViewFlowChart"
        Me.lblctlViewFlowChart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlViewFlowChart.Visible = False
        '
        'fraTemplate
        '
        Me.fraTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTemplate.Controls.Add(Me.lblctlBaseFlowChart)
        Me.fraTemplate.Controls.Add(Me.Label1)
        Me.fraTemplate.Controls.Add(Me.cmbStrategy)
        Me.fraTemplate.Controls.Add(Me.Label2)
        Me.fraTemplate.Controls.Add(Me.cmbTimeFrame)
        Me.fraTemplate.Location = New System.Drawing.Point(3, 5)
        Me.fraTemplate.Name = "fraTemplate"
        Me.fraTemplate.Size = New System.Drawing.Size(800, 209)
        Me.fraTemplate.TabIndex = 30
        Me.fraTemplate.TabStop = False
        Me.fraTemplate.Text = "Template"
        '
        'lblctlBaseFlowChart
        '
        Me.lblctlBaseFlowChart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlBaseFlowChart.BackColor = System.Drawing.SystemColors.Control
        Me.lblctlBaseFlowChart.Location = New System.Drawing.Point(1, 38)
        Me.lblctlBaseFlowChart.Name = "lblctlBaseFlowChart"
        Me.lblctlBaseFlowChart.Size = New System.Drawing.Size(795, 168)
        Me.lblctlBaseFlowChart.TabIndex = 48
        Me.lblctlBaseFlowChart.Text = "ctlBaseFlowChart"
        Me.lblctlBaseFlowChart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlBaseFlowChart.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 17)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Base Experiment On:"
        '
        'cmbStrategy
        '
        Me.cmbStrategy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrategy.Location = New System.Drawing.Point(139, 15)
        Me.cmbStrategy.Name = "cmbStrategy"
        Me.cmbStrategy.Size = New System.Drawing.Size(183, 21)
        Me.cmbStrategy.TabIndex = 45
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(518, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Timeframe:"
        '
        'cmbTimeFrame
        '
        Me.cmbTimeFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTimeFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTimeFrame.Location = New System.Drawing.Point(583, 15)
        Me.cmbTimeFrame.Name = "cmbTimeFrame"
        Me.cmbTimeFrame.Size = New System.Drawing.Size(206, 21)
        Me.cmbTimeFrame.TabIndex = 30
        '
        'tabOutput
        '
        Me.tabOutput.Controls.Add(Me.cmdConfigureGrid)
        Me.tabOutput.Controls.Add(Me.tdbStatistics)
        Me.tabOutput.Controls.Add(Me.cmdCreateStrategy)
        Me.tabOutput.Location = New System.Drawing.Point(4, 22)
        Me.tabOutput.Name = "tabOutput"
        Me.tabOutput.Size = New System.Drawing.Size(811, 576)
        Me.tabOutput.TabIndex = 2
        Me.tabOutput.Text = "Output"
        Me.tabOutput.UseVisualStyleBackColor = True
        '
        'cmdConfigureGrid
        '
        Me.cmdConfigureGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdConfigureGrid.Location = New System.Drawing.Point(0, 549)
        Me.cmdConfigureGrid.Name = "cmdConfigureGrid"
        Me.cmdConfigureGrid.Size = New System.Drawing.Size(64, 24)
        Me.cmdConfigureGrid.TabIndex = 10
        Me.cmdConfigureGrid.Text = "Configure"
        Me.cmdConfigureGrid.UseVisualStyleBackColor = True
        '
        'cmdCreateStrategy
        '
        Me.cmdCreateStrategy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCreateStrategy.Location = New System.Drawing.Point(716, 549)
        Me.cmdCreateStrategy.Name = "cmdCreateStrategy"
        Me.cmdCreateStrategy.Size = New System.Drawing.Size(92, 24)
        Me.cmdCreateStrategy.TabIndex = 9
        Me.cmdCreateStrategy.Text = "Create Strategy"
        '
        'tabGraph2D
        '
        Me.tabGraph2D.Controls.Add(Me.chkDisplayAvg)
        Me.tabGraph2D.Controls.Add(Me.Label4)
        Me.tabGraph2D.Controls.Add(Me.cmbSize)
        Me.tabGraph2D.Controls.Add(Me.Label3)
        Me.tabGraph2D.Controls.Add(Me.c1cOutput2D)
        Me.tabGraph2D.Controls.Add(Me.cmbShape)
        Me.tabGraph2D.Controls.Add(Me.cmbOutput)
        Me.tabGraph2D.Controls.Add(Me.lblOutput)
        Me.tabGraph2D.Controls.Add(Me.cmbParam1)
        Me.tabGraph2D.Controls.Add(Me.lblParam1)
        Me.tabGraph2D.Location = New System.Drawing.Point(4, 22)
        Me.tabGraph2D.Name = "tabGraph2D"
        Me.tabGraph2D.Size = New System.Drawing.Size(811, 576)
        Me.tabGraph2D.TabIndex = 3
        Me.tabGraph2D.Text = "2D Graph"
        Me.tabGraph2D.UseVisualStyleBackColor = True
        '
        'chkDisplayAvg
        '
        Me.chkDisplayAvg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDisplayAvg.AutoSize = True
        Me.chkDisplayAvg.Location = New System.Drawing.Point(447, 440)
        Me.chkDisplayAvg.Name = "chkDisplayAvg"
        Me.chkDisplayAvg.Size = New System.Drawing.Size(103, 17)
        Me.chkDisplayAvg.TabIndex = 14
        Me.chkDisplayAvg.Text = "Display Average"
        Me.chkDisplayAvg.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(257, 441)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Size:"
        '
        'cmbSize
        '
        Me.cmbSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSize.FormattingEnabled = True
        Me.cmbSize.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.cmbSize.Location = New System.Drawing.Point(293, 438)
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Size = New System.Drawing.Size(84, 21)
        Me.cmbSize.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(75, 441)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Shape:"
        '
        'c1cOutput2D
        '
        Me.c1cOutput2D.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c1cOutput2D.BackColor = System.Drawing.Color.Transparent
        Me.c1cOutput2D.ContextMenuStrip = Me.ContextMenuStrip1
        Me.c1cOutput2D.Location = New System.Drawing.Point(78, 68)
        Me.c1cOutput2D.Name = "c1cOutput2D"
        Me.c1cOutput2D.PropBag = resources.GetString("c1cOutput2D.PropBag")
        Me.c1cOutput2D.Size = New System.Drawing.Size(726, 364)
        Me.c1cOutput2D.TabIndex = 10
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(100, 26)
        '
        'mnuPrint
        '
        Me.mnuPrint.Image = CType(resources.GetObject("mnuPrint.Image"), System.Drawing.Image)
        Me.mnuPrint.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(99, 22)
        Me.mnuPrint.Text = "Print"
        '
        'cmbShape
        '
        Me.cmbShape.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShape.FormattingEnabled = True
        Me.cmbShape.Location = New System.Drawing.Point(122, 438)
        Me.cmbShape.Name = "cmbShape"
        Me.cmbShape.Size = New System.Drawing.Size(84, 21)
        Me.cmbShape.TabIndex = 9
        '
        'cmbOutput
        '
        Me.cmbOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOutput.FormattingEnabled = True
        Me.cmbOutput.Location = New System.Drawing.Point(77, 41)
        Me.cmbOutput.Name = "cmbOutput"
        Me.cmbOutput.Size = New System.Drawing.Size(127, 21)
        Me.cmbOutput.TabIndex = 8
        '
        'lblOutput
        '
        Me.lblOutput.AutoSize = True
        Me.lblOutput.Location = New System.Drawing.Point(4, 44)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(42, 13)
        Me.lblOutput.TabIndex = 7
        Me.lblOutput.Text = "Output:"
        '
        'cmbParam1
        '
        Me.cmbParam1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbParam1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParam1.FormattingEnabled = True
        Me.cmbParam1.Location = New System.Drawing.Point(77, 12)
        Me.cmbParam1.Name = "cmbParam1"
        Me.cmbParam1.Size = New System.Drawing.Size(727, 21)
        Me.cmbParam1.TabIndex = 5
        '
        'lblParam1
        '
        Me.lblParam1.AutoSize = True
        Me.lblParam1.Location = New System.Drawing.Point(3, 15)
        Me.lblParam1.Name = "lblParam1"
        Me.lblParam1.Size = New System.Drawing.Size(67, 13)
        Me.lblParam1.TabIndex = 3
        Me.lblParam1.Text = "Parameter 1:"
        '
        'tabGraph3D
        '
        Me.tabGraph3D.Controls.Add(Me.lbl3dColor2)
        Me.tabGraph3D.Controls.Add(Me.cmd3DColor2)
        Me.tabGraph3D.Controls.Add(Me.lbl3dColor1)
        Me.tabGraph3D.Controls.Add(Me.cmd3DColor1)
        Me.tabGraph3D.Controls.Add(Me.Label9)
        Me.tabGraph3D.Controls.Add(Me.Label8)
        Me.tabGraph3D.Controls.Add(Me.cmbStyle)
        Me.tabGraph3D.Controls.Add(Me.cmb3DParam2)
        Me.tabGraph3D.Controls.Add(Me.Label7)
        Me.tabGraph3D.Controls.Add(Me.cmb3DOutput)
        Me.tabGraph3D.Controls.Add(Me.Label5)
        Me.tabGraph3D.Controls.Add(Me.cmb3DParam1)
        Me.tabGraph3D.Controls.Add(Me.Label6)
        Me.tabGraph3D.Controls.Add(Me.vscZAxis)
        Me.tabGraph3D.Controls.Add(Me.hscRotate)
        Me.tabGraph3D.Controls.Add(Me.c1cOutput3D)
        Me.tabGraph3D.Location = New System.Drawing.Point(4, 22)
        Me.tabGraph3D.Name = "tabGraph3D"
        Me.tabGraph3D.Size = New System.Drawing.Size(811, 576)
        Me.tabGraph3D.TabIndex = 4
        Me.tabGraph3D.Text = "3D Graph"
        Me.tabGraph3D.UseVisualStyleBackColor = True
        '
        'lbl3dColor2
        '
        Me.lbl3dColor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl3dColor2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl3dColor2.Location = New System.Drawing.Point(399, 436)
        Me.lbl3dColor2.Name = "lbl3dColor2"
        Me.lbl3dColor2.Size = New System.Drawing.Size(54, 23)
        Me.lbl3dColor2.TabIndex = 23
        '
        'cmd3DColor2
        '
        Me.cmd3DColor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmd3DColor2.Location = New System.Drawing.Point(459, 436)
        Me.cmd3DColor2.Name = "cmd3DColor2"
        Me.cmd3DColor2.Size = New System.Drawing.Size(24, 23)
        Me.cmd3DColor2.TabIndex = 22
        Me.cmd3DColor2.Text = "..."
        Me.cmd3DColor2.UseVisualStyleBackColor = True
        '
        'lbl3dColor1
        '
        Me.lbl3dColor1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl3dColor1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl3dColor1.Location = New System.Drawing.Point(309, 436)
        Me.lbl3dColor1.Name = "lbl3dColor1"
        Me.lbl3dColor1.Size = New System.Drawing.Size(54, 23)
        Me.lbl3dColor1.TabIndex = 21
        '
        'cmd3DColor1
        '
        Me.cmd3DColor1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmd3DColor1.Location = New System.Drawing.Point(369, 436)
        Me.cmd3DColor1.Name = "cmd3DColor1"
        Me.cmd3DColor1.Size = New System.Drawing.Size(24, 23)
        Me.cmd3DColor1.TabIndex = 20
        Me.cmd3DColor1.Text = "..."
        Me.cmd3DColor1.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(227, 441)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Zone Coloring:"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(74, 441)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Style:"
        '
        'cmbStyle
        '
        Me.cmbStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle.FormattingEnabled = True
        Me.cmbStyle.Location = New System.Drawing.Point(122, 438)
        Me.cmbStyle.Name = "cmbStyle"
        Me.cmbStyle.Size = New System.Drawing.Size(72, 21)
        Me.cmbStyle.TabIndex = 16
        '
        'cmb3DParam2
        '
        Me.cmb3DParam2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb3DParam2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb3DParam2.FormattingEnabled = True
        Me.cmb3DParam2.Location = New System.Drawing.Point(77, 39)
        Me.cmb3DParam2.Name = "cmb3DParam2"
        Me.cmb3DParam2.Size = New System.Drawing.Size(727, 21)
        Me.cmb3DParam2.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Parameter 2:"
        '
        'cmb3DOutput
        '
        Me.cmb3DOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb3DOutput.FormattingEnabled = True
        Me.cmb3DOutput.Location = New System.Drawing.Point(77, 66)
        Me.cmb3DOutput.Name = "cmb3DOutput"
        Me.cmb3DOutput.Size = New System.Drawing.Size(127, 21)
        Me.cmb3DOutput.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 69)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Output:"
        '
        'cmb3DParam1
        '
        Me.cmb3DParam1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb3DParam1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb3DParam1.FormattingEnabled = True
        Me.cmb3DParam1.Location = New System.Drawing.Point(77, 12)
        Me.cmb3DParam1.Name = "cmb3DParam1"
        Me.cmb3DParam1.Size = New System.Drawing.Size(727, 21)
        Me.cmb3DParam1.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Parameter 1:"
        '
        'vscZAxis
        '
        Me.vscZAxis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.vscZAxis.LargeChange = 1
        Me.vscZAxis.Location = New System.Drawing.Point(52, 93)
        Me.vscZAxis.Maximum = 90
        Me.vscZAxis.Minimum = -10
        Me.vscZAxis.Name = "vscZAxis"
        Me.vscZAxis.Size = New System.Drawing.Size(18, 314)
        Me.vscZAxis.TabIndex = 2
        Me.vscZAxis.Value = 25
        '
        'hscRotate
        '
        Me.hscRotate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hscRotate.LargeChange = 1
        Me.hscRotate.Location = New System.Drawing.Point(77, 410)
        Me.hscRotate.Maximum = 360
        Me.hscRotate.Minimum = 1
        Me.hscRotate.Name = "hscRotate"
        Me.hscRotate.Size = New System.Drawing.Size(727, 17)
        Me.hscRotate.TabIndex = 1
        Me.hscRotate.Value = 15
        '
        'c1cOutput3D
        '
        Me.c1cOutput3D.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c1cOutput3D.BackColor = System.Drawing.Color.Transparent
        Me.c1cOutput3D.ContextMenuStrip = Me.ContextMenuStrip1
        Me.c1cOutput3D.Location = New System.Drawing.Point(77, 93)
        Me.c1cOutput3D.Name = "c1cOutput3D"
        Me.c1cOutput3D.PropBag = resources.GetString("c1cOutput3D.PropBag")
        Me.c1cOutput3D.Size = New System.Drawing.Size(727, 314)
        Me.c1cOutput3D.TabIndex = 0
        '
        'cmdStop
        '
        Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStop.Enabled = False
        Me.cmdStop.Location = New System.Drawing.Point(689, 612)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(64, 24)
        Me.cmdStop.TabIndex = 33
        Me.cmdStop.Text = "&Stop"
        '
        'sbMainStatus
        '
        Me.sbMainStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbMainStatus.Location = New System.Drawing.Point(0, 642)
        Me.sbMainStatus.Name = "sbMainStatus"
        Me.sbMainStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.sbMainStatus.ShowPanels = True
        Me.sbMainStatus.Size = New System.Drawing.Size(824, 17)
        Me.sbMainStatus.TabIndex = 56
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 200
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 400
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Width = 2000
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.Location = New System.Drawing.Point(4, 612)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(64, 24)
        Me.cmdLoad.TabIndex = 57
        Me.cmdLoad.Text = "Load"
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.Location = New System.Drawing.Point(74, 612)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(64, 24)
        Me.cmdSaveAs.TabIndex = 58
        Me.cmdSaveAs.Text = "Save As"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'cmdEditSettings
        '
        Me.cmdEditSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditSettings.Location = New System.Drawing.Point(144, 612)
        Me.cmdEditSettings.Name = "cmdEditSettings"
        Me.cmdEditSettings.Size = New System.Drawing.Size(64, 24)
        Me.cmdEditSettings.TabIndex = 21
        Me.cmdEditSettings.Text = "Settings"
        Me.cmdEditSettings.UseVisualStyleBackColor = True
        '
        'frmStrategyMaker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(824, 659)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.cmdEditSettings)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.sbMainStatus)
        Me.Controls.Add(Me.tabStrategyMaker)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdPause)
        Me.Controls.Add(Me.cmdRun)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(620, 480)
        Me.Name = "frmStrategyMaker"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "frmStrategyMaker"
        CType(Me.tdbStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabStrategyMaker.ResumeLayout(False)
        Me.tabSettings.ResumeLayout(False)
        Me.fraStrategy.ResumeLayout(False)
        Me.fraConfiguration.ResumeLayout(False)
        Me.fraConfiguration.PerformLayout()
        Me.fraTemplate.ResumeLayout(False)
        Me.fraTemplate.PerformLayout()
        Me.tabOutput.ResumeLayout(False)
        Me.tabGraph2D.ResumeLayout(False)
        Me.tabGraph2D.PerformLayout()
        CType(Me.c1cOutput2D, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.tabGraph3D.ResumeLayout(False)
        Me.tabGraph3D.PerformLayout()
        CType(Me.c1cOutput3D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
