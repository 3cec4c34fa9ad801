Partial Class frmTBOnlineMode
    Inherits frmTBBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblMode As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblMode
        '
        Me.lblMode.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblMode.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblMode.Location = New System.Drawing.Point(48, 32)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(184, 32)
        Me.lblMode.TabIndex = 2
        Me.lblMode.Text = "lblMode"
        '
        'frmTBOnlineMode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(292, 104)
        Me.Controls.Add(Me.lblMode)
        Me.Name = "frmTBOnlineMode"
        Me.Text = "Mode"
        Me.Controls.SetChildIndex(Me.lblMode, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
