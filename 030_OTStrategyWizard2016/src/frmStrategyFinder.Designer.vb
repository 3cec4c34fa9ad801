Partial Class frmStrategyFinder
    Inherits DrasaDex.frmBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStrategyFinder))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdPause = New System.Windows.Forms.Button
        Me.cmdRun = New System.Windows.Forms.Button
        Me.tdbStatistics = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.tabStrategyFinder = New System.Windows.Forms.TabControl
        Me.tabSettings = New System.Windows.Forms.TabPage
        Me.lblctlOutputSettings = New System.Windows.Forms.Label
        Me.lblctlOutputStats = New System.Windows.Forms.Label
        Me.lblctlSearchMethod = New System.Windows.Forms.Label
        Me.fraExperiment = New System.Windows.Forms.GroupBox
        Me.lblTimeframe = New System.Windows.Forms.Label
        Me.cmdOptimizeTimeframes = New System.Windows.Forms.Button
        Me.optOptimizeTimeframe = New System.Windows.Forms.RadioButton
        Me.optTimeframe = New System.Windows.Forms.RadioButton
        Me.cmdEditParam = New System.Windows.Forms.Button
        Me.cmbTimeFrame = New System.Windows.Forms.ComboBox
        Me.cmdDeleteParam = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdAddParam = New System.Windows.Forms.Button
        Me.lstExperiment = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbStrategy = New System.Windows.Forms.ComboBox
        Me.tabOutput = New System.Windows.Forms.TabPage
        Me.cmdConfigureGrid = New System.Windows.Forms.Button
        Me.cmdCreateStrategy = New System.Windows.Forms.Button
        Me.tabGraph2D = New System.Windows.Forms.TabPage
        Me.chkDisplayAvg = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbSize = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.c1cOutput2D = New C1.Win.C1Chart.C1Chart
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.cmbShape = New System.Windows.Forms.ComboBox
        Me.cmbOutput = New System.Windows.Forms.ComboBox
        Me.lblOutput = New System.Windows.Forms.Label
        Me.cmbParam1 = New System.Windows.Forms.ComboBox
        Me.lblParam1 = New System.Windows.Forms.Label
        Me.tabGraph3D = New System.Windows.Forms.TabPage
        Me.lbl3dColor2 = New System.Windows.Forms.Label
        Me.cmd3DColor2 = New System.Windows.Forms.Button
        Me.lbl3dColor1 = New System.Windows.Forms.Label
        Me.cmd3DColor1 = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbStyle = New System.Windows.Forms.ComboBox
        Me.cmb3DParam2 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmb3DOutput = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmb3DParam1 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.vscZAxis = New System.Windows.Forms.VScrollBar
        Me.hscRotate = New System.Windows.Forms.HScrollBar
        Me.c1cOutput3D = New C1.Win.C1Chart3D.C1Chart3D
        Me.cmdStop = New System.Windows.Forms.Button
        Me.sbMainStatus = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.cmdLoad = New System.Windows.Forms.Button
        Me.cmdSaveAs = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        CType(Me.tdbStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabStrategyFinder.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.fraExperiment.SuspendLayout()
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
        Me.cmdPause.Location = New System.Drawing.Point(553, 503)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.Size = New System.Drawing.Size(64, 24)
        Me.cmdPause.TabIndex = 8
        Me.cmdPause.Text = "&Pause"
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRun.Location = New System.Drawing.Point(692, 503)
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
        Me.tdbStatistics.PreviewInfo.ZoomFactor = 75
        Me.tdbStatistics.PrintInfo.PageSettings = CType(resources.GetObject("tdbStatistics.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbStatistics.RecordSelectors = False
        Me.tdbStatistics.Size = New System.Drawing.Size(737, 434)
        Me.tdbStatistics.TabIndex = 1
        Me.tdbStatistics.PropBag = resources.GetString("tdbStatistics.PropBag")
        '
        'tabStrategyFinder
        '
        Me.tabStrategyFinder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabStrategyFinder.Controls.Add(Me.tabSettings)
        Me.tabStrategyFinder.Controls.Add(Me.tabOutput)
        Me.tabStrategyFinder.Controls.Add(Me.tabGraph2D)
        Me.tabStrategyFinder.Controls.Add(Me.tabGraph3D)
        Me.tabStrategyFinder.Location = New System.Drawing.Point(4, 4)
        Me.tabStrategyFinder.Name = "tabStrategyFinder"
        Me.tabStrategyFinder.SelectedIndex = 0
        Me.tabStrategyFinder.Size = New System.Drawing.Size(752, 493)
        Me.tabStrategyFinder.TabIndex = 22
        Me.tabStrategyFinder.Tag = ""
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.lblctlOutputSettings)
        Me.tabSettings.Controls.Add(Me.lblctlOutputStats)
        Me.tabSettings.Controls.Add(Me.lblctlSearchMethod)
        Me.tabSettings.Controls.Add(Me.fraExperiment)
        Me.tabSettings.Location = New System.Drawing.Point(4, 22)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.Size = New System.Drawing.Size(744, 467)
        Me.tabSettings.TabIndex = 1
        Me.tabSettings.Text = "Settings"
        Me.tabSettings.UseVisualStyleBackColor = True
        '
        'lblctlOutputSettings
        '
        Me.lblctlOutputSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlOutputSettings.Location = New System.Drawing.Point(0, 416)
        Me.lblctlOutputSettings.Name = "lblctlOutputSettings"
        Me.lblctlOutputSettings.Size = New System.Drawing.Size(741, 51)
        Me.lblctlOutputSettings.TabIndex = 55
        Me.lblctlOutputSettings.Text = "ctlOutputSettings"
        Me.lblctlOutputSettings.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlOutputSettings.Visible = False
        '
        'lblctlOutputStats
        '
        Me.lblctlOutputStats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlOutputStats.Location = New System.Drawing.Point(400, 338)
        Me.lblctlOutputStats.Name = "lblctlOutputStats"
        Me.lblctlOutputStats.Size = New System.Drawing.Size(344, 75)
        Me.lblctlOutputStats.TabIndex = 54
        Me.lblctlOutputStats.Text = "ctlOutputStats"
        Me.lblctlOutputStats.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlOutputStats.Visible = False
        '
        'lblctlSearchMethod
        '
        Me.lblctlSearchMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblctlSearchMethod.Location = New System.Drawing.Point(0, 338)
        Me.lblctlSearchMethod.Name = "lblctlSearchMethod"
        Me.lblctlSearchMethod.Size = New System.Drawing.Size(394, 75)
        Me.lblctlSearchMethod.TabIndex = 53
        Me.lblctlSearchMethod.Text = "ctlSearchMethod"
        Me.lblctlSearchMethod.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlSearchMethod.Visible = False
        '
        'fraExperiment
        '
        Me.fraExperiment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraExperiment.Controls.Add(Me.lblTimeframe)
        Me.fraExperiment.Controls.Add(Me.cmdOptimizeTimeframes)
        Me.fraExperiment.Controls.Add(Me.optOptimizeTimeframe)
        Me.fraExperiment.Controls.Add(Me.optTimeframe)
        Me.fraExperiment.Controls.Add(Me.cmdEditParam)
        Me.fraExperiment.Controls.Add(Me.cmbTimeFrame)
        Me.fraExperiment.Controls.Add(Me.cmdDeleteParam)
        Me.fraExperiment.Controls.Add(Me.cmdClear)
        Me.fraExperiment.Controls.Add(Me.cmdAddParam)
        Me.fraExperiment.Controls.Add(Me.lstExperiment)
        Me.fraExperiment.Controls.Add(Me.Label1)
        Me.fraExperiment.Controls.Add(Me.cmbStrategy)
        Me.fraExperiment.Location = New System.Drawing.Point(3, 5)
        Me.fraExperiment.Name = "fraExperiment"
        Me.fraExperiment.Size = New System.Drawing.Size(738, 330)
        Me.fraExperiment.TabIndex = 30
        Me.fraExperiment.TabStop = False
        Me.fraExperiment.Text = "Experiment"
        '
        'lblTimeframe
        '
        Me.lblTimeframe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTimeframe.AutoSize = True
        Me.lblTimeframe.Location = New System.Drawing.Point(340, 23)
        Me.lblTimeframe.Name = "lblTimeframe"
        Me.lblTimeframe.Size = New System.Drawing.Size(59, 13)
        Me.lblTimeframe.TabIndex = 44
        Me.lblTimeframe.Text = "Timeframe:"
        '
        'cmdOptimizeTimeframes
        '
        Me.cmdOptimizeTimeframes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOptimizeTimeframes.Location = New System.Drawing.Point(425, 17)
        Me.cmdOptimizeTimeframes.Name = "cmdOptimizeTimeframes"
        Me.cmdOptimizeTimeframes.Size = New System.Drawing.Size(64, 24)
        Me.cmdOptimizeTimeframes.TabIndex = 43
        Me.cmdOptimizeTimeframes.Text = "Multiple"
        '
        'optOptimizeTimeframe
        '
        Me.optOptimizeTimeframe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optOptimizeTimeframe.AutoSize = True
        Me.optOptimizeTimeframe.Location = New System.Drawing.Point(405, 23)
        Me.optOptimizeTimeframe.Name = "optOptimizeTimeframe"
        Me.optOptimizeTimeframe.Size = New System.Drawing.Size(14, 13)
        Me.optOptimizeTimeframe.TabIndex = 41
        '
        'optTimeframe
        '
        Me.optTimeframe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optTimeframe.AutoSize = True
        Me.optTimeframe.Checked = True
        Me.optTimeframe.Location = New System.Drawing.Point(500, 23)
        Me.optTimeframe.Name = "optTimeframe"
        Me.optTimeframe.Size = New System.Drawing.Size(14, 13)
        Me.optTimeframe.TabIndex = 42
        Me.optTimeframe.TabStop = True
        '
        'cmdEditParam
        '
        Me.cmdEditParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditParam.Location = New System.Drawing.Point(598, 299)
        Me.cmdEditParam.Name = "cmdEditParam"
        Me.cmdEditParam.Size = New System.Drawing.Size(64, 24)
        Me.cmdEditParam.TabIndex = 40
        Me.cmdEditParam.Text = "Edit"
        '
        'cmbTimeFrame
        '
        Me.cmbTimeFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTimeFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTimeFrame.Location = New System.Drawing.Point(520, 19)
        Me.cmbTimeFrame.Name = "cmbTimeFrame"
        Me.cmbTimeFrame.Size = New System.Drawing.Size(212, 21)
        Me.cmbTimeFrame.TabIndex = 30
        '
        'cmdDeleteParam
        '
        Me.cmdDeleteParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteParam.Location = New System.Drawing.Point(528, 299)
        Me.cmdDeleteParam.Name = "cmdDeleteParam"
        Me.cmdDeleteParam.Size = New System.Drawing.Size(64, 24)
        Me.cmdDeleteParam.TabIndex = 38
        Me.cmdDeleteParam.Text = "Delete"
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.Location = New System.Drawing.Point(6, 299)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(64, 24)
        Me.cmdClear.TabIndex = 37
        Me.cmdClear.Text = "Clear"
        '
        'cmdAddParam
        '
        Me.cmdAddParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddParam.Location = New System.Drawing.Point(668, 299)
        Me.cmdAddParam.Name = "cmdAddParam"
        Me.cmdAddParam.Size = New System.Drawing.Size(64, 24)
        Me.cmdAddParam.TabIndex = 36
        Me.cmdAddParam.Text = "Add"
        '
        'lstExperiment
        '
        Me.lstExperiment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstExperiment.IntegralHeight = False
        Me.lstExperiment.Location = New System.Drawing.Point(6, 46)
        Me.lstExperiment.Name = "lstExperiment"
        Me.lstExperiment.ScrollAlwaysVisible = True
        Me.lstExperiment.Size = New System.Drawing.Size(726, 247)
        Me.lstExperiment.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 16)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Strategy:"
        '
        'cmbStrategy
        '
        Me.cmbStrategy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrategy.Location = New System.Drawing.Point(89, 20)
        Me.cmbStrategy.Name = "cmbStrategy"
        Me.cmbStrategy.Size = New System.Drawing.Size(183, 21)
        Me.cmbStrategy.TabIndex = 35
        '
        'tabOutput
        '
        Me.tabOutput.Controls.Add(Me.cmdConfigureGrid)
        Me.tabOutput.Controls.Add(Me.tdbStatistics)
        Me.tabOutput.Controls.Add(Me.cmdCreateStrategy)
        Me.tabOutput.Location = New System.Drawing.Point(4, 22)
        Me.tabOutput.Name = "tabOutput"
        Me.tabOutput.Size = New System.Drawing.Size(744, 467)
        Me.tabOutput.TabIndex = 2
        Me.tabOutput.Text = "Output"
        Me.tabOutput.UseVisualStyleBackColor = True
        '
        'cmdConfigureGrid
        '
        Me.cmdConfigureGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdConfigureGrid.Location = New System.Drawing.Point(0, 441)
        Me.cmdConfigureGrid.Name = "cmdConfigureGrid"
        Me.cmdConfigureGrid.Size = New System.Drawing.Size(64, 24)
        Me.cmdConfigureGrid.TabIndex = 10
        Me.cmdConfigureGrid.Text = "Configure"
        Me.cmdConfigureGrid.UseVisualStyleBackColor = True
        '
        'cmdCreateStrategy
        '
        Me.cmdCreateStrategy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCreateStrategy.Location = New System.Drawing.Point(641, 440)
        Me.cmdCreateStrategy.Name = "cmdCreateStrategy"
        Me.cmdCreateStrategy.Size = New System.Drawing.Size(96, 24)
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
        Me.tabGraph2D.Size = New System.Drawing.Size(744, 467)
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
        Me.c1cOutput2D.Size = New System.Drawing.Size(659, 364)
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
        Me.cmbParam1.Size = New System.Drawing.Size(660, 21)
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
        Me.tabGraph3D.Size = New System.Drawing.Size(744, 467)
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
        Me.cmb3DParam2.Size = New System.Drawing.Size(664, 21)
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
        Me.cmb3DParam1.Size = New System.Drawing.Size(664, 21)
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
        Me.hscRotate.Size = New System.Drawing.Size(739, 17)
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
        Me.c1cOutput3D.Size = New System.Drawing.Size(664, 314)
        Me.c1cOutput3D.TabIndex = 0
        '
        'cmdStop
        '
        Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStop.Enabled = False
        Me.cmdStop.Location = New System.Drawing.Point(622, 503)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(64, 24)
        Me.cmdStop.TabIndex = 33
        Me.cmdStop.Text = "&Stop"
        '
        'sbMainStatus
        '
        Me.sbMainStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbMainStatus.Location = New System.Drawing.Point(0, 528)
        Me.sbMainStatus.Name = "sbMainStatus"
        Me.sbMainStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.sbMainStatus.ShowPanels = True
        Me.sbMainStatus.Size = New System.Drawing.Size(762, 22)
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
        Me.cmdLoad.Location = New System.Drawing.Point(4, 503)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(64, 24)
        Me.cmdLoad.TabIndex = 57
        Me.cmdLoad.Text = "Load"
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.Location = New System.Drawing.Point(74, 503)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(64, 24)
        Me.cmdSaveAs.TabIndex = 58
        Me.cmdSaveAs.Text = "Save As"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmStrategyFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(762, 550)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.sbMainStatus)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.tabStrategyFinder)
        Me.Controls.Add(Me.cmdPause)
        Me.Controls.Add(Me.cmdRun)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(770, 380)
        Me.Name = "frmStrategyFinder"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "frmStrategyFinder"
        CType(Me.tdbStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabStrategyFinder.ResumeLayout(False)
        Me.tabSettings.ResumeLayout(False)
        Me.fraExperiment.ResumeLayout(False)
        Me.fraExperiment.PerformLayout()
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
