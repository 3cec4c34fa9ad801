<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBPatternPower
    Inherits OTToolbars2016.frmTBBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents chkPower1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPower2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPower3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPower4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPower5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPowerOff As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPatterns As System.Windows.Forms.Button
    Friend WithEvents cmdPatternsSmall As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTBPatternPower))
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cmdPatterns = New System.Windows.Forms.Button
        Me.chkPower1 = New System.Windows.Forms.CheckBox
        Me.chkPower2 = New System.Windows.Forms.CheckBox
        Me.chkPower3 = New System.Windows.Forms.CheckBox
        Me.chkPower4 = New System.Windows.Forms.CheckBox
        Me.chkPower5 = New System.Windows.Forms.CheckBox
        Me.chkPowerOff = New System.Windows.Forms.CheckBox
        Me.cmdPatternsSmall = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(8, 56)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(64, 16)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.Text = "Patterns:"
        '
        'cmdPatterns
        '
        Me.cmdPatterns.Image = CType(resources.GetObject("cmdPatterns.Image"), System.Drawing.Image)
        Me.cmdPatterns.Location = New System.Drawing.Point(112, 48)
        Me.cmdPatterns.Name = "cmdPatterns"
        Me.cmdPatterns.Size = New System.Drawing.Size(88, 24)
        Me.cmdPatterns.TabIndex = 4
        '
        'chkPower1
        '
        Me.chkPower1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPower1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPower1.Location = New System.Drawing.Point(208, 48)
        Me.chkPower1.Name = "chkPower1"
        Me.chkPower1.Size = New System.Drawing.Size(24, 24)
        Me.chkPower1.TabIndex = 6
        Me.chkPower1.Text = "1"
        '
        'chkPower2
        '
        Me.chkPower2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPower2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPower2.Location = New System.Drawing.Point(240, 48)
        Me.chkPower2.Name = "chkPower2"
        Me.chkPower2.Size = New System.Drawing.Size(24, 24)
        Me.chkPower2.TabIndex = 7
        Me.chkPower2.Text = "2"
        '
        'chkPower3
        '
        Me.chkPower3.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPower3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPower3.Location = New System.Drawing.Point(272, 48)
        Me.chkPower3.Name = "chkPower3"
        Me.chkPower3.Size = New System.Drawing.Size(24, 24)
        Me.chkPower3.TabIndex = 8
        Me.chkPower3.Text = "3"
        '
        'chkPower4
        '
        Me.chkPower4.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPower4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPower4.Location = New System.Drawing.Point(304, 48)
        Me.chkPower4.Name = "chkPower4"
        Me.chkPower4.Size = New System.Drawing.Size(24, 24)
        Me.chkPower4.TabIndex = 9
        Me.chkPower4.Text = "4"
        '
        'chkPower5
        '
        Me.chkPower5.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPower5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPower5.Location = New System.Drawing.Point(336, 48)
        Me.chkPower5.Name = "chkPower5"
        Me.chkPower5.Size = New System.Drawing.Size(24, 24)
        Me.chkPower5.TabIndex = 10
        Me.chkPower5.Text = "5"
        '
        'chkPowerOff
        '
        Me.chkPowerOff.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPowerOff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPowerOff.Location = New System.Drawing.Point(368, 48)
        Me.chkPowerOff.Name = "chkPowerOff"
        Me.chkPowerOff.Size = New System.Drawing.Size(32, 24)
        Me.chkPowerOff.TabIndex = 11
        Me.chkPowerOff.Text = "Off"
        '
        'cmdPatternsSmall
        '
        Me.cmdPatternsSmall.Image = CType(resources.GetObject("cmdPatternsSmall.Image"), System.Drawing.Image)
        Me.cmdPatternsSmall.Location = New System.Drawing.Point(72, 48)
        Me.cmdPatternsSmall.Name = "cmdPatternsSmall"
        Me.cmdPatternsSmall.Size = New System.Drawing.Size(32, 24)
        Me.cmdPatternsSmall.TabIndex = 12
        '
        'frmTBPatternPower
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 88)
        Me.Controls.Add(Me.cmdPatternsSmall)
        Me.Controls.Add(Me.chkPowerOff)
        Me.Controls.Add(Me.chkPower5)
        Me.Controls.Add(Me.chkPower4)
        Me.Controls.Add(Me.chkPower3)
        Me.Controls.Add(Me.chkPower2)
        Me.Controls.Add(Me.chkPower1)
        Me.Controls.Add(Me.cmdPatterns)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "frmTBPatternPower"
        Me.Text = "frmTBPatternPower"
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.cmdPatterns, 0)
        Me.Controls.SetChildIndex(Me.chkPower1, 0)
        Me.Controls.SetChildIndex(Me.chkPower2, 0)
        Me.Controls.SetChildIndex(Me.chkPower3, 0)
        Me.Controls.SetChildIndex(Me.chkPower4, 0)
        Me.Controls.SetChildIndex(Me.chkPower5, 0)
        Me.Controls.SetChildIndex(Me.chkPowerOff, 0)
        Me.Controls.SetChildIndex(Me.cmdPatternsSmall, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
