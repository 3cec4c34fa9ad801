Partial Class frmTBChartPeriods
    Inherits frmTBBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdPeriods As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents hscPeriods As System.Windows.Forms.HScrollBar
    Friend WithEvents vscPeriods As System.Windows.Forms.VScrollBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdPeriods = New System.Windows.Forms.Button()
        Me.hscPeriods = New System.Windows.Forms.HScrollBar()
        Me.vscPeriods = New System.Windows.Forms.VScrollBar()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdPeriods
        '
        Me.cmdPeriods.Location = New System.Drawing.Point(32, 72)
        Me.cmdPeriods.Name = "cmdPeriods"
        Me.cmdPeriods.Size = New System.Drawing.Size(64, 24)
        Me.cmdPeriods.TabIndex = 2
        Me.cmdPeriods.Text = "100"
        '
        'hscPeriods
        '
        Me.hscPeriods.LargeChange = 1
        Me.hscPeriods.Location = New System.Drawing.Point(40, 104)
        Me.hscPeriods.Name = "hscPeriods"
        Me.hscPeriods.Size = New System.Drawing.Size(168, 16)
        Me.hscPeriods.TabIndex = 3
        '
        'vscPeriods
        '
        Me.vscPeriods.LargeChange = 1
        Me.vscPeriods.Location = New System.Drawing.Point(248, 24)
        Me.vscPeriods.Name = "vscPeriods"
        Me.vscPeriods.Size = New System.Drawing.Size(16, 104)
        Me.vscPeriods.TabIndex = 4
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(24, 48)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(176, 16)
        Me.lblDescription.TabIndex = 5
        Me.lblDescription.Text = "Chart Periods"
        '
        'frmTBChartPeriods
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 152)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.vscPeriods)
        Me.Controls.Add(Me.hscPeriods)
        Me.Controls.Add(Me.cmdPeriods)
        Me.Name = "frmTBChartPeriods"
        Me.Text = "frmTBChartPeriods"
        Me.Controls.SetChildIndex(Me.cmdPeriods, 0)
        Me.Controls.SetChildIndex(Me.hscPeriods, 0)
        Me.Controls.SetChildIndex(Me.vscPeriods, 0)
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
