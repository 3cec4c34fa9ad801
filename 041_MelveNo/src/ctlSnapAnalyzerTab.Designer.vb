<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSnapAnalyzerTab
    Inherits DrasaDex.ctlVB6UserControlBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSnapAnalyzerTab))
        Me.fraStrengthAnalysis = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblStrong = New System.Windows.Forms.Label()
        Me.lblWeak = New System.Windows.Forms.Label()
        Me.lblNeutral = New System.Windows.Forms.Label()
        Me.c1cTradability = New C1.Win.C1Chart.C1Chart()
        Me.lblTradability = New System.Windows.Forms.Label()
        Me.lblMarketStrength = New System.Windows.Forms.Label()
        Me.lblLongTermStrength = New System.Windows.Forms.Label()
        Me.lblBullish1 = New System.Windows.Forms.Label()
        Me.lblGroupStrength = New System.Windows.Forms.Label()
        Me.lblNeutral1 = New System.Windows.Forms.Label()
        Me.lblBearish1 = New System.Windows.Forms.Label()
        Me.c1cStrengthAnalysis = New C1.Win.C1Chart.C1Chart()
        Me.fraSnapPerformance = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblAdvExcursionPercent = New System.Windows.Forms.Label()
        Me.lblProfTrades = New System.Windows.Forms.Label()
        Me.lblAdverseExcursionDollar = New System.Windows.Forms.Label()
        Me.lblNumTrades = New System.Windows.Forms.Label()
        Me.lblAvgProfitPercent = New System.Windows.Forms.Label()
        Me.lblPercentProf = New System.Windows.Forms.Label()
        Me.lblAvgProfitDollar = New System.Windows.Forms.Label()
        Me.lblCompAPR = New System.Windows.Forms.Label()
        Me.fraSnapPotential = New System.Windows.Forms.GroupBox()
        Me.lblBearish = New System.Windows.Forms.Label()
        Me.picMeter = New System.Windows.Forms.PictureBox()
        Me.picBlank = New System.Windows.Forms.PictureBox()
        Me.picUpArrow = New System.Windows.Forms.PictureBox()
        Me.picDownArrow = New System.Windows.Forms.PictureBox()
        Me.lblBullish = New System.Windows.Forms.Label()
        Me.c1cSnapPotential = New C1.Win.C1Chart.C1Chart()
        Me.fraSummary = New System.Windows.Forms.GroupBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblSummary = New System.Windows.Forms.Label()
        Me.lblNotSupported = New System.Windows.Forms.Label()
        Me.fraStrengthAnalysis.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.c1cTradability, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1cStrengthAnalysis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSnapPerformance.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.fraSnapPotential.SuspendLayout()
        CType(Me.picMeter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBlank, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUpArrow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDownArrow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1cSnapPotential, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSummary.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraStrengthAnalysis
        '
        Me.fraStrengthAnalysis.Controls.Add(Me.lblNotSupported)
        Me.fraStrengthAnalysis.Controls.Add(Me.Panel2)
        Me.fraStrengthAnalysis.Controls.Add(Me.lblTradability)
        Me.fraStrengthAnalysis.Controls.Add(Me.lblMarketStrength)
        Me.fraStrengthAnalysis.Controls.Add(Me.lblLongTermStrength)
        Me.fraStrengthAnalysis.Controls.Add(Me.lblBullish1)
        Me.fraStrengthAnalysis.Controls.Add(Me.lblGroupStrength)
        Me.fraStrengthAnalysis.Controls.Add(Me.lblNeutral1)
        Me.fraStrengthAnalysis.Controls.Add(Me.lblBearish1)
        Me.fraStrengthAnalysis.Controls.Add(Me.c1cStrengthAnalysis)
        Me.fraStrengthAnalysis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraStrengthAnalysis.Location = New System.Drawing.Point(3, 2)
        Me.fraStrengthAnalysis.Name = "fraStrengthAnalysis"
        Me.fraStrengthAnalysis.Size = New System.Drawing.Size(346, 243)
        Me.fraStrengthAnalysis.TabIndex = 0
        Me.fraStrengthAnalysis.TabStop = False
        Me.fraStrengthAnalysis.Text = "Strength Analysis"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblStrong)
        Me.Panel2.Controls.Add(Me.lblWeak)
        Me.Panel2.Controls.Add(Me.lblNeutral)
        Me.Panel2.Controls.Add(Me.c1cTradability)
        Me.Panel2.Location = New System.Drawing.Point(100, 152)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(243, 87)
        Me.Panel2.TabIndex = 19
        '
        'lblStrong
        '
        Me.lblStrong.AutoSize = True
        Me.lblStrong.BackColor = System.Drawing.Color.White
        Me.lblStrong.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStrong.Location = New System.Drawing.Point(188, 10)
        Me.lblStrong.Name = "lblStrong"
        Me.lblStrong.Size = New System.Drawing.Size(44, 13)
        Me.lblStrong.TabIndex = 20
        Me.lblStrong.Text = "Strong"
        '
        'lblWeak
        '
        Me.lblWeak.AutoSize = True
        Me.lblWeak.BackColor = System.Drawing.Color.White
        Me.lblWeak.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeak.Location = New System.Drawing.Point(12, 10)
        Me.lblWeak.Name = "lblWeak"
        Me.lblWeak.Size = New System.Drawing.Size(37, 13)
        Me.lblWeak.TabIndex = 18
        Me.lblWeak.Text = "Weak"
        '
        'lblNeutral
        '
        Me.lblNeutral.AutoSize = True
        Me.lblNeutral.BackColor = System.Drawing.Color.White
        Me.lblNeutral.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNeutral.Location = New System.Drawing.Point(103, 10)
        Me.lblNeutral.Name = "lblNeutral"
        Me.lblNeutral.Size = New System.Drawing.Size(47, 13)
        Me.lblNeutral.TabIndex = 19
        Me.lblNeutral.Text = "Neutral"
        '
        'c1cTradability
        '
        Me.c1cTradability.BackColor = System.Drawing.Color.Transparent
        Me.c1cTradability.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.c1cTradability.Location = New System.Drawing.Point(3, 3)
        Me.c1cTradability.Name = "c1cTradability"
        Me.c1cTradability.PropBag = resources.GetString("c1cTradability.PropBag")
        Me.c1cTradability.Size = New System.Drawing.Size(240, 83)
        Me.c1cTradability.TabIndex = 18
        '
        'lblTradability
        '
        Me.lblTradability.AutoSize = True
        Me.lblTradability.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTradability.Location = New System.Drawing.Point(43, 182)
        Me.lblTradability.Name = "lblTradability"
        Me.lblTradability.Size = New System.Drawing.Size(55, 13)
        Me.lblTradability.TabIndex = 15
        Me.lblTradability.Text = "Tradability"
        '
        'lblMarketStrength
        '
        Me.lblMarketStrength.AutoSize = True
        Me.lblMarketStrength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarketStrength.Location = New System.Drawing.Point(17, 105)
        Me.lblMarketStrength.Name = "lblMarketStrength"
        Me.lblMarketStrength.Size = New System.Drawing.Size(83, 13)
        Me.lblMarketStrength.TabIndex = 14
        Me.lblMarketStrength.Text = "Market Strength"
        '
        'lblLongTermStrength
        '
        Me.lblLongTermStrength.AutoSize = True
        Me.lblLongTermStrength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLongTermStrength.Location = New System.Drawing.Point(2, 33)
        Me.lblLongTermStrength.Name = "lblLongTermStrength"
        Me.lblLongTermStrength.Size = New System.Drawing.Size(101, 13)
        Me.lblLongTermStrength.TabIndex = 12
        Me.lblLongTermStrength.Text = "Long Term Strength"
        '
        'lblBullish1
        '
        Me.lblBullish1.AutoSize = True
        Me.lblBullish1.BackColor = System.Drawing.Color.White
        Me.lblBullish1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBullish1.Location = New System.Drawing.Point(291, 13)
        Me.lblBullish1.Name = "lblBullish1"
        Me.lblBullish1.Size = New System.Drawing.Size(44, 13)
        Me.lblBullish1.TabIndex = 23
        Me.lblBullish1.Text = "Bullish"
        '
        'lblGroupStrength
        '
        Me.lblGroupStrength.AutoSize = True
        Me.lblGroupStrength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupStrength.Location = New System.Drawing.Point(24, 69)
        Me.lblGroupStrength.Name = "lblGroupStrength"
        Me.lblGroupStrength.Size = New System.Drawing.Size(79, 13)
        Me.lblGroupStrength.TabIndex = 13
        Me.lblGroupStrength.Text = "Group Strength"
        '
        'lblNeutral1
        '
        Me.lblNeutral1.AutoSize = True
        Me.lblNeutral1.BackColor = System.Drawing.Color.White
        Me.lblNeutral1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNeutral1.Location = New System.Drawing.Point(203, 13)
        Me.lblNeutral1.Name = "lblNeutral1"
        Me.lblNeutral1.Size = New System.Drawing.Size(47, 13)
        Me.lblNeutral1.TabIndex = 22
        Me.lblNeutral1.Text = "Neutral"
        '
        'lblBearish1
        '
        Me.lblBearish1.AutoSize = True
        Me.lblBearish1.BackColor = System.Drawing.Color.White
        Me.lblBearish1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBearish1.Location = New System.Drawing.Point(115, 13)
        Me.lblBearish1.Name = "lblBearish1"
        Me.lblBearish1.Size = New System.Drawing.Size(49, 13)
        Me.lblBearish1.TabIndex = 21
        Me.lblBearish1.Text = "Bearish"
        '
        'c1cStrengthAnalysis
        '
        Me.c1cStrengthAnalysis.BackColor = System.Drawing.Color.Transparent
        Me.c1cStrengthAnalysis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.c1cStrengthAnalysis.Location = New System.Drawing.Point(100, 1)
        Me.c1cStrengthAnalysis.Name = "c1cStrengthAnalysis"
        Me.c1cStrengthAnalysis.PropBag = resources.GetString("c1cStrengthAnalysis.PropBag")
        Me.c1cStrengthAnalysis.Size = New System.Drawing.Size(246, 158)
        Me.c1cStrengthAnalysis.TabIndex = 11
        '
        'fraSnapPerformance
        '
        Me.fraSnapPerformance.Controls.Add(Me.Panel1)
        Me.fraSnapPerformance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSnapPerformance.Location = New System.Drawing.Point(3, 251)
        Me.fraSnapPerformance.Name = "fraSnapPerformance"
        Me.fraSnapPerformance.Size = New System.Drawing.Size(346, 112)
        Me.fraSnapPerformance.TabIndex = 1
        Me.fraSnapPerformance.TabStop = False
        Me.fraSnapPerformance.Text = "Prior Snap Performance"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblAdvExcursionPercent)
        Me.Panel1.Controls.Add(Me.lblProfTrades)
        Me.Panel1.Controls.Add(Me.lblAdverseExcursionDollar)
        Me.Panel1.Controls.Add(Me.lblNumTrades)
        Me.Panel1.Controls.Add(Me.lblAvgProfitPercent)
        Me.Panel1.Controls.Add(Me.lblPercentProf)
        Me.Panel1.Controls.Add(Me.lblAvgProfitDollar)
        Me.Panel1.Controls.Add(Me.lblCompAPR)
        Me.Panel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(6, 18)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(331, 88)
        Me.Panel1.TabIndex = 17
        '
        'lblAdvExcursionPercent
        '
        Me.lblAdvExcursionPercent.AutoSize = True
        Me.lblAdvExcursionPercent.Location = New System.Drawing.Point(163, 70)
        Me.lblAdvExcursionPercent.Name = "lblAdvExcursionPercent"
        Me.lblAdvExcursionPercent.Size = New System.Drawing.Size(115, 13)
        Me.lblAdvExcursionPercent.TabIndex = 7
        Me.lblAdvExcursionPercent.Text = "Adverse Excursion (%):"
        '
        'lblProfTrades
        '
        Me.lblProfTrades.AutoSize = True
        Me.lblProfTrades.Location = New System.Drawing.Point(3, 28)
        Me.lblProfTrades.Name = "lblProfTrades"
        Me.lblProfTrades.Size = New System.Drawing.Size(97, 13)
        Me.lblProfTrades.TabIndex = 1
        Me.lblProfTrades.Text = "Profitable Samples:"
        '
        'lblAdverseExcursionDollar
        '
        Me.lblAdverseExcursionDollar.AutoSize = True
        Me.lblAdverseExcursionDollar.Location = New System.Drawing.Point(163, 49)
        Me.lblAdverseExcursionDollar.Name = "lblAdverseExcursionDollar"
        Me.lblAdverseExcursionDollar.Size = New System.Drawing.Size(113, 13)
        Me.lblAdverseExcursionDollar.TabIndex = 6
        Me.lblAdverseExcursionDollar.Text = "Adverse Excursion ($):"
        '
        'lblNumTrades
        '
        Me.lblNumTrades.AutoSize = True
        Me.lblNumTrades.Location = New System.Drawing.Point(3, 7)
        Me.lblNumTrades.Name = "lblNumTrades"
        Me.lblNumTrades.Size = New System.Drawing.Size(102, 13)
        Me.lblNumTrades.TabIndex = 0
        Me.lblNumTrades.Text = "Number of Samples:"
        '
        'lblAvgProfitPercent
        '
        Me.lblAvgProfitPercent.AutoSize = True
        Me.lblAvgProfitPercent.Location = New System.Drawing.Point(163, 28)
        Me.lblAvgProfitPercent.Name = "lblAvgProfitPercent"
        Me.lblAvgProfitPercent.Size = New System.Drawing.Size(73, 13)
        Me.lblAvgProfitPercent.TabIndex = 5
        Me.lblAvgProfitPercent.Text = "Avg Profit (%):"
        '
        'lblPercentProf
        '
        Me.lblPercentProf.AutoSize = True
        Me.lblPercentProf.Location = New System.Drawing.Point(3, 49)
        Me.lblPercentProf.Name = "lblPercentProf"
        Me.lblPercentProf.Size = New System.Drawing.Size(94, 13)
        Me.lblPercentProf.TabIndex = 2
        Me.lblPercentProf.Text = "Percent Profitable:"
        '
        'lblAvgProfitDollar
        '
        Me.lblAvgProfitDollar.AutoSize = True
        Me.lblAvgProfitDollar.Location = New System.Drawing.Point(163, 7)
        Me.lblAvgProfitDollar.Name = "lblAvgProfitDollar"
        Me.lblAvgProfitDollar.Size = New System.Drawing.Size(71, 13)
        Me.lblAvgProfitDollar.TabIndex = 4
        Me.lblAvgProfitDollar.Text = "Avg Profit ($):"
        '
        'lblCompAPR
        '
        Me.lblCompAPR.AutoSize = True
        Me.lblCompAPR.Location = New System.Drawing.Point(3, 70)
        Me.lblCompAPR.Name = "lblCompAPR"
        Me.lblCompAPR.Size = New System.Drawing.Size(84, 13)
        Me.lblCompAPR.TabIndex = 3
        Me.lblCompAPR.Text = "Composite APR:"
        '
        'fraSnapPotential
        '
        Me.fraSnapPotential.Controls.Add(Me.lblBearish)
        Me.fraSnapPotential.Controls.Add(Me.picMeter)
        Me.fraSnapPotential.Controls.Add(Me.picBlank)
        Me.fraSnapPotential.Controls.Add(Me.picUpArrow)
        Me.fraSnapPotential.Controls.Add(Me.picDownArrow)
        Me.fraSnapPotential.Controls.Add(Me.lblBullish)
        Me.fraSnapPotential.Controls.Add(Me.c1cSnapPotential)
        Me.fraSnapPotential.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSnapPotential.Location = New System.Drawing.Point(355, 2)
        Me.fraSnapPotential.Name = "fraSnapPotential"
        Me.fraSnapPotential.Size = New System.Drawing.Size(229, 242)
        Me.fraSnapPotential.TabIndex = 2
        Me.fraSnapPotential.TabStop = False
        Me.fraSnapPotential.Text = "Snap Potential"
        '
        'lblBearish
        '
        Me.lblBearish.AutoSize = True
        Me.lblBearish.BackColor = System.Drawing.Color.Transparent
        Me.lblBearish.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBearish.Location = New System.Drawing.Point(21, 13)
        Me.lblBearish.Name = "lblBearish"
        Me.lblBearish.Size = New System.Drawing.Size(49, 13)
        Me.lblBearish.TabIndex = 13
        Me.lblBearish.Text = "Bearish"
        '
        'picMeter
        '
        Me.picMeter.BackColor = System.Drawing.Color.White
        Me.picMeter.Location = New System.Drawing.Point(27, 47)
        Me.picMeter.Name = "picMeter"
        Me.picMeter.Size = New System.Drawing.Size(26, 166)
        Me.picMeter.TabIndex = 18
        Me.picMeter.TabStop = False
        '
        'picBlank
        '
        Me.picBlank.BackColor = System.Drawing.Color.White
        Me.picBlank.Location = New System.Drawing.Point(33, 33)
        Me.picBlank.Name = "picBlank"
        Me.picBlank.Size = New System.Drawing.Size(20, 190)
        Me.picBlank.TabIndex = 19
        Me.picBlank.TabStop = False
        '
        'picUpArrow
        '
        Me.picUpArrow.BackColor = System.Drawing.Color.White
        Me.picUpArrow.Location = New System.Drawing.Point(131, 130)
        Me.picUpArrow.Name = "picUpArrow"
        Me.picUpArrow.Size = New System.Drawing.Size(41, 83)
        Me.picUpArrow.TabIndex = 17
        Me.picUpArrow.TabStop = False
        '
        'picDownArrow
        '
        Me.picDownArrow.BackColor = System.Drawing.Color.White
        Me.picDownArrow.Location = New System.Drawing.Point(131, 47)
        Me.picDownArrow.Name = "picDownArrow"
        Me.picDownArrow.Size = New System.Drawing.Size(41, 82)
        Me.picDownArrow.TabIndex = 3
        Me.picDownArrow.TabStop = False
        '
        'lblBullish
        '
        Me.lblBullish.AutoSize = True
        Me.lblBullish.BackColor = System.Drawing.Color.Transparent
        Me.lblBullish.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBullish.Location = New System.Drawing.Point(21, 226)
        Me.lblBullish.Name = "lblBullish"
        Me.lblBullish.Size = New System.Drawing.Size(44, 13)
        Me.lblBullish.TabIndex = 14
        Me.lblBullish.Text = "Bullish"
        '
        'c1cSnapPotential
        '
        Me.c1cSnapPotential.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c1cSnapPotential.BackColor = System.Drawing.Color.Transparent
        Me.c1cSnapPotential.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.c1cSnapPotential.Location = New System.Drawing.Point(0, 18)
        Me.c1cSnapPotential.Name = "c1cSnapPotential"
        Me.c1cSnapPotential.PropBag = resources.GetString("c1cSnapPotential.PropBag")
        Me.c1cSnapPotential.Size = New System.Drawing.Size(229, 217)
        Me.c1cSnapPotential.TabIndex = 12
        '
        'fraSummary
        '
        Me.fraSummary.Controls.Add(Me.lblDescription)
        Me.fraSummary.Controls.Add(Me.lblSummary)
        Me.fraSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSummary.Location = New System.Drawing.Point(355, 251)
        Me.fraSummary.Name = "fraSummary"
        Me.fraSummary.Size = New System.Drawing.Size(229, 112)
        Me.fraSummary.TabIndex = 17
        Me.fraSummary.TabStop = False
        Me.fraSummary.Text = "Summary"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(12, 46)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(0, 13)
        Me.lblDescription.TabIndex = 2
        '
        'lblSummary
        '
        Me.lblSummary.AutoSize = True
        Me.lblSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSummary.Location = New System.Drawing.Point(9, 18)
        Me.lblSummary.Name = "lblSummary"
        Me.lblSummary.Size = New System.Drawing.Size(72, 18)
        Me.lblSummary.TabIndex = 1
        Me.lblSummary.Text = "Summary"
        '
        'lblNotSupported
        '
        Me.lblNotSupported.AutoSize = True
        Me.lblNotSupported.BackColor = System.Drawing.Color.White
        Me.lblNotSupported.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotSupported.Location = New System.Drawing.Point(115, 135)
        Me.lblNotSupported.Name = "lblNotSupported"
        Me.lblNotSupported.Size = New System.Drawing.Size(0, 9)
        Me.lblNotSupported.TabIndex = 8
        '
        'ctlSnapAnalyzerTab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fraStrengthAnalysis)
        Me.Controls.Add(Me.fraSummary)
        Me.Controls.Add(Me.fraSnapPotential)
        Me.Controls.Add(Me.fraSnapPerformance)
        Me.Name = "ctlSnapAnalyzerTab"
        Me.Size = New System.Drawing.Size(589, 368)
        Me.fraStrengthAnalysis.ResumeLayout(False)
        Me.fraStrengthAnalysis.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.c1cTradability, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1cStrengthAnalysis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSnapPerformance.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.fraSnapPotential.ResumeLayout(False)
        Me.fraSnapPotential.PerformLayout()
        CType(Me.picMeter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBlank, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUpArrow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDownArrow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1cSnapPotential, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSummary.ResumeLayout(False)
        Me.fraSummary.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraStrengthAnalysis As System.Windows.Forms.GroupBox
    Friend WithEvents fraSnapPerformance As System.Windows.Forms.GroupBox
    Friend WithEvents fraSnapPotential As System.Windows.Forms.GroupBox
    Friend WithEvents lblAdvExcursionPercent As System.Windows.Forms.Label
    Friend WithEvents lblAdverseExcursionDollar As System.Windows.Forms.Label
    Friend WithEvents lblAvgProfitPercent As System.Windows.Forms.Label
    Friend WithEvents lblAvgProfitDollar As System.Windows.Forms.Label
    Friend WithEvents lblCompAPR As System.Windows.Forms.Label
    Friend WithEvents lblPercentProf As System.Windows.Forms.Label
    Friend WithEvents lblProfTrades As System.Windows.Forms.Label
    Friend WithEvents lblNumTrades As System.Windows.Forms.Label
    Friend WithEvents c1cStrengthAnalysis As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblLongTermStrength As System.Windows.Forms.Label
    Friend WithEvents lblTradability As System.Windows.Forms.Label
    Friend WithEvents lblMarketStrength As System.Windows.Forms.Label
    Friend WithEvents lblGroupStrength As System.Windows.Forms.Label
    Friend WithEvents c1cSnapPotential As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblBullish As System.Windows.Forms.Label
    Friend WithEvents lblBearish As System.Windows.Forms.Label
    Friend WithEvents picDownArrow As System.Windows.Forms.PictureBox
    Friend WithEvents picUpArrow As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents fraSummary As System.Windows.Forms.GroupBox
    Friend WithEvents lblSummary As System.Windows.Forms.Label
    Friend WithEvents picMeter As System.Windows.Forms.PictureBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblStrong As System.Windows.Forms.Label
    Friend WithEvents lblNeutral As System.Windows.Forms.Label
    Friend WithEvents lblWeak As System.Windows.Forms.Label
    Friend WithEvents c1cTradability As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblBullish1 As System.Windows.Forms.Label
    Friend WithEvents lblNeutral1 As System.Windows.Forms.Label
    Friend WithEvents lblBearish1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents picBlank As System.Windows.Forms.PictureBox
    Friend WithEvents lblNotSupported As System.Windows.Forms.Label

End Class
