<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlDSSSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlDSSSettings))
        Me.lblDSSTitle = New System.Windows.Forms.Label
        Me.grpSignalRank = New System.Windows.Forms.GroupBox
        Me.btnEditSignalRank = New System.Windows.Forms.Button
        Me.btnRemoveSignalRank = New System.Windows.Forms.Button
        Me.btnAddSignalRank = New System.Windows.Forms.Button
        Me.tdbSignalRanks = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkCountInTradeSignals = New System.Windows.Forms.CheckBox
        Me.btnMoveUpFilter = New System.Windows.Forms.Button
        Me.btnMoveDownFilter = New System.Windows.Forms.Button
        Me.btnEditMarketFilter = New System.Windows.Forms.Button
        Me.btnRemoveMarketFilter = New System.Windows.Forms.Button
        Me.btnAddMarketFilter = New System.Windows.Forms.Button
        Me.tdbMarketFilters = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.btnRunNow = New System.Windows.Forms.Button
        Me.chkActivateDSS = New System.Windows.Forms.CheckBox
        Me.grpSignalRank.SuspendLayout()
        CType(Me.tdbSignalRanks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.tdbMarketFilters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDSSTitle
        '
        Me.lblDSSTitle.AutoSize = True
        Me.lblDSSTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSSTitle.Location = New System.Drawing.Point(7, 8)
        Me.lblDSSTitle.Name = "lblDSSTitle"
        Me.lblDSSTitle.Size = New System.Drawing.Size(151, 13)
        Me.lblDSSTitle.TabIndex = 0
        Me.lblDSSTitle.Text = "Dynamic Signal Selection"
        '
        'grpSignalRank
        '
        Me.grpSignalRank.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSignalRank.Controls.Add(Me.btnEditSignalRank)
        Me.grpSignalRank.Controls.Add(Me.btnRemoveSignalRank)
        Me.grpSignalRank.Controls.Add(Me.btnAddSignalRank)
        Me.grpSignalRank.Controls.Add(Me.tdbSignalRanks)
        Me.grpSignalRank.Location = New System.Drawing.Point(9, 49)
        Me.grpSignalRank.Name = "grpSignalRank"
        Me.grpSignalRank.Size = New System.Drawing.Size(423, 181)
        Me.grpSignalRank.TabIndex = 2
        Me.grpSignalRank.TabStop = False
        Me.grpSignalRank.Text = "Signal Rank"
        '
        'btnEditSignalRank
        '
        Me.btnEditSignalRank.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditSignalRank.Location = New System.Drawing.Point(344, 45)
        Me.btnEditSignalRank.Name = "btnEditSignalRank"
        Me.btnEditSignalRank.Size = New System.Drawing.Size(73, 22)
        Me.btnEditSignalRank.TabIndex = 2
        Me.btnEditSignalRank.Text = "Edit"
        Me.btnEditSignalRank.UseVisualStyleBackColor = True
        '
        'btnRemoveSignalRank
        '
        Me.btnRemoveSignalRank.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveSignalRank.Location = New System.Drawing.Point(344, 73)
        Me.btnRemoveSignalRank.Name = "btnRemoveSignalRank"
        Me.btnRemoveSignalRank.Size = New System.Drawing.Size(73, 22)
        Me.btnRemoveSignalRank.TabIndex = 2
        Me.btnRemoveSignalRank.Text = "Remove"
        Me.btnRemoveSignalRank.UseVisualStyleBackColor = True
        '
        'btnAddSignalRank
        '
        Me.btnAddSignalRank.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddSignalRank.Location = New System.Drawing.Point(344, 19)
        Me.btnAddSignalRank.Name = "btnAddSignalRank"
        Me.btnAddSignalRank.Size = New System.Drawing.Size(73, 22)
        Me.btnAddSignalRank.TabIndex = 2
        Me.btnAddSignalRank.Text = "Add"
        Me.btnAddSignalRank.UseVisualStyleBackColor = True
        '
        'tdbSignalRanks
        '
        Me.tdbSignalRanks.AllowRowSelect = False
        Me.tdbSignalRanks.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.tdbSignalRanks.AllowSort = False
        Me.tdbSignalRanks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tdbSignalRanks.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tdbSignalRanks.ExtendRightColumn = True
        Me.tdbSignalRanks.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
        Me.tdbSignalRanks.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbSignalRanks.Images.Add(CType(resources.GetObject("tdbSignalRanks.Images"), System.Drawing.Image))
        Me.tdbSignalRanks.Location = New System.Drawing.Point(6, 19)
        Me.tdbSignalRanks.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.tdbSignalRanks.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.tdbSignalRanks.Name = "tdbSignalRanks"
        Me.tdbSignalRanks.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbSignalRanks.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbSignalRanks.PreviewInfo.ZoomFactor = 75
        Me.tdbSignalRanks.PrintInfo.PageSettings = CType(resources.GetObject("tdbSignalRanks.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbSignalRanks.RecordSelectors = False
        Me.tdbSignalRanks.Size = New System.Drawing.Size(332, 156)
        Me.tdbSignalRanks.TabIndex = 1
        Me.tdbSignalRanks.PropBag = resources.GetString("tdbSignalRanks.PropBag")
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkCountInTradeSignals)
        Me.GroupBox1.Controls.Add(Me.btnMoveUpFilter)
        Me.GroupBox1.Controls.Add(Me.btnMoveDownFilter)
        Me.GroupBox1.Controls.Add(Me.btnEditMarketFilter)
        Me.GroupBox1.Controls.Add(Me.btnRemoveMarketFilter)
        Me.GroupBox1.Controls.Add(Me.btnAddMarketFilter)
        Me.GroupBox1.Controls.Add(Me.tdbMarketFilters)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 238)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(422, 218)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Market Balance"
        '
        'chkCountInTradeSignals
        '
        Me.chkCountInTradeSignals.AutoSize = True
        Me.chkCountInTradeSignals.Location = New System.Drawing.Point(6, 196)
        Me.chkCountInTradeSignals.Name = "chkCountInTradeSignals"
        Me.chkCountInTradeSignals.Size = New System.Drawing.Size(125, 17)
        Me.chkCountInTradeSignals.TabIndex = 19
        Me.chkCountInTradeSignals.Text = "Use In-Trade Signals"
        Me.chkCountInTradeSignals.UseVisualStyleBackColor = True
        '
        'btnMoveUpFilter
        '
        Me.btnMoveUpFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUpFilter.Enabled = False
        Me.btnMoveUpFilter.Location = New System.Drawing.Point(343, 139)
        Me.btnMoveUpFilter.Name = "btnMoveUpFilter"
        Me.btnMoveUpFilter.Size = New System.Drawing.Size(73, 22)
        Me.btnMoveUpFilter.TabIndex = 16
        Me.btnMoveUpFilter.Text = "Move Up"
        '
        'btnMoveDownFilter
        '
        Me.btnMoveDownFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDownFilter.Enabled = False
        Me.btnMoveDownFilter.Location = New System.Drawing.Point(343, 165)
        Me.btnMoveDownFilter.Name = "btnMoveDownFilter"
        Me.btnMoveDownFilter.Size = New System.Drawing.Size(73, 22)
        Me.btnMoveDownFilter.TabIndex = 17
        Me.btnMoveDownFilter.Text = "Move Down"
        '
        'btnEditMarketFilter
        '
        Me.btnEditMarketFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditMarketFilter.Location = New System.Drawing.Point(343, 45)
        Me.btnEditMarketFilter.Name = "btnEditMarketFilter"
        Me.btnEditMarketFilter.Size = New System.Drawing.Size(73, 22)
        Me.btnEditMarketFilter.TabIndex = 2
        Me.btnEditMarketFilter.Text = "Edit"
        Me.btnEditMarketFilter.UseVisualStyleBackColor = True
        '
        'btnRemoveMarketFilter
        '
        Me.btnRemoveMarketFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveMarketFilter.Location = New System.Drawing.Point(343, 71)
        Me.btnRemoveMarketFilter.Name = "btnRemoveMarketFilter"
        Me.btnRemoveMarketFilter.Size = New System.Drawing.Size(73, 22)
        Me.btnRemoveMarketFilter.TabIndex = 2
        Me.btnRemoveMarketFilter.Text = "Remove"
        Me.btnRemoveMarketFilter.UseVisualStyleBackColor = True
        '
        'btnAddMarketFilter
        '
        Me.btnAddMarketFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddMarketFilter.Location = New System.Drawing.Point(343, 19)
        Me.btnAddMarketFilter.Name = "btnAddMarketFilter"
        Me.btnAddMarketFilter.Size = New System.Drawing.Size(73, 22)
        Me.btnAddMarketFilter.TabIndex = 2
        Me.btnAddMarketFilter.Text = "Add"
        Me.btnAddMarketFilter.UseVisualStyleBackColor = True
        '
        'tdbMarketFilters
        '
        Me.tdbMarketFilters.AllowRowSelect = False
        Me.tdbMarketFilters.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.tdbMarketFilters.AllowSort = False
        Me.tdbMarketFilters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbMarketFilters.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tdbMarketFilters.ExtendRightColumn = True
        Me.tdbMarketFilters.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
        Me.tdbMarketFilters.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbMarketFilters.Images.Add(CType(resources.GetObject("tdbMarketFilters.Images"), System.Drawing.Image))
        Me.tdbMarketFilters.Location = New System.Drawing.Point(6, 19)
        Me.tdbMarketFilters.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.tdbMarketFilters.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.tdbMarketFilters.Name = "tdbMarketFilters"
        Me.tdbMarketFilters.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbMarketFilters.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbMarketFilters.PreviewInfo.ZoomFactor = 75
        Me.tdbMarketFilters.PrintInfo.PageSettings = CType(resources.GetObject("tdbMarketFilters.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbMarketFilters.RecordSelectors = False
        Me.tdbMarketFilters.Size = New System.Drawing.Size(331, 167)
        Me.tdbMarketFilters.TabIndex = 1
        Me.tdbMarketFilters.PropBag = resources.GetString("tdbMarketFilters.PropBag")
        '
        'btnRunNow
        '
        Me.btnRunNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunNow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRunNow.Location = New System.Drawing.Point(359, 462)
        Me.btnRunNow.Name = "btnRunNow"
        Me.btnRunNow.Size = New System.Drawing.Size(73, 22)
        Me.btnRunNow.TabIndex = 4
        Me.btnRunNow.Text = "Run Now"
        Me.btnRunNow.UseVisualStyleBackColor = True
        '
        'chkActivateDSS
        '
        Me.chkActivateDSS.AutoSize = True
        Me.chkActivateDSS.Location = New System.Drawing.Point(12, 29)
        Me.chkActivateDSS.Name = "chkActivateDSS"
        Me.chkActivateDSS.Size = New System.Drawing.Size(90, 17)
        Me.chkActivateDSS.TabIndex = 5
        Me.chkActivateDSS.Text = "Activate DSS"
        Me.chkActivateDSS.UseVisualStyleBackColor = True
        '
        'ctlDSSSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkActivateDSS)
        Me.Controls.Add(Me.btnRunNow)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpSignalRank)
        Me.Controls.Add(Me.lblDSSTitle)
        Me.Name = "ctlDSSSettings"
        Me.Size = New System.Drawing.Size(443, 490)
        Me.grpSignalRank.ResumeLayout(False)
        CType(Me.tdbSignalRanks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.tdbMarketFilters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDSSTitle As System.Windows.Forms.Label
    Friend WithEvents grpSignalRank As System.Windows.Forms.GroupBox
    Friend WithEvents btnEditSignalRank As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSignalRank As System.Windows.Forms.Button
    Friend WithEvents btnAddSignalRank As System.Windows.Forms.Button
    Friend WithEvents tdbSignalRanks As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnEditMarketFilter As System.Windows.Forms.Button
    Friend WithEvents btnRemoveMarketFilter As System.Windows.Forms.Button
    Friend WithEvents btnAddMarketFilter As System.Windows.Forms.Button
    Friend WithEvents tdbMarketFilters As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnMoveUpFilter As System.Windows.Forms.Button
    Friend WithEvents btnMoveDownFilter As System.Windows.Forms.Button
    Friend WithEvents chkCountInTradeSignals As System.Windows.Forms.CheckBox
    Friend WithEvents btnRunNow As System.Windows.Forms.Button
    Friend WithEvents chkActivateDSS As System.Windows.Forms.CheckBox

End Class
