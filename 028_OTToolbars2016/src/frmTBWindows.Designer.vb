Partial Class frmTBWindows
	Inherits frmTBBase
	
	'UPGRADE_NOTE: Form overrides dispose to clean up component list. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				'UPGRADE_NOTE: Object components may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	Friend WithEvents lblDescription As System.Windows.Forms.Label
	Friend WithEvents chkLocked As System.Windows.Forms.CheckBox
	Friend WithEvents optHorizontal As System.Windows.Forms.RadioButton
	Friend WithEvents optVertical As System.Windows.Forms.RadioButton
	Friend WithEvents optCascade As System.Windows.Forms.RadioButton
	
	'This procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTBWindows))
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.chkLocked = New System.Windows.Forms.CheckBox()
        Me.optHorizontal = New System.Windows.Forms.RadioButton()
        Me.optVertical = New System.Windows.Forms.RadioButton()
        Me.optCascade = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(16, 56)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(48, 32)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.Text = "Window Style"
        '
        'chkLocked
        '
        Me.chkLocked.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkLocked.Image = CType(resources.GetObject("chkLocked.Image"), System.Drawing.Image)
        Me.chkLocked.Location = New System.Drawing.Point(192, 56)
        Me.chkLocked.Name = "chkLocked"
        Me.chkLocked.Size = New System.Drawing.Size(32, 32)
        Me.chkLocked.TabIndex = 7
        '
        'optHorizontal
        '
        Me.optHorizontal.Appearance = System.Windows.Forms.Appearance.Button
        Me.optHorizontal.Image = CType(resources.GetObject("optHorizontal.Image"), System.Drawing.Image)
        Me.optHorizontal.Location = New System.Drawing.Point(72, 56)
        Me.optHorizontal.Name = "optHorizontal"
        Me.optHorizontal.Size = New System.Drawing.Size(32, 32)
        Me.optHorizontal.TabIndex = 8
        '
        'optVertical
        '
        Me.optVertical.Appearance = System.Windows.Forms.Appearance.Button
        Me.optVertical.Image = CType(resources.GetObject("optVertical.Image"), System.Drawing.Image)
        Me.optVertical.Location = New System.Drawing.Point(112, 56)
        Me.optVertical.Name = "optVertical"
        Me.optVertical.Size = New System.Drawing.Size(32, 32)
        Me.optVertical.TabIndex = 9
        '
        'optCascade
        '
        Me.optCascade.Appearance = System.Windows.Forms.Appearance.Button
        Me.optCascade.Image = CType(resources.GetObject("optCascade.Image"), System.Drawing.Image)
        Me.optCascade.Location = New System.Drawing.Point(152, 56)
        Me.optCascade.Name = "optCascade"
        Me.optCascade.Size = New System.Drawing.Size(32, 32)
        Me.optCascade.TabIndex = 10
        '
        'frmTBWindows
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(280, 96)
        Me.Controls.Add(Me.optCascade)
        Me.Controls.Add(Me.optVertical)
        Me.Controls.Add(Me.optHorizontal)
        Me.Controls.Add(Me.chkLocked)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "frmTBWindows"
        Me.Text = "frmTBWindows"
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.chkLocked, 0)
        Me.Controls.SetChildIndex(Me.optHorizontal, 0)
        Me.Controls.SetChildIndex(Me.optVertical, 0)
        Me.Controls.SetChildIndex(Me.optCascade, 0)
        Me.ResumeLayout(False)

	End Sub
End Class
