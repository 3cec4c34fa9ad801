<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddQuickIndicator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddQuickIndicator))
        Me.grpIndicatorFormula = New System.Windows.Forms.GroupBox
        Me.lblEditorSize = New System.Windows.Forms.Label
        Me.cmdEditFormula = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpPlotArea = New System.Windows.Forms.GroupBox
        Me.optCreateNewPane = New System.Windows.Forms.RadioButton
        Me.optPlotInPricePane = New System.Windows.Forms.RadioButton
        Me.grpIndicatorName = New System.Windows.Forms.GroupBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.grpIndicatorFormula.SuspendLayout()
        Me.grpPlotArea.SuspendLayout()
        Me.grpIndicatorName.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpIndicatorFormula
        '
        Me.grpIndicatorFormula.Controls.Add(Me.lblEditorSize)
        Me.grpIndicatorFormula.Controls.Add(Me.cmdEditFormula)
        Me.grpIndicatorFormula.Location = New System.Drawing.Point(8, 58)
        Me.grpIndicatorFormula.Name = "grpIndicatorFormula"
        Me.grpIndicatorFormula.Size = New System.Drawing.Size(360, 156)
        Me.grpIndicatorFormula.TabIndex = 2
        Me.grpIndicatorFormula.TabStop = False
        Me.grpIndicatorFormula.Text = "Indicator Formula"
        '
        'lblEditorSize
        '
        Me.lblEditorSize.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEditorSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEditorSize.Location = New System.Drawing.Point(8, 16)
        Me.lblEditorSize.Name = "lblEditorSize"
        Me.lblEditorSize.Size = New System.Drawing.Size(344, 104)
        Me.lblEditorSize.TabIndex = 3
        Me.lblEditorSize.Text = "Editor Control Goes Here!"
        Me.lblEditorSize.Visible = False
        '
        'cmdEditFormula
        '
        Me.cmdEditFormula.Location = New System.Drawing.Point(276, 126)
        Me.cmdEditFormula.Name = "cmdEditFormula"
        Me.cmdEditFormula.Size = New System.Drawing.Size(76, 24)
        Me.cmdEditFormula.TabIndex = 4
        Me.cmdEditFormula.Text = "Edit..."
        Me.cmdEditFormula.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdAdd.Location = New System.Drawing.Point(210, 271)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(76, 24)
        Me.cmdAdd.TabIndex = 8
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(292, 271)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'grpPlotArea
        '
        Me.grpPlotArea.Controls.Add(Me.optCreateNewPane)
        Me.grpPlotArea.Controls.Add(Me.optPlotInPricePane)
        Me.grpPlotArea.Location = New System.Drawing.Point(6, 218)
        Me.grpPlotArea.Name = "grpPlotArea"
        Me.grpPlotArea.Size = New System.Drawing.Size(362, 47)
        Me.grpPlotArea.TabIndex = 5
        Me.grpPlotArea.TabStop = False
        Me.grpPlotArea.Text = "Indicator Plotting"
        '
        'optCreateNewPane
        '
        Me.optCreateNewPane.AutoSize = True
        Me.optCreateNewPane.Checked = True
        Me.optCreateNewPane.Location = New System.Drawing.Point(20, 19)
        Me.optCreateNewPane.Name = "optCreateNewPane"
        Me.optCreateNewPane.Size = New System.Drawing.Size(109, 17)
        Me.optCreateNewPane.TabIndex = 7
        Me.optCreateNewPane.TabStop = True
        Me.optCreateNewPane.Text = "Create New Pane"
        Me.optCreateNewPane.UseVisualStyleBackColor = True
        '
        'optPlotInPricePane
        '
        Me.optPlotInPricePane.AutoSize = True
        Me.optPlotInPricePane.Location = New System.Drawing.Point(148, 19)
        Me.optPlotInPricePane.Name = "optPlotInPricePane"
        Me.optPlotInPricePane.Size = New System.Drawing.Size(109, 17)
        Me.optPlotInPricePane.TabIndex = 7
        Me.optPlotInPricePane.Text = "Plot in Price Pane"
        Me.optPlotInPricePane.UseVisualStyleBackColor = True
        '
        'grpIndicatorName
        '
        Me.grpIndicatorName.Controls.Add(Me.txtName)
        Me.grpIndicatorName.Location = New System.Drawing.Point(8, 9)
        Me.grpIndicatorName.Name = "grpIndicatorName"
        Me.grpIndicatorName.Size = New System.Drawing.Size(359, 49)
        Me.grpIndicatorName.TabIndex = 0
        Me.grpIndicatorName.TabStop = False
        Me.grpIndicatorName.Text = "Indicator Name"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(11, 20)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(336, 20)
        Me.txtName.TabIndex = 1
        '
        'frmAddQuickIndicator
        '
        Me.AcceptButton = Me.cmdAdd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(376, 304)
        Me.Controls.Add(Me.grpIndicatorName)
        Me.Controls.Add(Me.grpPlotArea)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.grpIndicatorFormula)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddQuickIndicator"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Quick Indicator"
        Me.grpIndicatorFormula.ResumeLayout(False)
        Me.grpPlotArea.ResumeLayout(False)
        Me.grpPlotArea.PerformLayout()
        Me.grpIndicatorName.ResumeLayout(False)
        Me.grpIndicatorName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpIndicatorFormula As System.Windows.Forms.GroupBox
    Friend WithEvents cmdEditFormula As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents grpPlotArea As System.Windows.Forms.GroupBox
    Friend WithEvents optCreateNewPane As System.Windows.Forms.RadioButton
    Friend WithEvents optPlotInPricePane As System.Windows.Forms.RadioButton
    Friend WithEvents lblEditorSize As System.Windows.Forms.Label
    Friend WithEvents grpIndicatorName As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
End Class
