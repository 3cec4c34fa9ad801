<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmPortfolioSimulation

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ' The settings and statistics on the left with the buttons below them; the results on the right: the summary
    ' grid, then one tab a simulation method (its equity chart), made by Initialize.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblParameterTitle = New System.Windows.Forms.Label()
        Me.ctlParameters = New OTUtility2016.ctlListBoxOwnerDrawn()
        Me.lblParameters = New System.Windows.Forms.Label()
        Me.lblStatisticsTitle = New System.Windows.Forms.Label()
        Me.lblStatistics = New System.Windows.Forms.Label()
        Me.cmdEditSettings = New System.Windows.Forms.Button()
        Me.cmdRunAnalysis = New System.Windows.Forms.Button()
        Me.cmdViewStatistics = New System.Windows.Forms.Button()
        Me.cmdViewTrades = New System.Windows.Forms.Button()
        Me.cmdUploadtoEliteAccount = New System.Windows.Forms.Button()
        Me.tabsMain = New System.Windows.Forms.TabControl()
        Me.tabSummary = New System.Windows.Forms.TabPage()
        Me.tdbSummary = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.tabsMain.SuspendLayout()
        Me.tabSummary.SuspendLayout()
        Me.SuspendLayout()
        Me.lblParameterTitle.SetBounds(8, 8, 232, 18)
        Me.lblParameterTitle.Name = "lblParameterTitle"
        Me.ctlParameters.SetBounds(8, 28, 232, 240)
        Me.ctlParameters.Name = "ctlParameters"
        Me.lblParameters.SetBounds(8, 28, 232, 18)
        Me.lblParameters.Name = "lblParameters"
        Me.lblParameters.Visible = False
        Me.lblStatisticsTitle.SetBounds(8, 276, 232, 18)
        Me.lblStatisticsTitle.Name = "lblStatisticsTitle"
        Me.lblStatistics.SetBounds(8, 296, 232, 150)
        Me.lblStatistics.Name = "lblStatistics"
        Me.lblStatistics.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdEditSettings.SetBounds(8, 454, 114, 25)
        Me.cmdEditSettings.Name = "cmdEditSettings"
        Me.cmdRunAnalysis.SetBounds(126, 454, 114, 25)
        Me.cmdRunAnalysis.Name = "cmdRunAnalysis"
        Me.cmdViewStatistics.SetBounds(8, 483, 114, 25)
        Me.cmdViewStatistics.Name = "cmdViewStatistics"
        Me.cmdViewTrades.SetBounds(126, 483, 114, 25)
        Me.cmdViewTrades.Name = "cmdViewTrades"
        Me.cmdUploadtoEliteAccount.SetBounds(8, 512, 232, 25)
        Me.cmdUploadtoEliteAccount.Name = "cmdUploadtoEliteAccount"
        Me.tdbSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tdbSummary.Name = "tdbSummary"
        Me.tabSummary.Controls.Add(Me.tdbSummary)
        Me.tabSummary.Name = "tabSummary"
        Me.tabsMain.Controls.Add(Me.tabSummary)
        Me.tabsMain.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tabsMain.SetBounds(248, 8, 536, 530)
        Me.tabsMain.Name = "tabsMain"
        Me.ClientSize = New System.Drawing.Size(792, 546)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblParameterTitle, Me.lblParameters, Me.ctlParameters, Me.lblStatisticsTitle, Me.lblStatistics, Me.cmdEditSettings, Me.cmdRunAnalysis, Me.cmdViewStatistics, Me.cmdViewTrades, Me.cmdUploadtoEliteAccount, Me.tabsMain})
        Me.Name = "frmPortfolioSimulation"
        Me.tabSummary.ResumeLayout(False)
        Me.tabsMain.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
