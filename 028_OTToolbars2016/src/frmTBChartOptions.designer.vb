Partial Class frmTBChartOptions
    Inherits frmTBBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdChartOptSmall As System.Windows.Forms.Button
    Friend WithEvents cmdChartOptLarge As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBChartOptions))
        Me.cmdChartOptSmall = New System.Windows.Forms.Button()
        Me.cmdChartOptLarge = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdChartOptSmall
        '
        Me.cmdChartOptSmall.Image = CType(resources.GetObject("cmdChartOptSmall.Image"), System.Drawing.Image)
        Me.cmdChartOptSmall.Location = New System.Drawing.Point(16, 48)
        Me.cmdChartOptSmall.Name = "cmdChartOptSmall"
        Me.cmdChartOptSmall.Size = New System.Drawing.Size(40, 32)
        Me.cmdChartOptSmall.TabIndex = 2
        '
        'cmdChartOptLarge
        '
        Me.cmdChartOptLarge.Image = CType(resources.GetObject("cmdChartOptLarge.Image"), System.Drawing.Image)
        Me.cmdChartOptLarge.Location = New System.Drawing.Point(64, 48)
        Me.cmdChartOptLarge.Name = "cmdChartOptLarge"
        Me.cmdChartOptLarge.Size = New System.Drawing.Size(128, 32)
        Me.cmdChartOptLarge.TabIndex = 3
        '
        'frmTBChartOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(269, 122)
        Me.Controls.Add(Me.cmdChartOptLarge)
        Me.Controls.Add(Me.cmdChartOptSmall)
        Me.Name = "frmTBChartOptions"
        Me.Text = "frmTBChartOptions"
        Me.Controls.SetChildIndex(Me.cmdChartOptSmall, 0)
        Me.Controls.SetChildIndex(Me.cmdChartOptLarge, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
