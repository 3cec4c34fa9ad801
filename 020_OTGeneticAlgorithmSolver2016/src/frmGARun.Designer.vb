<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGARun
#Region "Windows Form Designer generated code "
	Friend WithEvents fraTrain As System.Windows.Forms.GroupBox
	Friend WithEvents lstDynamicStep As System.Windows.Forms.ComboBox
	Friend WithEvents optDynamic As System.Windows.Forms.RadioButton
	Friend WithEvents optStatic As System.Windows.Forms.RadioButton
	Friend WithEvents txtUniqueness As System.Windows.Forms.TextBox
    Friend WithEvents chkUniqueness As System.Windows.Forms.CheckBox
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lblIterations As System.Windows.Forms.Label
	Public WithEvents lblHiddenNeuronsEL As System.Windows.Forms.Label
	Public WithEvents lblHiddenNeurons As System.Windows.Forms.Label
	Public WithEvents lblMaxSamples As System.Windows.Forms.Label
	Friend WithEvents lblConvSettings As System.Windows.Forms.Label
	Public WithEvents lblInputs As System.Windows.Forms.Label
    Public WithEvents cmdReset As System.Windows.Forms.Button
	Public WithEvents txtLongs As System.Windows.Forms.TextBox
	Public WithEvents txtShorts As System.Windows.Forms.TextBox
	Public WithEvents lblShorts As System.Windows.Forms.Label
	Public WithEvents lblLongs As System.Windows.Forms.Label
	Public WithEvents fraFitnessResults As System.Windows.Forms.GroupBox
	Friend WithEvents fraDataPeriod As System.Windows.Forms.GroupBox
	Friend WithEvents fraGenRules As System.Windows.Forms.GroupBox
	Public WithEvents fraGASettings As System.Windows.Forms.GroupBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents txtMutation As System.Windows.Forms.TextBox
	Public WithEvents txtPopSize As System.Windows.Forms.TextBox
	Public WithEvents txtNumRules As System.Windows.Forms.TextBox
	Friend WithEvents lblDuscretization As System.Windows.Forms.Label
	Public WithEvents lblMutation As System.Windows.Forms.Label
	Public WithEvents lblPopSize As System.Windows.Forms.Label
	Public WithEvents lblNumRules As System.Windows.Forms.Label
	Public WithEvents lblGenes As System.Windows.Forms.Label
	Public WithEvents txtLastDate As System.Windows.Forms.TextBox
	Friend WithEvents lblBarsPriorTo As System.Windows.Forms.Label
	Public WithEvents txtBarsPriorTo As System.Windows.Forms.TextBox
	Friend WithEvents optCustomDate As System.Windows.Forms.RadioButton
	Friend WithEvents optBackTest As System.Windows.Forms.RadioButton
	Friend WithEvents optBoth As System.Windows.Forms.RadioButton
	Friend WithEvents optShorts As System.Windows.Forms.RadioButton
	Friend WithEvents optLongs As System.Windows.Forms.RadioButton
	Public WithEvents cmdStopGA As System.Windows.Forms.Button
	Public WithEvents txtDiscretization As System.Windows.Forms.TextBox
	Public WithEvents txtGenes As System.Windows.Forms.TextBox
    Friend WithEvents chkDontCare As System.Windows.Forms.CheckBox
	Friend WithEvents fraConstraints As System.Windows.Forms.GroupBox
	Friend WithEvents txtHitRate As System.Windows.Forms.TextBox
    Friend WithEvents chkHitRate As System.Windows.Forms.CheckBox
	Friend WithEvents txtHits As System.Windows.Forms.TextBox
	Friend WithEvents lblRewardRisk As System.Windows.Forms.Label
	Friend WithEvents txtAPR As System.Windows.Forms.TextBox
	Friend WithEvents txtProfit As System.Windows.Forms.TextBox
    Friend WithEvents chkHits As System.Windows.Forms.CheckBox
    Friend WithEvents chkRewardRisk As System.Windows.Forms.CheckBox
    Friend WithEvents chkAPR As System.Windows.Forms.CheckBox
    Friend WithEvents chkProfit As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutomatic As System.Windows.Forms.CheckBox
	Friend WithEvents txtRewardRisk As System.Windows.Forms.TextBox
	Friend WithEvents lblctlCurvePlot1 As System.Windows.Forms.Label
	Public WithEvents lblMinProfit As System.Windows.Forms.Label
	Friend WithEvents txtMinProfit As System.Windows.Forms.TextBox
	Public WithEvents txtMinGenes As System.Windows.Forms.TextBox
	Public WithEvents lblMinGenes As System.Windows.Forms.Label
	Friend WithEvents sbMainStatus As System.Windows.Forms.StatusBar
	Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
	Public WithEvents lblNoGenes As System.Windows.Forms.Label
	Public WithEvents txtNoGenes As System.Windows.Forms.TextBox
	Friend WithEvents fraConvergence As System.Windows.Forms.GroupBox
	Friend WithEvents lblStop As System.Windows.Forms.Label
	Friend WithEvents optManual As System.Windows.Forms.RadioButton
	Friend WithEvents optMaxIter As System.Windows.Forms.RadioButton
	Public WithEvents txtIterations As System.Windows.Forms.TextBox
	Friend WithEvents lblIter As System.Windows.Forms.Label
	Friend WithEvents lblIterations2 As System.Windows.Forms.Label
	Friend WithEvents lblReinitialize As System.Windows.Forms.Label
	Friend WithEvents txtReinitialize As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGARun))
		Me.Label2 = New System.Windows.Forms.Label
        Me.lblIterations = New System.Windows.Forms.Label
		Me.lblHiddenNeuronsEL = New System.Windows.Forms.Label
		Me.lblHiddenNeurons = New System.Windows.Forms.Label
		Me.lblMaxSamples = New System.Windows.Forms.Label
		Me.lblConvSettings = New System.Windows.Forms.Label
		Me.lblInputs = New System.Windows.Forms.Label
		Me.cmdStopGA = New System.Windows.Forms.Button
        Me.cmdReset = New System.Windows.Forms.Button
		Me.fraFitnessResults = New System.Windows.Forms.GroupBox
		Me.lblctlCurvePlot1 = New System.Windows.Forms.Label
		Me.txtLongs = New System.Windows.Forms.TextBox
		Me.txtShorts = New System.Windows.Forms.TextBox
		Me.lblShorts = New System.Windows.Forms.Label
		Me.lblLongs = New System.Windows.Forms.Label
		Me.fraDataPeriod = New System.Windows.Forms.GroupBox
		Me.lblBarsPriorTo = New System.Windows.Forms.Label
		Me.txtLastDate = New System.Windows.Forms.TextBox
		Me.txtBarsPriorTo = New System.Windows.Forms.TextBox
		Me.optCustomDate = New System.Windows.Forms.RadioButton
		Me.optBackTest = New System.Windows.Forms.RadioButton
		Me.fraGenRules = New System.Windows.Forms.GroupBox
        Me.optBoth = New System.Windows.Forms.RadioButton
        Me.optShorts = New System.Windows.Forms.RadioButton
        Me.optLongs = New System.Windows.Forms.RadioButton
        Me.fraGASettings = New System.Windows.Forms.GroupBox
        Me.lblNoGenes = New System.Windows.Forms.Label
        Me.txtNoGenes = New System.Windows.Forms.TextBox
        Me.txtMinGenes = New System.Windows.Forms.TextBox
        Me.lblMinGenes = New System.Windows.Forms.Label
        Me.txtDiscretization = New System.Windows.Forms.TextBox
        Me.lblDuscretization = New System.Windows.Forms.Label
        Me.txtMutation = New System.Windows.Forms.TextBox
        Me.txtPopSize = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblMutation = New System.Windows.Forms.Label
        Me.lblPopSize = New System.Windows.Forms.Label
        Me.txtNumRules = New System.Windows.Forms.TextBox
        Me.lblNumRules = New System.Windows.Forms.Label
        Me.chkDontCare = New System.Windows.Forms.CheckBox
        Me.chkAutomatic = New System.Windows.Forms.CheckBox
        Me.txtGenes = New System.Windows.Forms.TextBox
        Me.lblGenes = New System.Windows.Forms.Label
        Me.fraConstraints = New System.Windows.Forms.GroupBox
        Me.lblMinProfit = New System.Windows.Forms.Label
        Me.txtMinProfit = New System.Windows.Forms.TextBox
        Me.txtHitRate = New System.Windows.Forms.TextBox
        Me.chkHitRate = New System.Windows.Forms.CheckBox
        Me.txtHits = New System.Windows.Forms.TextBox
        Me.txtProfit = New System.Windows.Forms.TextBox
        Me.chkHits = New System.Windows.Forms.CheckBox
        Me.chkProfit = New System.Windows.Forms.CheckBox
        Me.chkAPR = New System.Windows.Forms.CheckBox
        Me.txtAPR = New System.Windows.Forms.TextBox
        Me.txtRewardRisk = New System.Windows.Forms.TextBox
        Me.lblRewardRisk = New System.Windows.Forms.Label
        Me.chkRewardRisk = New System.Windows.Forms.CheckBox
        Me.sbMainStatus = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.fraConvergence = New System.Windows.Forms.GroupBox
        Me.lblStop = New System.Windows.Forms.Label
        Me.optManual = New System.Windows.Forms.RadioButton
        Me.optMaxIter = New System.Windows.Forms.RadioButton
        Me.txtIterations = New System.Windows.Forms.TextBox
        Me.lblIter = New System.Windows.Forms.Label
        Me.lblIterations2 = New System.Windows.Forms.Label
        Me.lblReinitialize = New System.Windows.Forms.Label
        Me.txtReinitialize = New System.Windows.Forms.TextBox
        Me.fraTrain = New System.Windows.Forms.GroupBox
        Me.lstDynamicStep = New System.Windows.Forms.ComboBox
        Me.optDynamic = New System.Windows.Forms.RadioButton
        Me.optStatic = New System.Windows.Forms.RadioButton
        Me.txtUniqueness = New System.Windows.Forms.TextBox
        Me.chkUniqueness = New System.Windows.Forms.CheckBox
        Me.fraFitnessResults.SuspendLayout()
        Me.fraDataPeriod.SuspendLayout()
        Me.fraGenRules.SuspendLayout()
        Me.fraGASettings.SuspendLayout()
        Me.fraConstraints.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraConvergence.SuspendLayout()
        Me.fraTrain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 0
        '
        'lblIterations
        '
        Me.lblIterations.Location = New System.Drawing.Point(0, 0)
        Me.lblIterations.Name = "lblIterations"
        Me.lblIterations.Size = New System.Drawing.Size(100, 23)
        Me.lblIterations.TabIndex = 0
        '
        'lblHiddenNeuronsEL
        '
        Me.lblHiddenNeuronsEL.Location = New System.Drawing.Point(0, 0)
        Me.lblHiddenNeuronsEL.Name = "lblHiddenNeuronsEL"
        Me.lblHiddenNeuronsEL.Size = New System.Drawing.Size(100, 23)
        Me.lblHiddenNeuronsEL.TabIndex = 0
        '
        'lblHiddenNeurons
        '
        Me.lblHiddenNeurons.Location = New System.Drawing.Point(0, 0)
        Me.lblHiddenNeurons.Name = "lblHiddenNeurons"
        Me.lblHiddenNeurons.Size = New System.Drawing.Size(100, 23)
        Me.lblHiddenNeurons.TabIndex = 0
        '
        'lblMaxSamples
        '
        Me.lblMaxSamples.Location = New System.Drawing.Point(0, 0)
        Me.lblMaxSamples.Name = "lblMaxSamples"
        Me.lblMaxSamples.Size = New System.Drawing.Size(100, 23)
        Me.lblMaxSamples.TabIndex = 0
        '
        'lblConvSettings
        '
        Me.lblConvSettings.Location = New System.Drawing.Point(0, 0)
        Me.lblConvSettings.Name = "lblConvSettings"
        Me.lblConvSettings.Size = New System.Drawing.Size(100, 23)
        Me.lblConvSettings.TabIndex = 0
        '
        'lblInputs
        '
        Me.lblInputs.BackColor = System.Drawing.SystemColors.Control
        Me.lblInputs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInputs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInputs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInputs.Location = New System.Drawing.Point(296, 24)
        Me.lblInputs.Name = "lblInputs"
        Me.lblInputs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInputs.Size = New System.Drawing.Size(49, 16)
        Me.lblInputs.TabIndex = 16
        Me.lblInputs.Text = "Genes:"
        '
        'cmdStopGA
        '
        Me.cmdStopGA.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStopGA.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStopGA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStopGA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStopGA.Location = New System.Drawing.Point(309, 614)
        Me.cmdStopGA.Name = "cmdStopGA"
        Me.cmdStopGA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStopGA.Size = New System.Drawing.Size(64, 24)
        Me.cmdStopGA.TabIndex = 0
        Me.cmdStopGA.Text = "&Stop"
        Me.cmdStopGA.UseVisualStyleBackColor = False
        '
        'cmdReset
        '
        Me.cmdReset.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReset.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReset.Location = New System.Drawing.Point(381, 614)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReset.Size = New System.Drawing.Size(64, 24)
        Me.cmdReset.TabIndex = 1
        Me.cmdReset.Text = "&Reset"
        Me.cmdReset.UseVisualStyleBackColor = False
        '
        'fraFitnessResults
        '
        Me.fraFitnessResults.BackColor = System.Drawing.SystemColors.Control
        Me.fraFitnessResults.Controls.Add(Me.lblctlCurvePlot1)
        Me.fraFitnessResults.Controls.Add(Me.txtLongs)
        Me.fraFitnessResults.Controls.Add(Me.txtShorts)
        Me.fraFitnessResults.Controls.Add(Me.lblShorts)
        Me.fraFitnessResults.Controls.Add(Me.lblLongs)
        Me.fraFitnessResults.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFitnessResults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFitnessResults.Location = New System.Drawing.Point(4, 376)
        Me.fraFitnessResults.Name = "fraFitnessResults"
        Me.fraFitnessResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFitnessResults.Size = New System.Drawing.Size(448, 232)
        Me.fraFitnessResults.TabIndex = 6
        Me.fraFitnessResults.TabStop = False
        Me.fraFitnessResults.Text = "Fitness Results"
        '
        'lblctlCurvePlot1
        '
        Me.lblctlCurvePlot1.Location = New System.Drawing.Point(7, 16)
        Me.lblctlCurvePlot1.Name = "lblctlCurvePlot1"
        Me.lblctlCurvePlot1.Size = New System.Drawing.Size(436, 212)
        Me.lblctlCurvePlot1.TabIndex = 26
        Me.lblctlCurvePlot1.Text = "ctlCurvePlot1"
        Me.lblctlCurvePlot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlCurvePlot1.Visible = False
        '
        'txtLongs
        '
        Me.txtLongs.AcceptsReturn = True
        Me.txtLongs.BackColor = System.Drawing.SystemColors.Window
        Me.txtLongs.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLongs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLongs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLongs.Location = New System.Drawing.Point(520, 56)
        Me.txtLongs.MaxLength = 0
        Me.txtLongs.Multiline = True
        Me.txtLongs.Name = "txtLongs"
        Me.txtLongs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLongs.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLongs.Size = New System.Drawing.Size(160, 65)
        Me.txtLongs.TabIndex = 9
        '
        'txtShorts
        '
        Me.txtShorts.AcceptsReturn = True
        Me.txtShorts.BackColor = System.Drawing.SystemColors.Window
        Me.txtShorts.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtShorts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShorts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtShorts.Location = New System.Drawing.Point(520, 144)
        Me.txtShorts.MaxLength = 0
        Me.txtShorts.Multiline = True
        Me.txtShorts.Name = "txtShorts"
        Me.txtShorts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtShorts.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtShorts.Size = New System.Drawing.Size(168, 65)
        Me.txtShorts.TabIndex = 10
        '
        'lblShorts
        '
        Me.lblShorts.BackColor = System.Drawing.SystemColors.Control
        Me.lblShorts.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblShorts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShorts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblShorts.Location = New System.Drawing.Point(520, 128)
        Me.lblShorts.Name = "lblShorts"
        Me.lblShorts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblShorts.Size = New System.Drawing.Size(73, 17)
        Me.lblShorts.TabIndex = 24
        Me.lblShorts.Text = "Shorts"
        '
        'lblLongs
        '
        Me.lblLongs.BackColor = System.Drawing.SystemColors.Control
        Me.lblLongs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLongs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLongs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLongs.Location = New System.Drawing.Point(520, 40)
        Me.lblLongs.Name = "lblLongs"
        Me.lblLongs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLongs.Size = New System.Drawing.Size(73, 17)
        Me.lblLongs.TabIndex = 23
        Me.lblLongs.Text = "Longs"
        '
        'fraDataPeriod
        '
        Me.fraDataPeriod.Controls.Add(Me.lblBarsPriorTo)
        Me.fraDataPeriod.Controls.Add(Me.txtLastDate)
        Me.fraDataPeriod.Controls.Add(Me.txtBarsPriorTo)
        Me.fraDataPeriod.Controls.Add(Me.optCustomDate)
        Me.fraDataPeriod.Controls.Add(Me.optBackTest)
        Me.fraDataPeriod.Location = New System.Drawing.Point(3, 102)
        Me.fraDataPeriod.Name = "fraDataPeriod"
        Me.fraDataPeriod.Size = New System.Drawing.Size(249, 60)
        Me.fraDataPeriod.TabIndex = 4
        Me.fraDataPeriod.TabStop = False
        Me.fraDataPeriod.Text = "Data Collection Period"
        '
        'lblBarsPriorTo
        '
        Me.lblBarsPriorTo.Location = New System.Drawing.Point(97, 35)
        Me.lblBarsPriorTo.Name = "lblBarsPriorTo"
        Me.lblBarsPriorTo.Size = New System.Drawing.Size(64, 16)
        Me.lblBarsPriorTo.TabIndex = 3
        Me.lblBarsPriorTo.Text = "bars prior to"
        '
        'txtLastDate
        '
        Me.txtLastDate.AcceptsReturn = True
        Me.txtLastDate.BackColor = System.Drawing.SystemColors.Window
        Me.txtLastDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLastDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLastDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLastDate.Location = New System.Drawing.Point(169, 32)
        Me.txtLastDate.MaxLength = 0
        Me.txtLastDate.Name = "txtLastDate"
        Me.txtLastDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLastDate.Size = New System.Drawing.Size(56, 20)
        Me.txtLastDate.TabIndex = 4
        '
        'txtBarsPriorTo
        '
        Me.txtBarsPriorTo.AcceptsReturn = True
        Me.txtBarsPriorTo.BackColor = System.Drawing.SystemColors.Window
        Me.txtBarsPriorTo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBarsPriorTo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBarsPriorTo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBarsPriorTo.Location = New System.Drawing.Point(41, 32)
        Me.txtBarsPriorTo.MaxLength = 0
        Me.txtBarsPriorTo.Name = "txtBarsPriorTo"
        Me.txtBarsPriorTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBarsPriorTo.Size = New System.Drawing.Size(56, 20)
        Me.txtBarsPriorTo.TabIndex = 2
        '
        'optCustomDate
        '
        Me.optCustomDate.Location = New System.Drawing.Point(13, 31)
        Me.optCustomDate.Name = "optCustomDate"
        Me.optCustomDate.Size = New System.Drawing.Size(16, 24)
        Me.optCustomDate.TabIndex = 1
        '
        'optBackTest
        '
        Me.optBackTest.Location = New System.Drawing.Point(13, 11)
        Me.optBackTest.Name = "optBackTest"
        Me.optBackTest.Size = New System.Drawing.Size(128, 24)
        Me.optBackTest.TabIndex = 0
        Me.optBackTest.Text = "Use backtest period"
        '
        'fraGenRules
        '
        Me.fraGenRules.Controls.Add(Me.optBoth)
        Me.fraGenRules.Controls.Add(Me.optShorts)
        Me.fraGenRules.Controls.Add(Me.optLongs)
        Me.fraGenRules.Location = New System.Drawing.Point(4, 1)
        Me.fraGenRules.Name = "fraGenRules"
        Me.fraGenRules.Size = New System.Drawing.Size(248, 45)
        Me.fraGenRules.TabIndex = 2
        Me.fraGenRules.TabStop = False
        Me.fraGenRules.Text = "Generate Rules for"
        '
        'optBoth
        '
        Me.optBoth.AccessibleName = ""
        Me.optBoth.Location = New System.Drawing.Point(180, 15)
        Me.optBoth.Name = "optBoth"
        Me.optBoth.Size = New System.Drawing.Size(48, 23)
        Me.optBoth.TabIndex = 2
        Me.optBoth.Text = "Both"
        '
        'optShorts
        '
        Me.optShorts.AccessibleName = ""
        Me.optShorts.Location = New System.Drawing.Point(94, 15)
        Me.optShorts.Name = "optShorts"
        Me.optShorts.Size = New System.Drawing.Size(64, 23)
        Me.optShorts.TabIndex = 1
        Me.optShorts.Text = "Shorts"
        '
        'optLongs
        '
        Me.optLongs.AccessibleName = ""
        Me.optLongs.Location = New System.Drawing.Point(13, 12)
        Me.optLongs.Name = "optLongs"
        Me.optLongs.Size = New System.Drawing.Size(64, 28)
        Me.optLongs.TabIndex = 0
        Me.optLongs.Text = "Longs"
        '
        'fraGASettings
        '
        Me.fraGASettings.BackColor = System.Drawing.SystemColors.Control
        Me.fraGASettings.Controls.Add(Me.lblNoGenes)
        Me.fraGASettings.Controls.Add(Me.txtNoGenes)
        Me.fraGASettings.Controls.Add(Me.txtMinGenes)
        Me.fraGASettings.Controls.Add(Me.lblMinGenes)
        Me.fraGASettings.Controls.Add(Me.txtDiscretization)
        Me.fraGASettings.Controls.Add(Me.lblDuscretization)
        Me.fraGASettings.Controls.Add(Me.txtMutation)
        Me.fraGASettings.Controls.Add(Me.txtPopSize)
        Me.fraGASettings.Controls.Add(Me.Label4)
        Me.fraGASettings.Controls.Add(Me.lblMutation)
        Me.fraGASettings.Controls.Add(Me.lblPopSize)
        Me.fraGASettings.Controls.Add(Me.txtNumRules)
        Me.fraGASettings.Controls.Add(Me.lblNumRules)
        Me.fraGASettings.Controls.Add(Me.chkDontCare)
        Me.fraGASettings.Controls.Add(Me.chkAutomatic)
        Me.fraGASettings.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraGASettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraGASettings.Location = New System.Drawing.Point(3, 163)
        Me.fraGASettings.Name = "fraGASettings"
        Me.fraGASettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraGASettings.Size = New System.Drawing.Size(448, 134)
        Me.fraGASettings.TabIndex = 5
        Me.fraGASettings.TabStop = False
        Me.fraGASettings.Text = "Genetic Algorithm Settings"
        '
        'lblNoGenes
        '
        Me.lblNoGenes.BackColor = System.Drawing.SystemColors.Control
        Me.lblNoGenes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNoGenes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoGenes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNoGenes.Location = New System.Drawing.Point(253, 24)
        Me.lblNoGenes.Name = "lblNoGenes"
        Me.lblNoGenes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNoGenes.Size = New System.Drawing.Size(96, 16)
        Me.lblNoGenes.TabIndex = 28
        Me.lblNoGenes.Text = "Number of Genes: "
        '
        'txtNoGenes
        '
        Me.txtNoGenes.AcceptsReturn = True
        Me.txtNoGenes.BackColor = System.Drawing.SystemColors.Window
        Me.txtNoGenes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNoGenes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoGenes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNoGenes.Location = New System.Drawing.Point(383, 16)
        Me.txtNoGenes.MaxLength = 6
        Me.txtNoGenes.Name = "txtNoGenes"
        Me.txtNoGenes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNoGenes.Size = New System.Drawing.Size(56, 20)
        Me.txtNoGenes.TabIndex = 27
        '
        'txtMinGenes
        '
        Me.txtMinGenes.AcceptsReturn = True
        Me.txtMinGenes.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinGenes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinGenes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinGenes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinGenes.Location = New System.Drawing.Point(383, 46)
        Me.txtMinGenes.MaxLength = 6
        Me.txtMinGenes.Name = "txtMinGenes"
        Me.txtMinGenes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinGenes.Size = New System.Drawing.Size(56, 20)
        Me.txtMinGenes.TabIndex = 26
        '
        'lblMinGenes
        '
        Me.lblMinGenes.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinGenes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinGenes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinGenes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinGenes.Location = New System.Drawing.Point(256, 52)
        Me.lblMinGenes.Name = "lblMinGenes"
        Me.lblMinGenes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinGenes.Size = New System.Drawing.Size(96, 16)
        Me.lblMinGenes.TabIndex = 25
        Me.lblMinGenes.Text = "Min Active Genes: "
        '
        'txtDiscretization
        '
        Me.txtDiscretization.AcceptsReturn = True
        Me.txtDiscretization.BackColor = System.Drawing.SystemColors.Window
        Me.txtDiscretization.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDiscretization.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDiscretization.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDiscretization.Location = New System.Drawing.Point(383, 76)
        Me.txtDiscretization.MaxLength = 0
        Me.txtDiscretization.Name = "txtDiscretization"
        Me.txtDiscretization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDiscretization.Size = New System.Drawing.Size(56, 20)
        Me.txtDiscretization.TabIndex = 5
        '
        'lblDuscretization
        '
        Me.lblDuscretization.Location = New System.Drawing.Point(256, 80)
        Me.lblDuscretization.Name = "lblDuscretization"
        Me.lblDuscretization.Size = New System.Drawing.Size(120, 16)
        Me.lblDuscretization.TabIndex = 4
        Me.lblDuscretization.Text = "Discretization intervals:"
        '
        'txtMutation
        '
        Me.txtMutation.AcceptsReturn = True
        Me.txtMutation.BackColor = System.Drawing.SystemColors.Window
        Me.txtMutation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMutation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMutation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMutation.Location = New System.Drawing.Point(383, 105)
        Me.txtMutation.MaxLength = 0
        Me.txtMutation.Name = "txtMutation"
        Me.txtMutation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMutation.Size = New System.Drawing.Size(56, 20)
        Me.txtMutation.TabIndex = 9
        '
        'txtPopSize
        '
        Me.txtPopSize.AcceptsReturn = True
        Me.txtPopSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtPopSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPopSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPopSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPopSize.Location = New System.Drawing.Point(170, 105)
        Me.txtPopSize.MaxLength = 0
        Me.txtPopSize.Name = "txtPopSize"
        Me.txtPopSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPopSize.Size = New System.Drawing.Size(56, 20)
        Me.txtPopSize.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(456, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(81, 17)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Iterations:"
        '
        'lblMutation
        '
        Me.lblMutation.BackColor = System.Drawing.SystemColors.Control
        Me.lblMutation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMutation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMutation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMutation.Location = New System.Drawing.Point(257, 108)
        Me.lblMutation.Name = "lblMutation"
        Me.lblMutation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMutation.Size = New System.Drawing.Size(96, 17)
        Me.lblMutation.TabIndex = 8
        Me.lblMutation.Text = "Mutation Rate:"
        '
        'lblPopSize
        '
        Me.lblPopSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblPopSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPopSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPopSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPopSize.Location = New System.Drawing.Point(16, 109)
        Me.lblPopSize.Name = "lblPopSize"
        Me.lblPopSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPopSize.Size = New System.Drawing.Size(88, 17)
        Me.lblPopSize.TabIndex = 6
        Me.lblPopSize.Text = "Population Size:"
        '
        'txtNumRules
        '
        Me.txtNumRules.AcceptsReturn = True
        Me.txtNumRules.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumRules.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNumRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumRules.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNumRules.Location = New System.Drawing.Point(170, 77)
        Me.txtNumRules.MaxLength = 0
        Me.txtNumRules.Name = "txtNumRules"
        Me.txtNumRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumRules.Size = New System.Drawing.Size(56, 20)
        Me.txtNumRules.TabIndex = 3
        '
        'lblNumRules
        '
        Me.lblNumRules.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumRules.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumRules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumRules.Location = New System.Drawing.Point(16, 79)
        Me.lblNumRules.Name = "lblNumRules"
        Me.lblNumRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumRules.Size = New System.Drawing.Size(96, 17)
        Me.lblNumRules.TabIndex = 2
        Me.lblNumRules.Text = "Number of Rules: "
        '
        'chkDontCare
        '
        Me.chkDontCare.Checked = True
        Me.chkDontCare.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDontCare.Location = New System.Drawing.Point(17, 48)
        Me.chkDontCare.Name = "chkDontCare"
        Me.chkDontCare.Size = New System.Drawing.Size(147, 24)
        Me.chkDontCare.TabIndex = 1
        Me.chkDontCare.Text = "Allow Don't Care Genes"
        '
        'chkAutomatic
        '
        Me.chkAutomatic.Checked = True
        Me.chkAutomatic.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutomatic.Location = New System.Drawing.Point(17, 19)
        Me.chkAutomatic.Name = "chkAutomatic"
        Me.chkAutomatic.Size = New System.Drawing.Size(77, 24)
        Me.chkAutomatic.TabIndex = 0
        Me.chkAutomatic.Text = "Automatic"
        '
        'txtGenes
        '
        Me.txtGenes.AcceptsReturn = True
        Me.txtGenes.BackColor = System.Drawing.SystemColors.Window
        Me.txtGenes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGenes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGenes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGenes.Location = New System.Drawing.Point(686, 270)
        Me.txtGenes.MaxLength = 0
        Me.txtGenes.Name = "txtGenes"
        Me.txtGenes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGenes.Size = New System.Drawing.Size(56, 20)
        Me.txtGenes.TabIndex = 40
        '
        'lblGenes
        '
        Me.lblGenes.BackColor = System.Drawing.SystemColors.Control
        Me.lblGenes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGenes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGenes.Location = New System.Drawing.Point(611, 274)
        Me.lblGenes.Name = "lblGenes"
        Me.lblGenes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGenes.Size = New System.Drawing.Size(49, 16)
        Me.lblGenes.TabIndex = 16
        Me.lblGenes.Text = "Genes:"
        '
        'fraConstraints
        '
        Me.fraConstraints.Controls.Add(Me.txtUniqueness)
        Me.fraConstraints.Controls.Add(Me.chkUniqueness)
        Me.fraConstraints.Controls.Add(Me.lblMinProfit)
        Me.fraConstraints.Controls.Add(Me.txtMinProfit)
        Me.fraConstraints.Controls.Add(Me.txtHitRate)
        Me.fraConstraints.Controls.Add(Me.chkHitRate)
        Me.fraConstraints.Controls.Add(Me.txtHits)
        Me.fraConstraints.Controls.Add(Me.txtProfit)
        Me.fraConstraints.Controls.Add(Me.chkHits)
        Me.fraConstraints.Controls.Add(Me.chkProfit)
        Me.fraConstraints.Controls.Add(Me.chkAPR)
        Me.fraConstraints.Controls.Add(Me.txtAPR)
        Me.fraConstraints.Enabled = False
        Me.fraConstraints.Location = New System.Drawing.Point(255, 0)
        Me.fraConstraints.Name = "fraConstraints"
        Me.fraConstraints.Size = New System.Drawing.Size(196, 162)
        Me.fraConstraints.TabIndex = 3
        Me.fraConstraints.TabStop = False
        Me.fraConstraints.Text = "Minimum Requirements"
        '
        'lblMinProfit
        '
        Me.lblMinProfit.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinProfit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinProfit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinProfit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinProfit.Location = New System.Drawing.Point(20, 68)
        Me.lblMinProfit.Name = "lblMinProfit"
        Me.lblMinProfit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinProfit.Size = New System.Drawing.Size(112, 16)
        Me.lblMinProfit.TabIndex = 12
        Me.lblMinProfit.Text = "Min Profit for Hit Rate"
        '
        'txtMinProfit
        '
        Me.txtMinProfit.Location = New System.Drawing.Point(132, 64)
        Me.txtMinProfit.MaxLength = 6
        Me.txtMinProfit.Name = "txtMinProfit"
        Me.txtMinProfit.Size = New System.Drawing.Size(56, 20)
        Me.txtMinProfit.TabIndex = 11
        Me.txtMinProfit.Tag = ""
        '
        'txtHitRate
        '
        Me.txtHitRate.Enabled = False
        Me.txtHitRate.Location = New System.Drawing.Point(132, 40)
        Me.txtHitRate.MaxLength = 5
        Me.txtHitRate.Name = "txtHitRate"
        Me.txtHitRate.Size = New System.Drawing.Size(56, 20)
        Me.txtHitRate.TabIndex = 3
        '
        'chkHitRate
        '
        Me.chkHitRate.Location = New System.Drawing.Point(8, 40)
        Me.chkHitRate.Name = "chkHitRate"
        Me.chkHitRate.Size = New System.Drawing.Size(112, 16)
        Me.chkHitRate.TabIndex = 2
        Me.chkHitRate.Text = "Hit Rate"
        '
        'txtHits
        '
        Me.txtHits.Location = New System.Drawing.Point(132, 116)
        Me.txtHits.MaxLength = 5
        Me.txtHits.Name = "txtHits"
        Me.txtHits.Size = New System.Drawing.Size(56, 20)
        Me.txtHits.TabIndex = 7
        '
        'txtProfit
        '
        Me.txtProfit.Enabled = False
        Me.txtProfit.Location = New System.Drawing.Point(132, 16)
        Me.txtProfit.MaxLength = 3
        Me.txtProfit.Name = "txtProfit"
        Me.txtProfit.Size = New System.Drawing.Size(56, 20)
        Me.txtProfit.TabIndex = 1
        '
        'chkHits
        '
        Me.chkHits.Location = New System.Drawing.Point(8, 120)
        Me.chkHits.Name = "chkHits"
        Me.chkHits.Size = New System.Drawing.Size(112, 16)
        Me.chkHits.TabIndex = 6
        Me.chkHits.Text = "Hits"
        '
        'chkProfit
        '
        Me.chkProfit.Location = New System.Drawing.Point(8, 16)
        Me.chkProfit.Name = "chkProfit"
        Me.chkProfit.Size = New System.Drawing.Size(116, 16)
        Me.chkProfit.TabIndex = 0
        Me.chkProfit.Text = "Profit per Trade"
        '
        'chkAPR
        '
        Me.chkAPR.Location = New System.Drawing.Point(8, 96)
        Me.chkAPR.Name = "chkAPR"
        Me.chkAPR.Size = New System.Drawing.Size(112, 16)
        Me.chkAPR.TabIndex = 4
        Me.chkAPR.Text = "APR"
        '
        'txtAPR
        '
        Me.txtAPR.Enabled = False
        Me.txtAPR.Location = New System.Drawing.Point(132, 92)
        Me.txtAPR.MaxLength = 10
        Me.txtAPR.Name = "txtAPR"
        Me.txtAPR.Size = New System.Drawing.Size(56, 20)
        Me.txtAPR.TabIndex = 5
        '
        'txtRewardRisk
        '
        Me.txtRewardRisk.Enabled = False
        Me.txtRewardRisk.Location = New System.Drawing.Point(672, 129)
        Me.txtRewardRisk.MaxLength = 5
        Me.txtRewardRisk.Name = "txtRewardRisk"
        Me.txtRewardRisk.Size = New System.Drawing.Size(56, 20)
        Me.txtRewardRisk.TabIndex = 2
        '
        'lblRewardRisk
        '
        Me.lblRewardRisk.Location = New System.Drawing.Point(572, 128)
        Me.lblRewardRisk.Name = "lblRewardRisk"
        Me.lblRewardRisk.Size = New System.Drawing.Size(96, 16)
        Me.lblRewardRisk.TabIndex = 13
        Me.lblRewardRisk.Text = "Reward / Risk"
        '
        'chkRewardRisk
        '
        Me.chkRewardRisk.Location = New System.Drawing.Point(545, 129)
        Me.chkRewardRisk.Name = "chkRewardRisk"
        Me.chkRewardRisk.Size = New System.Drawing.Size(16, 16)
        Me.chkRewardRisk.TabIndex = 62
        Me.chkRewardRisk.Text = "CheckBox3"
        '
        'sbMainStatus
        '
        Me.sbMainStatus.Location = New System.Drawing.Point(0, 641)
        Me.sbMainStatus.Name = "sbMainStatus"
        Me.sbMainStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.sbMainStatus.ShowPanels = True
        Me.sbMainStatus.Size = New System.Drawing.Size(454, 18)
        Me.sbMainStatus.TabIndex = 63
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 300
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 160
        '
        'fraConvergence
        '
        Me.fraConvergence.Controls.Add(Me.lblStop)
        Me.fraConvergence.Controls.Add(Me.optManual)
        Me.fraConvergence.Controls.Add(Me.optMaxIter)
        Me.fraConvergence.Controls.Add(Me.txtIterations)
        Me.fraConvergence.Controls.Add(Me.lblIter)
        Me.fraConvergence.Controls.Add(Me.lblIterations2)
        Me.fraConvergence.Controls.Add(Me.lblReinitialize)
        Me.fraConvergence.Controls.Add(Me.txtReinitialize)
        Me.fraConvergence.Location = New System.Drawing.Point(3, 296)
        Me.fraConvergence.Name = "fraConvergence"
        Me.fraConvergence.Size = New System.Drawing.Size(448, 77)
        Me.fraConvergence.TabIndex = 64
        Me.fraConvergence.TabStop = False
        Me.fraConvergence.Text = "Convergence Settings"
        '
        'lblStop
        '
        Me.lblStop.Location = New System.Drawing.Point(14, 22)
        Me.lblStop.Name = "lblStop"
        Me.lblStop.Size = New System.Drawing.Size(76, 16)
        Me.lblStop.TabIndex = 19
        Me.lblStop.Text = "Stop"
        '
        'optManual
        '
        Me.optManual.Location = New System.Drawing.Point(155, 18)
        Me.optManual.Name = "optManual"
        Me.optManual.Size = New System.Drawing.Size(72, 24)
        Me.optManual.TabIndex = 20
        Me.optManual.Text = "Manually"
        '
        'optMaxIter
        '
        Me.optMaxIter.Location = New System.Drawing.Point(255, 18)
        Me.optMaxIter.Name = "optMaxIter"
        Me.optMaxIter.Size = New System.Drawing.Size(56, 24)
        Me.optMaxIter.TabIndex = 21
        Me.optMaxIter.Text = "After"
        '
        'txtIterations
        '
        Me.txtIterations.AcceptsReturn = True
        Me.txtIterations.BackColor = System.Drawing.SystemColors.Window
        Me.txtIterations.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIterations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIterations.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIterations.Location = New System.Drawing.Point(317, 20)
        Me.txtIterations.MaxLength = 0
        Me.txtIterations.Name = "txtIterations"
        Me.txtIterations.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIterations.Size = New System.Drawing.Size(56, 20)
        Me.txtIterations.TabIndex = 22
        '
        'lblIter
        '
        Me.lblIter.Location = New System.Drawing.Point(383, 22)
        Me.lblIter.Name = "lblIter"
        Me.lblIter.Size = New System.Drawing.Size(52, 16)
        Me.lblIter.TabIndex = 23
        Me.lblIter.Text = "iterations"
        '
        'lblIterations2
        '
        Me.lblIterations2.Location = New System.Drawing.Point(383, 54)
        Me.lblIterations2.Name = "lblIterations2"
        Me.lblIterations2.Size = New System.Drawing.Size(52, 16)
        Me.lblIterations2.TabIndex = 26
        Me.lblIterations2.Text = "iterations"
        '
        'lblReinitialize
        '
        Me.lblReinitialize.Location = New System.Drawing.Point(155, 52)
        Me.lblReinitialize.Name = "lblReinitialize"
        Me.lblReinitialize.Size = New System.Drawing.Size(148, 16)
        Me.lblReinitialize.TabIndex = 24
        Me.lblReinitialize.Text = "Reinitialize population every"
        '
        'txtReinitialize
        '
        Me.txtReinitialize.AcceptsReturn = True
        Me.txtReinitialize.BackColor = System.Drawing.SystemColors.Window
        Me.txtReinitialize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReinitialize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReinitialize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReinitialize.Location = New System.Drawing.Point(317, 50)
        Me.txtReinitialize.Name = "txtReinitialize"
        Me.txtReinitialize.Size = New System.Drawing.Size(56, 20)
        Me.txtReinitialize.TabIndex = 25
        '
        'fraTrain
        '
        Me.fraTrain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTrain.Controls.Add(Me.lstDynamicStep)
        Me.fraTrain.Controls.Add(Me.optDynamic)
        Me.fraTrain.Controls.Add(Me.optStatic)
        Me.fraTrain.Location = New System.Drawing.Point(4, 46)
        Me.fraTrain.Name = "fraTrain"
        Me.fraTrain.Size = New System.Drawing.Size(248, 57)
        Me.fraTrain.TabIndex = 65
        Me.fraTrain.TabStop = False
        Me.fraTrain.Text = "Train GA"
        '
        'lstDynamicStep
        '
        Me.lstDynamicStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstDynamicStep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDynamicStep.Location = New System.Drawing.Point(157, 31)
        Me.lstDynamicStep.Name = "lstDynamicStep"
        Me.lstDynamicStep.Size = New System.Drawing.Size(85, 21)
        Me.lstDynamicStep.TabIndex = 2
        '
        'optDynamic
        '
        Me.optDynamic.Location = New System.Drawing.Point(13, 32)
        Me.optDynamic.Name = "optDynamic"
        Me.optDynamic.Size = New System.Drawing.Size(74, 19)
        Me.optDynamic.TabIndex = 1
        Me.optDynamic.Text = "Dynamic:"
        '
        'optStatic
        '
        Me.optStatic.Location = New System.Drawing.Point(13, 13)
        Me.optStatic.Name = "optStatic"
        Me.optStatic.Size = New System.Drawing.Size(62, 19)
        Me.optStatic.TabIndex = 0
        Me.optStatic.Text = "Static"
        '
        'txtUniqueness
        '
        Me.txtUniqueness.Location = New System.Drawing.Point(132, 138)
        Me.txtUniqueness.MaxLength = 5
        Me.txtUniqueness.Name = "txtUniqueness"
        Me.txtUniqueness.Size = New System.Drawing.Size(56, 20)
        Me.txtUniqueness.TabIndex = 14
        '
        'chkUniqueness
        '
        Me.chkUniqueness.Location = New System.Drawing.Point(8, 142)
        Me.chkUniqueness.Name = "chkUniqueness"
        Me.chkUniqueness.Size = New System.Drawing.Size(112, 16)
        Me.chkUniqueness.TabIndex = 13
        Me.chkUniqueness.Text = "Uniqueness"
        '
        'frmGARun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(454, 659)
        Me.Controls.Add(Me.fraTrain)
        Me.Controls.Add(Me.fraDataPeriod)
        Me.Controls.Add(Me.fraGASettings)
        Me.Controls.Add(Me.sbMainStatus)
        Me.Controls.Add(Me.fraConstraints)
        Me.Controls.Add(Me.fraGenRules)
        Me.Controls.Add(Me.cmdStopGA)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.fraFitnessResults)
        Me.Controls.Add(Me.txtGenes)
        Me.Controls.Add(Me.txtRewardRisk)
        Me.Controls.Add(Me.lblGenes)
        Me.Controls.Add(Me.lblRewardRisk)
        Me.Controls.Add(Me.chkRewardRisk)
        Me.Controls.Add(Me.fraConvergence)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGARun"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Run Genetic Algorithm"
        Me.fraFitnessResults.ResumeLayout(False)
        Me.fraFitnessResults.PerformLayout()
        Me.fraDataPeriod.ResumeLayout(False)
        Me.fraDataPeriod.PerformLayout()
        Me.fraGenRules.ResumeLayout(False)
        Me.fraGASettings.ResumeLayout(False)
        Me.fraGASettings.PerformLayout()
        Me.fraConstraints.ResumeLayout(False)
        Me.fraConstraints.PerformLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraConvergence.ResumeLayout(False)
        Me.fraConvergence.PerformLayout()
        Me.fraTrain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region
End Class
