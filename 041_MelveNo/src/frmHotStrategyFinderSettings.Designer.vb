<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHotStrategyFinderSettings
    Inherits DrasaDex.frmBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHotStrategyFinderSettings))
    Me.tabStrategyFinderSettings = New System.Windows.Forms.TabControl
    Me.tpSettings = New System.Windows.Forms.TabPage
    Me.lblSegmentMax = New System.Windows.Forms.Label
    Me.lblctlCmbPC = New System.Windows.Forms.Label
    Me.lblTimeFrame = New System.Windows.Forms.Label
    Me.lblStrategies = New System.Windows.Forms.Label
    Me.txtNumPlot = New System.Windows.Forms.TextBox
    Me.lblAutoPlot = New System.Windows.Forms.Label
    Me.fraRunStrategies = New System.Windows.Forms.GroupBox
    Me.optAllLists = New System.Windows.Forms.RadioButton
    Me.optCurrentList = New System.Windows.Forms.RadioButton
    Me.cmbRankBy = New System.Windows.Forms.ComboBox
    Me.lblRankBy = New System.Windows.Forms.Label
    Me.nudTestBins = New System.Windows.Forms.NumericUpDown
    Me.lblTestSegments = New System.Windows.Forms.Label
    Me.fraTradesToEvaluate = New System.Windows.Forms.GroupBox
    Me.optBothLS = New System.Windows.Forms.RadioButton
    Me.optShorts = New System.Windows.Forms.RadioButton
    Me.optLongs = New System.Windows.Forms.RadioButton
    Me.fraEvaluationPeriod = New System.Windows.Forms.GroupBox
    Me.optBothBTFT = New System.Windows.Forms.RadioButton
    Me.optForwardTest = New System.Windows.Forms.RadioButton
    Me.optBackTest = New System.Windows.Forms.RadioButton
    Me.tpStrategies = New System.Windows.Forms.TabPage
    Me.chkMechanical = New System.Windows.Forms.CheckBox
    Me.tdbStrategies = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Me.fraStrategyOptimization = New System.Windows.Forms.GroupBox
    Me.optBothOptimized = New System.Windows.Forms.RadioButton
    Me.optOptimized = New System.Windows.Forms.RadioButton
    Me.optNonOptimized = New System.Windows.Forms.RadioButton
    Me.fraStrategyExitType = New System.Windows.Forms.GroupBox
    Me.optBothExits = New System.Windows.Forms.RadioButton
    Me.optReversalExits = New System.Windows.Forms.RadioButton
    Me.optMechanicalExits = New System.Windows.Forms.RadioButton
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.cmdOK = New System.Windows.Forms.Button
    Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
    Me.tabStrategyFinderSettings.SuspendLayout()
    Me.tpSettings.SuspendLayout()
    Me.fraRunStrategies.SuspendLayout()
    CType(Me.nudTestBins, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.fraTradesToEvaluate.SuspendLayout()
    Me.fraEvaluationPeriod.SuspendLayout()
    Me.tpStrategies.SuspendLayout()
    CType(Me.tdbStrategies, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.fraStrategyOptimization.SuspendLayout()
    Me.fraStrategyExitType.SuspendLayout()
    Me.SuspendLayout()
    '
    'tabStrategyFinderSettings
    '
    Me.tabStrategyFinderSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.tabStrategyFinderSettings.Controls.Add(Me.tpSettings)
    Me.tabStrategyFinderSettings.Controls.Add(Me.tpStrategies)
    Me.tabStrategyFinderSettings.Location = New System.Drawing.Point(4, 4)
    Me.tabStrategyFinderSettings.Margin = New System.Windows.Forms.Padding(0)
    Me.tabStrategyFinderSettings.Name = "tabStrategyFinderSettings"
    Me.tabStrategyFinderSettings.SelectedIndex = 0
    Me.tabStrategyFinderSettings.Size = New System.Drawing.Size(307, 259)
    Me.tabStrategyFinderSettings.TabIndex = 0
    '
    'tpSettings
    '
    Me.tpSettings.Controls.Add(Me.lblSegmentMax)
    Me.tpSettings.Controls.Add(Me.lblctlCmbPC)
    Me.tpSettings.Controls.Add(Me.lblTimeFrame)
    Me.tpSettings.Controls.Add(Me.lblStrategies)
    Me.tpSettings.Controls.Add(Me.txtNumPlot)
    Me.tpSettings.Controls.Add(Me.lblAutoPlot)
    Me.tpSettings.Controls.Add(Me.fraRunStrategies)
    Me.tpSettings.Controls.Add(Me.cmbRankBy)
    Me.tpSettings.Controls.Add(Me.lblRankBy)
    Me.tpSettings.Controls.Add(Me.nudTestBins)
    Me.tpSettings.Controls.Add(Me.lblTestSegments)
    Me.tpSettings.Controls.Add(Me.fraTradesToEvaluate)
    Me.tpSettings.Controls.Add(Me.fraEvaluationPeriod)
    Me.tpSettings.Location = New System.Drawing.Point(4, 22)
    Me.tpSettings.Name = "tpSettings"
    Me.tpSettings.Padding = New System.Windows.Forms.Padding(3)
    Me.tpSettings.Size = New System.Drawing.Size(299, 233)
    Me.tpSettings.TabIndex = 0
    Me.tpSettings.Text = "Settings"
    Me.tpSettings.UseVisualStyleBackColor = True
    '
    'lblSegmentMax
    '
    Me.lblSegmentMax.AutoSize = True
    Me.lblSegmentMax.Location = New System.Drawing.Point(196, 130)
    Me.lblSegmentMax.Name = "lblSegmentMax"
    Me.lblSegmentMax.Size = New System.Drawing.Size(84, 13)
    Me.lblSegmentMax.TabIndex = 13
    Me.lblSegmentMax.Text = "Maximum of (12)"
    '
    'lblctlCmbPC
    '
    Me.lblctlCmbPC.Location = New System.Drawing.Point(156, 152)
    Me.lblctlCmbPC.Name = "lblctlCmbPC"
    Me.lblctlCmbPC.Size = New System.Drawing.Size(138, 21)
    Me.lblctlCmbPC.TabIndex = 12
    Me.lblctlCmbPC.Text = "ctlCmbPC"
    Me.lblctlCmbPC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.lblctlCmbPC.Visible = False
    '
    'lblTimeFrame
    '
    Me.lblTimeFrame.Location = New System.Drawing.Point(4, 156)
    Me.lblTimeFrame.Name = "lblTimeFrame"
    Me.lblTimeFrame.Size = New System.Drawing.Size(148, 16)
    Me.lblTimeFrame.TabIndex = 11
    Me.lblTimeFrame.Text = "Timeframe:"
    '
    'lblStrategies
    '
    Me.lblStrategies.Location = New System.Drawing.Point(188, 212)
    Me.lblStrategies.Name = "lblStrategies"
    Me.lblStrategies.Size = New System.Drawing.Size(64, 16)
    Me.lblStrategies.TabIndex = 10
    Me.lblStrategies.Text = "Strategies"
    '
    'txtNumPlot
    '
    Me.txtNumPlot.Location = New System.Drawing.Point(156, 208)
    Me.txtNumPlot.MaxLength = 4
    Me.txtNumPlot.Name = "txtNumPlot"
    Me.txtNumPlot.Size = New System.Drawing.Size(32, 20)
    Me.txtNumPlot.TabIndex = 10
    '
    'lblAutoPlot
    '
    Me.lblAutoPlot.Location = New System.Drawing.Point(4, 212)
    Me.lblAutoPlot.Name = "lblAutoPlot"
    Me.lblAutoPlot.Size = New System.Drawing.Size(148, 16)
    Me.lblAutoPlot.TabIndex = 8
    Me.lblAutoPlot.Text = "Automatically Plot Top:"
    '
    'fraRunStrategies
    '
    Me.fraRunStrategies.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraRunStrategies.Controls.Add(Me.optAllLists)
    Me.fraRunStrategies.Controls.Add(Me.optCurrentList)
    Me.fraRunStrategies.Location = New System.Drawing.Point(4, 4)
    Me.fraRunStrategies.Name = "fraRunStrategies"
    Me.fraRunStrategies.Size = New System.Drawing.Size(291, 36)
    Me.fraRunStrategies.TabIndex = 0
    Me.fraRunStrategies.TabStop = False
    Me.fraRunStrategies.Text = "Run Strategies On:"
    '
    'optAllLists
    '
    Me.optAllLists.Location = New System.Drawing.Point(124, 14)
    Me.optAllLists.Name = "optAllLists"
    Me.optAllLists.Size = New System.Drawing.Size(148, 20)
    Me.optAllLists.TabIndex = 7
    Me.optAllLists.TabStop = True
    Me.optAllLists.Text = "All Lists in this Profile"
    Me.optAllLists.UseVisualStyleBackColor = True
    '
    'optCurrentList
    '
    Me.optCurrentList.Location = New System.Drawing.Point(8, 14)
    Me.optCurrentList.Name = "optCurrentList"
    Me.optCurrentList.Size = New System.Drawing.Size(84, 20)
    Me.optCurrentList.TabIndex = 6
    Me.optCurrentList.TabStop = True
    Me.optCurrentList.Text = "Current List"
    Me.optCurrentList.UseVisualStyleBackColor = True
    '
    'cmbRankBy
    '
    Me.cmbRankBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbRankBy.FormattingEnabled = True
    Me.cmbRankBy.Location = New System.Drawing.Point(156, 180)
    Me.cmbRankBy.Name = "cmbRankBy"
    Me.cmbRankBy.Size = New System.Drawing.Size(138, 21)
    Me.cmbRankBy.TabIndex = 9
    '
    'lblRankBy
    '
    Me.lblRankBy.Location = New System.Drawing.Point(4, 184)
    Me.lblRankBy.Name = "lblRankBy"
    Me.lblRankBy.Size = New System.Drawing.Size(148, 16)
    Me.lblRankBy.TabIndex = 5
    Me.lblRankBy.Text = "Rank Strategies By:"
    '
    'nudTestBins
    '
    Me.nudTestBins.Location = New System.Drawing.Point(156, 126)
    Me.nudTestBins.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
    Me.nudTestBins.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudTestBins.Name = "nudTestBins"
    Me.nudTestBins.Size = New System.Drawing.Size(36, 20)
    Me.nudTestBins.TabIndex = 8
    Me.nudTestBins.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'lblTestSegments
    '
    Me.lblTestSegments.Location = New System.Drawing.Point(4, 130)
    Me.lblTestSegments.Name = "lblTestSegments"
    Me.lblTestSegments.Size = New System.Drawing.Size(148, 14)
    Me.lblTestSegments.TabIndex = 3
    Me.lblTestSegments.Text = "Number of Test Segments:"
    '
    'fraTradesToEvaluate
    '
    Me.fraTradesToEvaluate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraTradesToEvaluate.Controls.Add(Me.optBothLS)
    Me.fraTradesToEvaluate.Controls.Add(Me.optShorts)
    Me.fraTradesToEvaluate.Controls.Add(Me.optLongs)
    Me.fraTradesToEvaluate.Location = New System.Drawing.Point(4, 84)
    Me.fraTradesToEvaluate.Name = "fraTradesToEvaluate"
    Me.fraTradesToEvaluate.Size = New System.Drawing.Size(291, 36)
    Me.fraTradesToEvaluate.TabIndex = 2
    Me.fraTradesToEvaluate.TabStop = False
    Me.fraTradesToEvaluate.Text = "Trades to Evaluate:"
    '
    'optBothLS
    '
    Me.optBothLS.Location = New System.Drawing.Point(240, 14)
    Me.optBothLS.Name = "optBothLS"
    Me.optBothLS.Size = New System.Drawing.Size(48, 20)
    Me.optBothLS.TabIndex = 5
    Me.optBothLS.TabStop = True
    Me.optBothLS.Text = "Both"
    Me.optBothLS.UseVisualStyleBackColor = True
    '
    'optShorts
    '
    Me.optShorts.Location = New System.Drawing.Point(124, 14)
    Me.optShorts.Name = "optShorts"
    Me.optShorts.Size = New System.Drawing.Size(60, 20)
    Me.optShorts.TabIndex = 4
    Me.optShorts.TabStop = True
    Me.optShorts.Text = "Shorts"
    Me.optShorts.UseVisualStyleBackColor = True
    '
    'optLongs
    '
    Me.optLongs.Location = New System.Drawing.Point(8, 14)
    Me.optLongs.Name = "optLongs"
    Me.optLongs.Size = New System.Drawing.Size(56, 20)
    Me.optLongs.TabIndex = 3
    Me.optLongs.TabStop = True
    Me.optLongs.Text = "Longs"
    Me.optLongs.UseVisualStyleBackColor = True
    '
    'fraEvaluationPeriod
    '
    Me.fraEvaluationPeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraEvaluationPeriod.Controls.Add(Me.optBothBTFT)
    Me.fraEvaluationPeriod.Controls.Add(Me.optForwardTest)
    Me.fraEvaluationPeriod.Controls.Add(Me.optBackTest)
    Me.fraEvaluationPeriod.Location = New System.Drawing.Point(4, 44)
    Me.fraEvaluationPeriod.Name = "fraEvaluationPeriod"
    Me.fraEvaluationPeriod.Size = New System.Drawing.Size(291, 36)
    Me.fraEvaluationPeriod.TabIndex = 1
    Me.fraEvaluationPeriod.TabStop = False
    Me.fraEvaluationPeriod.Text = "Evaluation Period:"
    '
    'optBothBTFT
    '
    Me.optBothBTFT.Location = New System.Drawing.Point(240, 14)
    Me.optBothBTFT.Name = "optBothBTFT"
    Me.optBothBTFT.Size = New System.Drawing.Size(48, 20)
    Me.optBothBTFT.TabIndex = 2
    Me.optBothBTFT.TabStop = True
    Me.optBothBTFT.Text = "Both"
    Me.optBothBTFT.UseVisualStyleBackColor = True
    '
    'optForwardTest
    '
    Me.optForwardTest.Location = New System.Drawing.Point(124, 14)
    Me.optForwardTest.Name = "optForwardTest"
    Me.optForwardTest.Size = New System.Drawing.Size(92, 20)
    Me.optForwardTest.TabIndex = 1
    Me.optForwardTest.TabStop = True
    Me.optForwardTest.Text = "Forward Test"
    Me.optForwardTest.UseVisualStyleBackColor = True
    '
    'optBackTest
    '
    Me.optBackTest.Location = New System.Drawing.Point(8, 14)
    Me.optBackTest.Name = "optBackTest"
    Me.optBackTest.Size = New System.Drawing.Size(84, 20)
    Me.optBackTest.TabIndex = 0
    Me.optBackTest.TabStop = True
    Me.optBackTest.Text = "Back Test"
    Me.optBackTest.UseVisualStyleBackColor = True
    '
    'tpStrategies
    '
    Me.tpStrategies.Controls.Add(Me.chkMechanical)
    Me.tpStrategies.Controls.Add(Me.tdbStrategies)
    Me.tpStrategies.Controls.Add(Me.fraStrategyOptimization)
    Me.tpStrategies.Controls.Add(Me.fraStrategyExitType)
    Me.tpStrategies.Location = New System.Drawing.Point(4, 22)
    Me.tpStrategies.Name = "tpStrategies"
    Me.tpStrategies.Padding = New System.Windows.Forms.Padding(3)
    Me.tpStrategies.Size = New System.Drawing.Size(299, 233)
    Me.tpStrategies.TabIndex = 1
    Me.tpStrategies.Text = "Strategies"
    Me.tpStrategies.UseVisualStyleBackColor = True
    '
    'chkMechanical
    '
    Me.chkMechanical.AutoSize = True
    Me.chkMechanical.Location = New System.Drawing.Point(8, 84)
    Me.chkMechanical.Name = "chkMechanical"
    Me.chkMechanical.Size = New System.Drawing.Size(81, 17)
    Me.chkMechanical.TabIndex = 18
    Me.chkMechanical.Text = "Mechanical"
    Me.chkMechanical.UseVisualStyleBackColor = True
    '
    'tdbStrategies
    '
    Me.tdbStrategies.AllowArrows = False
    Me.tdbStrategies.AllowColMove = False
    Me.tdbStrategies.AllowFilter = False
    Me.tdbStrategies.AllowRowSelect = False
    Me.tdbStrategies.AllowSort = False
    Me.tdbStrategies.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tdbStrategies.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.tdbStrategies.ExtendRightColumn = True
    Me.tdbStrategies.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
    Me.tdbStrategies.GroupByCaption = "Drag a column header here to group by that column"
    Me.tdbStrategies.Images.Add(CType(resources.GetObject("tdbStrategies.Images"), System.Drawing.Image))
    Me.tdbStrategies.Location = New System.Drawing.Point(4, 104)
    Me.tdbStrategies.Name = "tdbStrategies"
    Me.tdbStrategies.PreviewInfo.Location = New System.Drawing.Point(0, 0)
    Me.tdbStrategies.PreviewInfo.Size = New System.Drawing.Size(0, 0)
    Me.tdbStrategies.PreviewInfo.ZoomFactor = 75
    Me.tdbStrategies.PrintInfo.PageSettings = CType(resources.GetObject("tdbStrategies.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
    Me.tdbStrategies.RecordSelectors = False
    Me.tdbStrategies.Size = New System.Drawing.Size(292, 124)
    Me.tdbStrategies.TabIndex = 17
    Me.tdbStrategies.Text = "C1TrueDBGrid1"
    Me.tdbStrategies.PropBag = resources.GetString("tdbStrategies.PropBag")
    '
    'fraStrategyOptimization
    '
    Me.fraStrategyOptimization.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraStrategyOptimization.Controls.Add(Me.optBothOptimized)
    Me.fraStrategyOptimization.Controls.Add(Me.optOptimized)
    Me.fraStrategyOptimization.Controls.Add(Me.optNonOptimized)
    Me.fraStrategyOptimization.Location = New System.Drawing.Point(4, 44)
    Me.fraStrategyOptimization.Name = "fraStrategyOptimization"
    Me.fraStrategyOptimization.Size = New System.Drawing.Size(291, 36)
    Me.fraStrategyOptimization.TabIndex = 3
    Me.fraStrategyOptimization.TabStop = False
    Me.fraStrategyOptimization.Text = "Strategy Optimization:"
    '
    'optBothOptimized
    '
    Me.optBothOptimized.Location = New System.Drawing.Point(240, 16)
    Me.optBothOptimized.Name = "optBothOptimized"
    Me.optBothOptimized.Size = New System.Drawing.Size(48, 16)
    Me.optBothOptimized.TabIndex = 16
    Me.optBothOptimized.TabStop = True
    Me.optBothOptimized.Text = "Both"
    Me.optBothOptimized.UseVisualStyleBackColor = True
    '
    'optOptimized
    '
    Me.optOptimized.Location = New System.Drawing.Point(4, 16)
    Me.optOptimized.Name = "optOptimized"
    Me.optOptimized.Size = New System.Drawing.Size(116, 16)
    Me.optOptimized.TabIndex = 15
    Me.optOptimized.TabStop = True
    Me.optOptimized.Text = "Optimized"
    Me.optOptimized.UseVisualStyleBackColor = True
    '
    'optNonOptimized
    '
    Me.optNonOptimized.Location = New System.Drawing.Point(124, 16)
    Me.optNonOptimized.Name = "optNonOptimized"
    Me.optNonOptimized.Size = New System.Drawing.Size(108, 16)
    Me.optNonOptimized.TabIndex = 14
    Me.optNonOptimized.TabStop = True
    Me.optNonOptimized.Text = "Non-Optimized"
    Me.optNonOptimized.UseVisualStyleBackColor = True
    '
    'fraStrategyExitType
    '
    Me.fraStrategyExitType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraStrategyExitType.Controls.Add(Me.optBothExits)
    Me.fraStrategyExitType.Controls.Add(Me.optReversalExits)
    Me.fraStrategyExitType.Controls.Add(Me.optMechanicalExits)
    Me.fraStrategyExitType.Location = New System.Drawing.Point(4, 4)
    Me.fraStrategyExitType.Name = "fraStrategyExitType"
    Me.fraStrategyExitType.Size = New System.Drawing.Size(291, 36)
    Me.fraStrategyExitType.TabIndex = 2
    Me.fraStrategyExitType.TabStop = False
    Me.fraStrategyExitType.Text = "Strategy Type:"
    '
    'optBothExits
    '
    Me.optBothExits.Location = New System.Drawing.Point(240, 16)
    Me.optBothExits.Name = "optBothExits"
    Me.optBothExits.Size = New System.Drawing.Size(48, 16)
    Me.optBothExits.TabIndex = 13
    Me.optBothExits.TabStop = True
    Me.optBothExits.Text = "Both"
    Me.optBothExits.UseVisualStyleBackColor = True
    '
    'optReversalExits
    '
    Me.optReversalExits.Location = New System.Drawing.Point(8, 16)
    Me.optReversalExits.Name = "optReversalExits"
    Me.optReversalExits.Size = New System.Drawing.Size(112, 16)
    Me.optReversalExits.TabIndex = 12
    Me.optReversalExits.TabStop = True
    Me.optReversalExits.Text = "Market Reversals"
    Me.optReversalExits.UseVisualStyleBackColor = True
    '
    'optMechanicalExits
    '
    Me.optMechanicalExits.Location = New System.Drawing.Point(124, 16)
    Me.optMechanicalExits.Name = "optMechanicalExits"
    Me.optMechanicalExits.Size = New System.Drawing.Size(108, 16)
    Me.optMechanicalExits.TabIndex = 11
    Me.optMechanicalExits.TabStop = True
    Me.optMechanicalExits.Text = "Standard Exits"
    Me.optMechanicalExits.UseVisualStyleBackColor = True
    '
    'cmdCancel
    '
    Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Location = New System.Drawing.Point(177, 267)
    Me.cmdCancel.Margin = New System.Windows.Forms.Padding(0)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
    Me.cmdCancel.TabIndex = 18
    Me.cmdCancel.Text = "&Cancel"
    '
    'cmdOK
    '
    Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdOK.Location = New System.Drawing.Point(247, 267)
    Me.cmdOK.Margin = New System.Windows.Forms.Padding(0)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.Size = New System.Drawing.Size(64, 24)
    Me.cmdOK.TabIndex = 19
    Me.cmdOK.Text = "&OK"
    '
    'frmHotStrategyFinderSettings
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(314, 294)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.tabStrategyFinderSettings)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.Name = "frmHotStrategyFinderSettings"
    Me.Text = "Strategy Finder Settings"
    Me.tabStrategyFinderSettings.ResumeLayout(False)
    Me.tpSettings.ResumeLayout(False)
    Me.tpSettings.PerformLayout()
    Me.fraRunStrategies.ResumeLayout(False)
    CType(Me.nudTestBins, System.ComponentModel.ISupportInitialize).EndInit()
    Me.fraTradesToEvaluate.ResumeLayout(False)
    Me.fraEvaluationPeriod.ResumeLayout(False)
    Me.tpStrategies.ResumeLayout(False)
    Me.tpStrategies.PerformLayout()
    CType(Me.tdbStrategies, System.ComponentModel.ISupportInitialize).EndInit()
    Me.fraStrategyOptimization.ResumeLayout(False)
    Me.fraStrategyExitType.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents tabStrategyFinderSettings As System.Windows.Forms.TabControl
  Friend WithEvents tpSettings As System.Windows.Forms.TabPage
  Friend WithEvents tpStrategies As System.Windows.Forms.TabPage
  Friend WithEvents cmdCancel As System.Windows.Forms.Button
  Friend WithEvents cmdOK As System.Windows.Forms.Button
  Friend WithEvents fraRunStrategies As System.Windows.Forms.GroupBox
  Friend WithEvents optAllLists As System.Windows.Forms.RadioButton
  Friend WithEvents optCurrentList As System.Windows.Forms.RadioButton
  Friend WithEvents fraTradesToEvaluate As System.Windows.Forms.GroupBox
  Friend WithEvents optBothLS As System.Windows.Forms.RadioButton
  Friend WithEvents optShorts As System.Windows.Forms.RadioButton
  Friend WithEvents optLongs As System.Windows.Forms.RadioButton
  Friend WithEvents fraEvaluationPeriod As System.Windows.Forms.GroupBox
  Friend WithEvents optBothBTFT As System.Windows.Forms.RadioButton
  Friend WithEvents optForwardTest As System.Windows.Forms.RadioButton
  Friend WithEvents optBackTest As System.Windows.Forms.RadioButton
  Friend WithEvents lblRankBy As System.Windows.Forms.Label
  Friend WithEvents nudTestBins As System.Windows.Forms.NumericUpDown
  Friend WithEvents lblTestSegments As System.Windows.Forms.Label
  Friend WithEvents cmbRankBy As System.Windows.Forms.ComboBox
  Friend WithEvents txtNumPlot As System.Windows.Forms.TextBox
  Friend WithEvents lblAutoPlot As System.Windows.Forms.Label
  Friend WithEvents lblStrategies As System.Windows.Forms.Label
  Friend WithEvents fraStrategyExitType As System.Windows.Forms.GroupBox
  Friend WithEvents optBothExits As System.Windows.Forms.RadioButton
  Friend WithEvents optReversalExits As System.Windows.Forms.RadioButton
  Friend WithEvents optMechanicalExits As System.Windows.Forms.RadioButton
  Friend WithEvents fraStrategyOptimization As System.Windows.Forms.GroupBox
  Friend WithEvents optBothOptimized As System.Windows.Forms.RadioButton
  Friend WithEvents optOptimized As System.Windows.Forms.RadioButton
  Friend WithEvents optNonOptimized As System.Windows.Forms.RadioButton
  Friend WithEvents tdbStrategies As C1.Win.C1TrueDBGrid.C1TrueDBGrid
  Friend WithEvents ttMain As System.Windows.Forms.ToolTip
  Friend WithEvents lblTimeFrame As System.Windows.Forms.Label
  Friend WithEvents lblctlCmbPC As System.Windows.Forms.Label
  Friend WithEvents chkMechanical As System.Windows.Forms.CheckBox
  Friend WithEvents lblSegmentMax As System.Windows.Forms.Label
End Class
