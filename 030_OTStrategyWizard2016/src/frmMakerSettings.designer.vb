<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMakerSettings
    Inherits DrasaDex.frmBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblctlSearchMethod = New System.Windows.Forms.Label()
        Me.lblctlOutputStats = New System.Windows.Forms.Label()
        Me.lblctlOutputSettings = New System.Windows.Forms.Label()
        Me.lblctlFastSearchSettings = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(512, 309)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(65, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(441, 309)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(65, 23)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblctlSearchMethod
        '
        Me.lblctlSearchMethod.Location = New System.Drawing.Point(2, 3)
        Me.lblctlSearchMethod.Name = "lblctlSearchMethod"
        Me.lblctlSearchMethod.Size = New System.Drawing.Size(261, 75)
        Me.lblctlSearchMethod.TabIndex = 50
        Me.lblctlSearchMethod.Text = "ctlSearchMethod"
        Me.lblctlSearchMethod.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlSearchMethod.Visible = False
        '
        'lblctlOutputStats
        '
        Me.lblctlOutputStats.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlOutputStats.Location = New System.Drawing.Point(264, 3)
        Me.lblctlOutputStats.Name = "lblctlOutputStats"
        Me.lblctlOutputStats.Size = New System.Drawing.Size(315, 75)
        Me.lblctlOutputStats.TabIndex = 51
        Me.lblctlOutputStats.Text = "ctlOutputStats"
        Me.lblctlOutputStats.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlOutputStats.Visible = False
        '
        'lblctlOutputSettings
        '
        Me.lblctlOutputSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlOutputSettings.Location = New System.Drawing.Point(2, 251)
        Me.lblctlOutputSettings.Name = "lblctlOutputSettings"
        Me.lblctlOutputSettings.Size = New System.Drawing.Size(577, 51)
        Me.lblctlOutputSettings.TabIndex = 52
        Me.lblctlOutputSettings.Text = "ctlOutputSettings"
        Me.lblctlOutputSettings.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlOutputSettings.Visible = False
        '
        'lblctlFastSearchSettings
        '
        Me.lblctlFastSearchSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlFastSearchSettings.Location = New System.Drawing.Point(2, 77)
        Me.lblctlFastSearchSettings.Name = "lblctlFastSearchSettings"
        Me.lblctlFastSearchSettings.Size = New System.Drawing.Size(577, 180)
        Me.lblctlFastSearchSettings.TabIndex = 53
        Me.lblctlFastSearchSettings.Text = "ctlFastSearchSettings"
        Me.lblctlFastSearchSettings.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblctlFastSearchSettings.Visible = False
        '
        'frmMakerSettings
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(581, 333)
        Me.Controls.Add(Me.lblctlOutputSettings)
        Me.Controls.Add(Me.lblctlFastSearchSettings)
        Me.Controls.Add(Me.lblctlOutputStats)
        Me.Controls.Add(Me.lblctlSearchMethod)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMakerSettings"
        Me.Text = "frmMakerSettings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblctlSearchMethod As System.Windows.Forms.Label
    Friend WithEvents lblctlOutputStats As System.Windows.Forms.Label
    Friend WithEvents lblctlOutputSettings As System.Windows.Forms.Label
    Friend WithEvents lblctlFastSearchSettings As System.Windows.Forms.Label
End Class
