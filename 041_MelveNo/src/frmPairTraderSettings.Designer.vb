<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPairTraderSettings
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
        Me.components = New System.ComponentModel.Container()
        Me.optCorrAvg = New System.Windows.Forms.RadioButton()
        Me.optCorrMin = New System.Windows.Forms.RadioButton()
        Me.txtCorrPeriod = New System.Windows.Forms.TextBox()
        Me.lblBarsin = New System.Windows.Forms.Label()
        Me.txtSegments = New System.Windows.Forms.TextBox()
        Me.lblSegment = New System.Windows.Forms.Label()
        Me.fraCorrelation = New System.Windows.Forms.GroupBox()
        Me.chkCorrAbsolute = New System.Windows.Forms.CheckBox()
        Me.chkCorrNormalized = New System.Windows.Forms.CheckBox()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.txtLimit = New System.Windows.Forms.TextBox()
        Me.lblLimit = New System.Windows.Forms.Label()
        Me.txtMaxPairs = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblCalculationMethod = New System.Windows.Forms.Label()
        Me.lblOver = New System.Windows.Forms.Label()
        Me.lblCalculateCorrelation = New System.Windows.Forms.Label()
        Me.txtCorrDateFloat = New System.Windows.Forms.TextBox()
        Me.optCorrDateBacktest = New System.Windows.Forms.RadioButton()
        Me.optCorrDateCurrent = New System.Windows.Forms.RadioButton()
        Me.optCorrDateFloat = New System.Windows.Forms.RadioButton()
        Me.fraRatio = New System.Windows.Forms.GroupBox()
        Me.cmbRatioMethod = New System.Windows.Forms.ComboBox()
        Me.lblRatioMethod = New System.Windows.Forms.Label()
        Me.optRatioDynamic = New System.Windows.Forms.RadioButton()
        Me.txtRatioDateFloat = New System.Windows.Forms.TextBox()
        Me.optRatioBacktestEndDate = New System.Windows.Forms.RadioButton()
        Me.optRatioCurrent = New System.Windows.Forms.RadioButton()
        Me.optRatioDateFloat = New System.Windows.Forms.RadioButton()
        Me.lblRatioCalculationmethod = New System.Windows.Forms.Label()
        Me.txtSpreadRatioLookback = New System.Windows.Forms.TextBox()
        Me.lblSpreadRatioLookback = New System.Windows.Forms.Label()
        Me.txtRatioPeriod = New System.Windows.Forms.TextBox()
        Me.lblRatioPeriod = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraCorrelation.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.fraRatio.SuspendLayout()
        Me.SuspendLayout()
        '
        'optCorrAvg
        '
        Me.optCorrAvg.AutoSize = True
        Me.optCorrAvg.Location = New System.Drawing.Point(3, 3)
        Me.optCorrAvg.Name = "optCorrAvg"
        Me.optCorrAvg.Size = New System.Drawing.Size(65, 17)
        Me.optCorrAvg.TabIndex = 11
        Me.optCorrAvg.TabStop = True
        Me.optCorrAvg.Text = "Average"
        Me.optCorrAvg.UseVisualStyleBackColor = True
        '
        'optCorrMin
        '
        Me.optCorrMin.AutoSize = True
        Me.optCorrMin.Location = New System.Drawing.Point(96, 3)
        Me.optCorrMin.Name = "optCorrMin"
        Me.optCorrMin.Size = New System.Drawing.Size(66, 17)
        Me.optCorrMin.TabIndex = 12
        Me.optCorrMin.TabStop = True
        Me.optCorrMin.Text = "Minimum"
        Me.optCorrMin.UseVisualStyleBackColor = True
        '
        'txtCorrPeriod
        '
        Me.txtCorrPeriod.Location = New System.Drawing.Point(147, 116)
        Me.txtCorrPeriod.MaxLength = 4
        Me.txtCorrPeriod.Name = "txtCorrPeriod"
        Me.txtCorrPeriod.Size = New System.Drawing.Size(43, 20)
        Me.txtCorrPeriod.TabIndex = 6
        '
        'lblBarsin
        '
        Me.lblBarsin.AutoSize = True
        Me.lblBarsin.Location = New System.Drawing.Point(197, 119)
        Me.lblBarsin.Name = "lblBarsin"
        Me.lblBarsin.Size = New System.Drawing.Size(38, 13)
        Me.lblBarsin.TabIndex = 7
        Me.lblBarsin.Text = "bars in"
        '
        'txtSegments
        '
        Me.txtSegments.Location = New System.Drawing.Point(241, 116)
        Me.txtSegments.MaxLength = 2
        Me.txtSegments.Name = "txtSegments"
        Me.txtSegments.Size = New System.Drawing.Size(25, 20)
        Me.txtSegments.TabIndex = 8
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Location = New System.Drawing.Point(272, 119)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(99, 13)
        Me.lblSegment.TabIndex = 9
        Me.lblSegment.Text = "historical segments."
        '
        'fraCorrelation
        '
        Me.fraCorrelation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCorrelation.Controls.Add(Me.chkCorrAbsolute)
        Me.fraCorrelation.Controls.Add(Me.chkCorrNormalized)
        Me.fraCorrelation.Controls.Add(Me.lblMax)
        Me.fraCorrelation.Controls.Add(Me.txtLimit)
        Me.fraCorrelation.Controls.Add(Me.lblLimit)
        Me.fraCorrelation.Controls.Add(Me.txtMaxPairs)
        Me.fraCorrelation.Controls.Add(Me.Panel1)
        Me.fraCorrelation.Controls.Add(Me.lblCalculationMethod)
        Me.fraCorrelation.Controls.Add(Me.lblOver)
        Me.fraCorrelation.Controls.Add(Me.lblCalculateCorrelation)
        Me.fraCorrelation.Controls.Add(Me.txtCorrPeriod)
        Me.fraCorrelation.Controls.Add(Me.txtCorrDateFloat)
        Me.fraCorrelation.Controls.Add(Me.lblSegment)
        Me.fraCorrelation.Controls.Add(Me.optCorrDateBacktest)
        Me.fraCorrelation.Controls.Add(Me.optCorrDateCurrent)
        Me.fraCorrelation.Controls.Add(Me.txtSegments)
        Me.fraCorrelation.Controls.Add(Me.optCorrDateFloat)
        Me.fraCorrelation.Controls.Add(Me.lblBarsin)
        Me.fraCorrelation.Location = New System.Drawing.Point(3, 12)
        Me.fraCorrelation.Name = "fraCorrelation"
        Me.fraCorrelation.Size = New System.Drawing.Size(441, 209)
        Me.fraCorrelation.TabIndex = 0
        Me.fraCorrelation.TabStop = False
        Me.fraCorrelation.Text = "Correlation"
        '
        'chkCorrAbsolute
        '
        Me.chkCorrAbsolute.AutoSize = True
        Me.chkCorrAbsolute.Location = New System.Drawing.Point(309, 43)
        Me.chkCorrAbsolute.Name = "chkCorrAbsolute"
        Me.chkCorrAbsolute.Size = New System.Drawing.Size(67, 17)
        Me.chkCorrAbsolute.TabIndex = 20
        Me.chkCorrAbsolute.Text = "Absolute"
        Me.chkCorrAbsolute.UseVisualStyleBackColor = True
        Me.chkCorrAbsolute.Visible = False
        '
        'chkCorrNormalized
        '
        Me.chkCorrNormalized.AutoSize = True
        Me.chkCorrNormalized.Location = New System.Drawing.Point(309, 21)
        Me.chkCorrNormalized.Name = "chkCorrNormalized"
        Me.chkCorrNormalized.Size = New System.Drawing.Size(78, 17)
        Me.chkCorrNormalized.TabIndex = 19
        Me.chkCorrNormalized.Text = "Normalized"
        Me.chkCorrNormalized.UseVisualStyleBackColor = True
        '
        'lblMax
        '
        Me.lblMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(237, 180)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(56, 13)
        Me.lblMax.TabIndex = 17
        Me.lblMax.Text = "Max Pairs:"
        '
        'txtLimit
        '
        Me.txtLimit.Location = New System.Drawing.Point(147, 177)
        Me.txtLimit.MaxLength = 3
        Me.txtLimit.Name = "txtLimit"
        Me.txtLimit.Size = New System.Drawing.Size(45, 20)
        Me.txtLimit.TabIndex = 16
        Me.txtLimit.Text = "10"
        '
        'lblLimit
        '
        Me.lblLimit.AutoSize = True
        Me.lblLimit.Location = New System.Drawing.Point(9, 180)
        Me.lblLimit.Name = "lblLimit"
        Me.lblLimit.Size = New System.Drawing.Size(107, 13)
        Me.lblLimit.TabIndex = 15
        Me.lblLimit.Text = "LIMITS: Correlation >"
        '
        'txtMaxPairs
        '
        Me.txtMaxPairs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMaxPairs.Location = New System.Drawing.Point(302, 177)
        Me.txtMaxPairs.MaxLength = 4
        Me.txtMaxPairs.Name = "txtMaxPairs"
        Me.txtMaxPairs.Size = New System.Drawing.Size(33, 20)
        Me.txtMaxPairs.TabIndex = 18
        Me.txtMaxPairs.Text = "5"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.optCorrAvg)
        Me.Panel1.Controls.Add(Me.optCorrMin)
        Me.Panel1.Location = New System.Drawing.Point(145, 144)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(289, 25)
        Me.Panel1.TabIndex = 13
        '
        'lblCalculationMethod
        '
        Me.lblCalculationMethod.AutoSize = True
        Me.lblCalculationMethod.Location = New System.Drawing.Point(9, 145)
        Me.lblCalculationMethod.Name = "lblCalculationMethod"
        Me.lblCalculationMethod.Size = New System.Drawing.Size(94, 13)
        Me.lblCalculationMethod.TabIndex = 10
        Me.lblCalculationMethod.Text = "Correlation to Use:"
        '
        'lblOver
        '
        Me.lblOver.AutoSize = True
        Me.lblOver.Location = New System.Drawing.Point(9, 119)
        Me.lblOver.Name = "lblOver"
        Me.lblOver.Size = New System.Drawing.Size(127, 13)
        Me.lblOver.TabIndex = 5
        Me.lblOver.Text = "Calculate correlation over"
        '
        'lblCalculateCorrelation
        '
        Me.lblCalculateCorrelation.AutoSize = True
        Me.lblCalculateCorrelation.Location = New System.Drawing.Point(6, 21)
        Me.lblCalculateCorrelation.Name = "lblCalculateCorrelation"
        Me.lblCalculateCorrelation.Size = New System.Drawing.Size(121, 13)
        Me.lblCalculateCorrelation.TabIndex = 0
        Me.lblCalculateCorrelation.Text = "Calculate correlation on:"
        '
        'txtCorrDateFloat
        '
        Me.txtCorrDateFloat.Location = New System.Drawing.Point(147, 59)
        Me.txtCorrDateFloat.Name = "txtCorrDateFloat"
        Me.txtCorrDateFloat.Size = New System.Drawing.Size(119, 20)
        Me.txtCorrDateFloat.TabIndex = 3
        '
        'optCorrDateBacktest
        '
        Me.optCorrDateBacktest.AutoSize = True
        Me.optCorrDateBacktest.Location = New System.Drawing.Point(22, 37)
        Me.optCorrDateBacktest.Name = "optCorrDateBacktest"
        Me.optCorrDateBacktest.Size = New System.Drawing.Size(115, 17)
        Me.optCorrDateBacktest.TabIndex = 1
        Me.optCorrDateBacktest.TabStop = True
        Me.optCorrDateBacktest.Text = "Backtest End Date"
        Me.optCorrDateBacktest.UseVisualStyleBackColor = True
        '
        'optCorrDateCurrent
        '
        Me.optCorrDateCurrent.AutoSize = True
        Me.optCorrDateCurrent.Location = New System.Drawing.Point(22, 83)
        Me.optCorrDateCurrent.Name = "optCorrDateCurrent"
        Me.optCorrDateCurrent.Size = New System.Drawing.Size(55, 17)
        Me.optCorrDateCurrent.TabIndex = 4
        Me.optCorrDateCurrent.TabStop = True
        Me.optCorrDateCurrent.Text = "Today"
        Me.optCorrDateCurrent.UseVisualStyleBackColor = True
        '
        'optCorrDateFloat
        '
        Me.optCorrDateFloat.AutoSize = True
        Me.optCorrDateFloat.Location = New System.Drawing.Point(22, 60)
        Me.optCorrDateFloat.Name = "optCorrDateFloat"
        Me.optCorrDateFloat.Size = New System.Drawing.Size(92, 17)
        Me.optCorrDateFloat.TabIndex = 2
        Me.optCorrDateFloat.TabStop = True
        Me.optCorrDateFloat.Text = "Specific Date:"
        Me.optCorrDateFloat.UseVisualStyleBackColor = True
        '
        'fraRatio
        '
        Me.fraRatio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraRatio.Controls.Add(Me.cmbRatioMethod)
        Me.fraRatio.Controls.Add(Me.lblRatioMethod)
        Me.fraRatio.Controls.Add(Me.optRatioDynamic)
        Me.fraRatio.Controls.Add(Me.txtRatioDateFloat)
        Me.fraRatio.Controls.Add(Me.optRatioBacktestEndDate)
        Me.fraRatio.Controls.Add(Me.optRatioCurrent)
        Me.fraRatio.Controls.Add(Me.optRatioDateFloat)
        Me.fraRatio.Controls.Add(Me.lblRatioCalculationmethod)
        Me.fraRatio.Controls.Add(Me.txtSpreadRatioLookback)
        Me.fraRatio.Controls.Add(Me.lblSpreadRatioLookback)
        Me.fraRatio.Controls.Add(Me.txtRatioPeriod)
        Me.fraRatio.Controls.Add(Me.lblRatioPeriod)
        Me.fraRatio.Location = New System.Drawing.Point(3, 226)
        Me.fraRatio.Name = "fraRatio"
        Me.fraRatio.Size = New System.Drawing.Size(441, 156)
        Me.fraRatio.TabIndex = 1
        Me.fraRatio.TabStop = False
        Me.fraRatio.Text = "Spread"
        '
        'cmbRatioMethod
        '
        Me.cmbRatioMethod.FormattingEnabled = True
        Me.cmbRatioMethod.Location = New System.Drawing.Point(97, 22)
        Me.cmbRatioMethod.Name = "cmbRatioMethod"
        Me.cmbRatioMethod.Size = New System.Drawing.Size(168, 21)
        Me.cmbRatioMethod.TabIndex = 13
        '
        'lblRatioMethod
        '
        Me.lblRatioMethod.AutoSize = True
        Me.lblRatioMethod.Location = New System.Drawing.Point(6, 25)
        Me.lblRatioMethod.Name = "lblRatioMethod"
        Me.lblRatioMethod.Size = New System.Drawing.Size(82, 13)
        Me.lblRatioMethod.TabIndex = 12
        Me.lblRatioMethod.Text = "Calculate using:"
        '
        'optRatioDynamic
        '
        Me.optRatioDynamic.AutoSize = True
        Me.optRatioDynamic.Location = New System.Drawing.Point(21, 134)
        Me.optRatioDynamic.Name = "optRatioDynamic"
        Me.optRatioDynamic.Size = New System.Drawing.Size(66, 17)
        Me.optRatioDynamic.TabIndex = 11
        Me.optRatioDynamic.TabStop = True
        Me.optRatioDynamic.Text = "Dynamic"
        Me.optRatioDynamic.UseVisualStyleBackColor = True
        '
        'txtRatioDateFloat
        '
        Me.txtRatioDateFloat.Location = New System.Drawing.Point(146, 88)
        Me.txtRatioDateFloat.Name = "txtRatioDateFloat"
        Me.txtRatioDateFloat.Size = New System.Drawing.Size(119, 20)
        Me.txtRatioDateFloat.TabIndex = 9
        '
        'optRatioBacktestEndDate
        '
        Me.optRatioBacktestEndDate.AutoSize = True
        Me.optRatioBacktestEndDate.Location = New System.Drawing.Point(21, 65)
        Me.optRatioBacktestEndDate.Name = "optRatioBacktestEndDate"
        Me.optRatioBacktestEndDate.Size = New System.Drawing.Size(115, 17)
        Me.optRatioBacktestEndDate.TabIndex = 7
        Me.optRatioBacktestEndDate.TabStop = True
        Me.optRatioBacktestEndDate.Text = "Backtest End Date"
        Me.optRatioBacktestEndDate.UseVisualStyleBackColor = True
        '
        'optRatioCurrent
        '
        Me.optRatioCurrent.AutoSize = True
        Me.optRatioCurrent.Location = New System.Drawing.Point(21, 111)
        Me.optRatioCurrent.Name = "optRatioCurrent"
        Me.optRatioCurrent.Size = New System.Drawing.Size(55, 17)
        Me.optRatioCurrent.TabIndex = 10
        Me.optRatioCurrent.TabStop = True
        Me.optRatioCurrent.Text = "Today"
        Me.optRatioCurrent.UseVisualStyleBackColor = True
        '
        'optRatioDateFloat
        '
        Me.optRatioDateFloat.AutoSize = True
        Me.optRatioDateFloat.Location = New System.Drawing.Point(21, 88)
        Me.optRatioDateFloat.Name = "optRatioDateFloat"
        Me.optRatioDateFloat.Size = New System.Drawing.Size(92, 17)
        Me.optRatioDateFloat.TabIndex = 8
        Me.optRatioDateFloat.TabStop = True
        Me.optRatioDateFloat.Text = "Specific Date:"
        Me.optRatioDateFloat.UseVisualStyleBackColor = True
        '
        'lblRatioCalculationmethod
        '
        Me.lblRatioCalculationmethod.AutoSize = True
        Me.lblRatioCalculationmethod.Location = New System.Drawing.Point(6, 50)
        Me.lblRatioCalculationmethod.Name = "lblRatioCalculationmethod"
        Me.lblRatioCalculationmethod.Size = New System.Drawing.Size(104, 13)
        Me.lblRatioCalculationmethod.TabIndex = 0
        Me.lblRatioCalculationmethod.Text = "Calculate spread on:"
        '
        'txtSpreadRatioLookback
        '
        Me.txtSpreadRatioLookback.Location = New System.Drawing.Point(289, 131)
        Me.txtSpreadRatioLookback.MaxLength = 3
        Me.txtSpreadRatioLookback.Name = "txtSpreadRatioLookback"
        Me.txtSpreadRatioLookback.Size = New System.Drawing.Size(45, 20)
        Me.txtSpreadRatioLookback.TabIndex = 6
        '
        'lblSpreadRatioLookback
        '
        Me.lblSpreadRatioLookback.AutoSize = True
        Me.lblSpreadRatioLookback.Location = New System.Drawing.Point(146, 134)
        Me.lblSpreadRatioLookback.Name = "lblSpreadRatioLookback"
        Me.lblSpreadRatioLookback.Size = New System.Drawing.Size(135, 13)
        Me.lblSpreadRatioLookback.TabIndex = 5
        Me.lblSpreadRatioLookback.Text = "Dynamic Lookback Period:"
        '
        'txtRatioPeriod
        '
        Me.txtRatioPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRatioPeriod.Location = New System.Drawing.Point(373, 21)
        Me.txtRatioPeriod.MaxLength = 3
        Me.txtRatioPeriod.Name = "txtRatioPeriod"
        Me.txtRatioPeriod.Size = New System.Drawing.Size(45, 20)
        Me.txtRatioPeriod.TabIndex = 3
        '
        'lblRatioPeriod
        '
        Me.lblRatioPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRatioPeriod.AutoSize = True
        Me.lblRatioPeriod.Location = New System.Drawing.Point(286, 25)
        Me.lblRatioPeriod.Name = "lblRatioPeriod"
        Me.lblRatioPeriod.Size = New System.Drawing.Size(70, 13)
        Me.lblRatioPeriod.TabIndex = 2
        Me.lblRatioPeriod.Text = "Beta Periods:"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(383, 389)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(61, 27)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(316, 389)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(61, 27)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmPairTraderSettings
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(449, 421)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraCorrelation)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraRatio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPairTraderSettings"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Pair Trader Settings"
        Me.fraCorrelation.ResumeLayout(False)
        Me.fraCorrelation.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.fraRatio.ResumeLayout(False)
        Me.fraRatio.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents optCorrAvg As System.Windows.Forms.RadioButton
    Friend WithEvents optCorrMin As System.Windows.Forms.RadioButton
    Friend WithEvents txtCorrPeriod As System.Windows.Forms.TextBox
    Friend WithEvents lblBarsin As System.Windows.Forms.Label
    Friend WithEvents txtSegments As System.Windows.Forms.TextBox
    Friend WithEvents lblSegment As System.Windows.Forms.Label
    Friend WithEvents fraRatio As System.Windows.Forms.GroupBox
    Friend WithEvents txtRatioPeriod As System.Windows.Forms.TextBox
    Friend WithEvents lblRatioPeriod As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtSpreadRatioLookback As System.Windows.Forms.TextBox
    Friend WithEvents lblSpreadRatioLookback As System.Windows.Forms.Label
    Friend WithEvents fraCorrelation As System.Windows.Forms.GroupBox
    Friend WithEvents txtCorrDateFloat As System.Windows.Forms.TextBox
    Friend WithEvents optCorrDateBacktest As System.Windows.Forms.RadioButton
    Friend WithEvents optCorrDateCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents optCorrDateFloat As System.Windows.Forms.RadioButton
    Friend WithEvents lblOver As System.Windows.Forms.Label
    Friend WithEvents lblCalculationMethod As System.Windows.Forms.Label
    Friend WithEvents lblCalculateCorrelation As System.Windows.Forms.Label
    Friend WithEvents lblRatioCalculationmethod As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents txtLimit As System.Windows.Forms.TextBox
    Friend WithEvents lblLimit As System.Windows.Forms.Label
    Friend WithEvents txtMaxPairs As System.Windows.Forms.TextBox
    Friend WithEvents optRatioDynamic As System.Windows.Forms.RadioButton
    Friend WithEvents txtRatioDateFloat As System.Windows.Forms.TextBox
    Friend WithEvents optRatioBacktestEndDate As System.Windows.Forms.RadioButton
    Friend WithEvents optRatioCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents optRatioDateFloat As System.Windows.Forms.RadioButton
    Friend WithEvents cmbRatioMethod As System.Windows.Forms.ComboBox
    Friend WithEvents lblRatioMethod As System.Windows.Forms.Label
    Friend WithEvents chkCorrNormalized As System.Windows.Forms.CheckBox
    Friend WithEvents chkCorrAbsolute As System.Windows.Forms.CheckBox
End Class
