Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmHotStrategyFinder
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHotStrategyFinder))
        Me.picSummary = New System.Windows.Forms.PictureBox()
        Me.tdbResults = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdPlotAll = New System.Windows.Forms.Button()
        Me.cmdPlotTopX = New System.Windows.Forms.Button()
        Me.ContextMenuChartMain = New System.Windows.Forms.ContextMenu()
        Me.mnuChartPrint = New System.Windows.Forms.MenuItem()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdEditSettings = New System.Windows.Forms.Button()
        Me.cmdRunAnalysis = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.chkUpdateProfile = New System.Windows.Forms.CheckBox()
        Me.ContextMenuScale = New System.Windows.Forms.ContextMenu()
        Me.mnuAutoScale = New System.Windows.Forms.MenuItem()
        Me.mnuCustomScale = New System.Windows.Forms.MenuItem()
        Me.lblPlot = New System.Windows.Forms.Label()
        CType(Me.picSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tdbResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picSummary
        '
        Me.picSummary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSummary.Location = New System.Drawing.Point(4, 208)
        Me.picSummary.Name = "picSummary"
        Me.picSummary.Size = New System.Drawing.Size(799, 316)
        Me.picSummary.TabIndex = 8
        Me.picSummary.TabStop = False
        '
        'tdbResults
        '
        Me.tdbResults.AllowArrows = False
        Me.tdbResults.AllowFilter = False
        Me.tdbResults.AllowRowSelect = False
        Me.tdbResults.AllowSort = False
        Me.tdbResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbResults.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tdbResults.ExtendRightColumn = True
        Me.tdbResults.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
        Me.tdbResults.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbResults.Images.Add(CType(resources.GetObject("tdbResults.Images"), System.Drawing.Image))
        Me.tdbResults.Location = New System.Drawing.Point(4, 4)
        Me.tdbResults.Name = "tdbResults"
        Me.tdbResults.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbResults.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbResults.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbResults.PrintInfo.PageSettings = CType(resources.GetObject("tdbResults.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbResults.RecordSelectors = False
        Me.tdbResults.Size = New System.Drawing.Size(799, 176)
        Me.tdbResults.SplitDividerSize = New System.Drawing.Size(4, 4)
        Me.tdbResults.TabIndex = 9
        Me.tdbResults.Text = "C1TrueDBGrid1"
        Me.tdbResults.PropBag = resources.GetString("tdbResults.PropBag")
        '
        'cmdPlotAll
        '
        Me.cmdPlotAll.Location = New System.Drawing.Point(156, 182)
        Me.cmdPlotAll.Name = "cmdPlotAll"
        Me.cmdPlotAll.Size = New System.Drawing.Size(64, 24)
        Me.cmdPlotAll.TabIndex = 15
        Me.cmdPlotAll.Text = "All"
        Me.cmdPlotAll.UseVisualStyleBackColor = True
        '
        'cmdPlotTopX
        '
        Me.cmdPlotTopX.Location = New System.Drawing.Point(226, 182)
        Me.cmdPlotTopX.Name = "cmdPlotTopX"
        Me.cmdPlotTopX.Size = New System.Drawing.Size(64, 24)
        Me.cmdPlotTopX.TabIndex = 16
        Me.cmdPlotTopX.Text = "Top X"
        Me.cmdPlotTopX.UseVisualStyleBackColor = True
        '
        'ContextMenuChartMain
        '
        Me.ContextMenuChartMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuChartPrint})
        '
        'mnuChartPrint
        '
        Me.mnuChartPrint.Index = 0
        Me.mnuChartPrint.Text = "Print"
        '
        'cmdEditSettings
        '
        Me.cmdEditSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditSettings.Location = New System.Drawing.Point(608, 528)
        Me.cmdEditSettings.Name = "cmdEditSettings"
        Me.cmdEditSettings.Size = New System.Drawing.Size(96, 24)
        Me.cmdEditSettings.TabIndex = 32
        Me.cmdEditSettings.Text = "&Edit Settings"
        '
        'cmdRunAnalysis
        '
        Me.cmdRunAnalysis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRunAnalysis.Location = New System.Drawing.Point(708, 528)
        Me.cmdRunAnalysis.Name = "cmdRunAnalysis"
        Me.cmdRunAnalysis.Size = New System.Drawing.Size(96, 24)
        Me.cmdRunAnalysis.TabIndex = 33
        Me.cmdRunAnalysis.Text = "&Run Analysis"
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(4, 528)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(96, 24)
        Me.cmdPrint.TabIndex = 34
        Me.cmdPrint.Text = "&Print"
        '
        'chkUpdateProfile
        '
        Me.chkUpdateProfile.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkUpdateProfile.Location = New System.Drawing.Point(4, 182)
        Me.chkUpdateProfile.Name = "chkUpdateProfile"
        Me.chkUpdateProfile.Size = New System.Drawing.Size(108, 24)
        Me.chkUpdateProfile.TabIndex = 40
        Me.chkUpdateProfile.Text = "Activate Strategies"
        Me.chkUpdateProfile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ContextMenuScale
        '
        Me.ContextMenuScale.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAutoScale, Me.mnuCustomScale})
        '
        'mnuAutoScale
        '
        Me.mnuAutoScale.Index = 0
        Me.mnuAutoScale.Text = "Automatic"
        '
        'mnuCustomScale
        '
        Me.mnuCustomScale.Index = 1
        Me.mnuCustomScale.Text = "Custom"
        '
        'lblPlot
        '
        Me.lblPlot.AutoSize = True
        Me.lblPlot.Location = New System.Drawing.Point(124, 188)
        Me.lblPlot.Name = "lblPlot"
        Me.lblPlot.Size = New System.Drawing.Size(28, 13)
        Me.lblPlot.TabIndex = 41
        Me.lblPlot.Text = "Plot:"
        '
        'frmHotStrategyFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(807, 555)
        Me.Controls.Add(Me.lblPlot)
        Me.Controls.Add(Me.chkUpdateProfile)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdRunAnalysis)
        Me.Controls.Add(Me.cmdEditSettings)
        Me.Controls.Add(Me.cmdPlotTopX)
        Me.Controls.Add(Me.cmdPlotAll)
        Me.Controls.Add(Me.tdbResults)
        Me.Controls.Add(Me.picSummary)
        Me.Name = "frmHotStrategyFinder"
        Me.Text = "Hot Strategy Finder"
        CType(Me.picSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tdbResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picSummary As System.Windows.Forms.PictureBox
    Friend WithEvents tdbResults As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cmdPlotAll As System.Windows.Forms.Button
    Friend WithEvents cmdPlotTopX As System.Windows.Forms.Button
    Friend WithEvents ContextMenuChartMain As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuChartPrint As System.Windows.Forms.MenuItem
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents cmdEditSettings As System.Windows.Forms.Button
    Friend WithEvents cmdRunAnalysis As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents chkUpdateProfile As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuScale As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAutoScale As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCustomScale As System.Windows.Forms.MenuItem
    Friend WithEvents lblPlot As System.Windows.Forms.Label
#End Region

End Class
