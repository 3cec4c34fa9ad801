<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplits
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
        Me.optActivated = New System.Windows.Forms.RadioButton()
        Me.optDeactivated = New System.Windows.Forms.RadioButton()
        Me.lblSplits = New System.Windows.Forms.Label()
        Me.lblExplanation = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'optActivated
        '
        Me.optActivated.AutoSize = True
        Me.optActivated.Checked = True
        Me.optActivated.Location = New System.Drawing.Point(129, 10)
        Me.optActivated.Name = "optActivated"
        Me.optActivated.Size = New System.Drawing.Size(70, 17)
        Me.optActivated.TabIndex = 1
        Me.optActivated.TabStop = True
        Me.optActivated.Text = "Activated"
        Me.optActivated.UseVisualStyleBackColor = True
        '
        'optDeactivated
        '
        Me.optDeactivated.AutoSize = True
        Me.optDeactivated.Location = New System.Drawing.Point(129, 33)
        Me.optDeactivated.Name = "optDeactivated"
        Me.optDeactivated.Size = New System.Drawing.Size(83, 17)
        Me.optDeactivated.TabIndex = 2
        Me.optDeactivated.Text = "Deactivated"
        Me.optDeactivated.UseVisualStyleBackColor = True
        '
        'lblSplits
        '
        Me.lblSplits.AutoSize = True
        Me.lblSplits.Location = New System.Drawing.Point(12, 14)
        Me.lblSplits.Name = "lblSplits"
        Me.lblSplits.Size = New System.Drawing.Size(98, 13)
        Me.lblSplits.TabIndex = 0
        Me.lblSplits.Text = "All Splits should be:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Location = New System.Drawing.Point(7, 72)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(257, 57)
        Me.lblExplanation.TabIndex = 3
        Me.lblExplanation.Text = "Clik OK to Activate/Deactivate all splits for all selected Easy Data or Metastock" & _
            " symbols. Use the Data Editor to manage splits for a particular symbol."
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(200, 139)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(63, 29)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(129, 139)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(63, 29)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmSplits
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(268, 174)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblExplanation)
        Me.Controls.Add(Me.lblSplits)
        Me.Controls.Add(Me.optDeactivated)
        Me.Controls.Add(Me.optActivated)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplits"
        Me.Text = "Split Adjustment"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optActivated As System.Windows.Forms.RadioButton
    Friend WithEvents optDeactivated As System.Windows.Forms.RadioButton
    Friend WithEvents lblSplits As System.Windows.Forms.Label
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
