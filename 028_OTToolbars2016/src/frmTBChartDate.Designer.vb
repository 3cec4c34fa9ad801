Partial Class frmTBChartDate
    Inherits frmTBBase

    'Form overrides dispose to clean up the component list.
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
        Me.lblDescription = New System.Windows.Forms.Label
        Me.hscDate = New System.Windows.Forms.HScrollBar
        Me.vscDate = New System.Windows.Forms.VScrollBar
        Me.cmdDate = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(8, 40)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(48, 24)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Chart Date"
        '
        'hscDate
        '
        Me.hscDate.LargeChange = 1
        Me.hscDate.Location = New System.Drawing.Point(96, 72)
        Me.hscDate.Name = "hscDate"
        Me.hscDate.Size = New System.Drawing.Size(152, 16)
        Me.hscDate.TabIndex = 3
        '
        'vscDate
        '
        Me.vscDate.LargeChange = 1
        Me.vscDate.Location = New System.Drawing.Point(272, 8)
        Me.vscDate.Name = "vscDate"
        Me.vscDate.Size = New System.Drawing.Size(16, 104)
        Me.vscDate.TabIndex = 4
        '
        'cmdDate
        '
        Me.cmdDate.Location = New System.Drawing.Point(8, 72)
        Me.cmdDate.Name = "cmdDate"
        Me.cmdDate.Size = New System.Drawing.Size(80, 24)
        Me.cmdDate.TabIndex = 5
        '
        'frmTBChartDate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 120)
        Me.Controls.Add(Me.cmdDate)
        Me.Controls.Add(Me.vscDate)
        Me.Controls.Add(Me.hscDate)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "frmTBChartDate"
        Me.Text = "frmTBChartDate"
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.hscDate, 0)
        Me.Controls.SetChildIndex(Me.vscDate, 0)
        Me.Controls.SetChildIndex(Me.cmdDate, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents hscDate As System.Windows.Forms.HScrollBar
    Friend WithEvents vscDate As System.Windows.Forms.VScrollBar
    Friend WithEvents cmdDate As System.Windows.Forms.Button
End Class
