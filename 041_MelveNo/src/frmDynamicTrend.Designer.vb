<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDynamicTrend
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDynamicTrend))
        Me.tdbDynamicTrends = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdDeleteTrend = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAddTrend = New System.Windows.Forms.Button()
        Me.cmdProperties = New System.Windows.Forms.Button()
        Me.ctlLibrary = New OTUtility2016.ctlDropDownButton()
        CType(Me.tdbDynamicTrends, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tdbDynamicTrends
        '
        Me.tdbDynamicTrends.AllowColMove = False
        Me.tdbDynamicTrends.AllowColSelect = False
        Me.tdbDynamicTrends.AllowFilter = False
        Me.tdbDynamicTrends.AllowRowSelect = False
        Me.tdbDynamicTrends.AllowSort = False
        Me.tdbDynamicTrends.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tdbDynamicTrends.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tdbDynamicTrends.Cursor = System.Windows.Forms.Cursors.Default
        Me.tdbDynamicTrends.ExtendRightColumn = True
        Me.tdbDynamicTrends.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
        Me.tdbDynamicTrends.GroupByAreaVisible = False
        Me.tdbDynamicTrends.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbDynamicTrends.Images.Add(CType(resources.GetObject("tdbDynamicTrends.Images"), System.Drawing.Image))
        Me.tdbDynamicTrends.Location = New System.Drawing.Point(11, 11)
        Me.tdbDynamicTrends.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.tdbDynamicTrends.Name = "tdbDynamicTrends"
        Me.tdbDynamicTrends.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbDynamicTrends.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbDynamicTrends.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbDynamicTrends.PrintInfo.PageSettings = CType(resources.GetObject("tdbDynamicTrends.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbDynamicTrends.RecordSelectors = False
        Me.tdbDynamicTrends.RowDivider.Color = System.Drawing.Color.DarkGray
        Me.tdbDynamicTrends.RowDivider.Style = C1.Win.C1TrueDBGrid.LineStyleEnum.None
        Me.tdbDynamicTrends.Size = New System.Drawing.Size(194, 171)
        Me.tdbDynamicTrends.TabIndex = 1
        Me.tdbDynamicTrends.Text = "C1TrueDBGrid1"
        Me.tdbDynamicTrends.PropBag = resources.GetString("tdbDynamicTrends.PropBag")
        '
        'cmdDeleteTrend
        '
        Me.cmdDeleteTrend.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteTrend.Location = New System.Drawing.Point(216, 71)
        Me.cmdDeleteTrend.Name = "cmdDeleteTrend"
        Me.cmdDeleteTrend.Size = New System.Drawing.Size(70, 24)
        Me.cmdDeleteTrend.TabIndex = 3
        Me.cmdDeleteTrend.Text = "Delete"
        Me.cmdDeleteTrend.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdSave.Location = New System.Drawing.Point(216, 191)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(70, 24)
        Me.cmdSave.TabIndex = 17
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(140, 191)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(70, 24)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdAddTrend
        '
        Me.cmdAddTrend.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddTrend.Location = New System.Drawing.Point(216, 11)
        Me.cmdAddTrend.Name = "cmdAddTrend"
        Me.cmdAddTrend.Size = New System.Drawing.Size(70, 24)
        Me.cmdAddTrend.TabIndex = 2
        Me.cmdAddTrend.Text = "Add"
        Me.cmdAddTrend.UseVisualStyleBackColor = True
        '
        'cmdProperties
        '
        Me.cmdProperties.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdProperties.Location = New System.Drawing.Point(216, 41)
        Me.cmdProperties.Name = "cmdProperties"
        Me.cmdProperties.Size = New System.Drawing.Size(70, 24)
        Me.cmdProperties.TabIndex = 38
        Me.cmdProperties.Text = "Edit"
        Me.cmdProperties.UseVisualStyleBackColor = True
        '
        'ctlLibrary
        '
        Me.ctlLibrary.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlLibrary.AutoSize = True
        Me.ctlLibrary.ButtonText = "&Library"
        Me.ctlLibrary.Location = New System.Drawing.Point(92, 398)
        Me.ctlLibrary.Name = "ctlLibrary"
        Me.ctlLibrary.Size = New System.Drawing.Size(64, 24)
        Me.ctlLibrary.TabIndex = 36
        Me.ctlLibrary.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmDynamicTrend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(297, 220)
        Me.Controls.Add(Me.cmdProperties)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.ctlLibrary)
        Me.Controls.Add(Me.cmdDeleteTrend)
        Me.Controls.Add(Me.cmdAddTrend)
        Me.Controls.Add(Me.tdbDynamicTrends)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDynamicTrend"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ProfitView Editor"
        CType(Me.tdbDynamicTrends, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tdbDynamicTrends As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cmdDeleteTrend As System.Windows.Forms.Button
    Friend WithEvents ctlLibrary As OTUtility2016.ctlDropDownButton
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAddTrend As System.Windows.Forms.Button
    Friend WithEvents cmdProperties As System.Windows.Forms.Button
End Class
