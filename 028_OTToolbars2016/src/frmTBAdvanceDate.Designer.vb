Partial Friend Class frmTBAdvanceDate
    Inherits frmTBBase
    Friend WithEvents cmdAdvance As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTBAdvanceDate))
        Me.cmdAdvance = New System.Windows.Forms.Button
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtDate = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdAdvance
        '
        Me.cmdAdvance.Image = CType(resources.GetObject("cmdAdvance.Image"), System.Drawing.Image)
        Me.cmdAdvance.Location = New System.Drawing.Point(208, 72)
        Me.cmdAdvance.Name = "cmdAdvance"
        Me.cmdAdvance.Size = New System.Drawing.Size(24, 24)
        Me.cmdAdvance.TabIndex = 2
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(8, 72)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(88, 16)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.Text = "Date:"
        '
        'txtDate
        '
        Me.txtDate.Enabled = False
        Me.txtDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDate.Location = New System.Drawing.Point(104, 72)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(96, 22)
        Me.txtDate.TabIndex = 4
        Me.txtDate.Text = ""
        '
        'frmTBAdvanceDate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 120)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdAdvance)
        Me.Name = "frmTBAdvanceDate"
        Me.Text = "frmTBAdvanceDate"
        Me.Controls.SetChildIndex(Me.cmdAdvance, 0)
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.txtDate, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
