Partial Class frmTBAdvancedCycleTrader
    Inherits OTToolbars2016.frmTBBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdSineWave As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBAdvancedCycleTrader))
        Me.cmdSineWave = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdSineWave
        '
        Me.cmdSineWave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSineWave.Image = CType(resources.GetObject("cmdSineWave.Image"), System.Drawing.Image)
        Me.cmdSineWave.Location = New System.Drawing.Point(3, 42)
        Me.cmdSineWave.Name = "cmdSineWave"
        Me.cmdSineWave.Size = New System.Drawing.Size(29, 27)
        Me.cmdSineWave.TabIndex = 2
        '
        'frmTBAdvancedCycleTrader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(37, 72)
        Me.Controls.Add(Me.cmdSineWave)
        Me.Name = "frmTBAdvancedCycleTrader"
        Me.Text = "frmTBAdvancedCycleTrader"
        Me.Controls.SetChildIndex(Me.cmdSineWave, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
