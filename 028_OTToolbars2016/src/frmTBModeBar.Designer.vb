<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmTBModeBar
    Inherits DrasaDex.frmBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkRealMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkGameMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkLabMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoteMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkSimulationMode As System.Windows.Forms.CheckBox
    Friend WithEvents lblRealMode As System.Windows.Forms.Label
    Friend WithEvents lblGameMode As System.Windows.Forms.Label
    Friend WithEvents lblLabMode As System.Windows.Forms.Label
    Friend WithEvents lblAutoMode As System.Windows.Forms.Label
    Friend WithEvents lblRemoteMode As System.Windows.Forms.Label
    Friend WithEvents lblSimulationMode As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdTitle As System.Windows.Forms.Button
    Friend WithEvents lblHotStrategyFinderMode As System.Windows.Forms.Label
    Friend WithEvents chkHotStrategyFinderMode As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBModeBar))
        Me.chkRealMode = New System.Windows.Forms.CheckBox()
        Me.chkGameMode = New System.Windows.Forms.CheckBox()
        Me.chkLabMode = New System.Windows.Forms.CheckBox()
        Me.chkAutoMode = New System.Windows.Forms.CheckBox()
        Me.chkRemoteMode = New System.Windows.Forms.CheckBox()
        Me.chkSimulationMode = New System.Windows.Forms.CheckBox()
        Me.lblRealMode = New System.Windows.Forms.Label()
        Me.lblGameMode = New System.Windows.Forms.Label()
        Me.lblLabMode = New System.Windows.Forms.Label()
        Me.lblAutoMode = New System.Windows.Forms.Label()
        Me.lblRemoteMode = New System.Windows.Forms.Label()
        Me.lblSimulationMode = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdTitle = New System.Windows.Forms.Button()
        Me.lblHotStrategyFinderMode = New System.Windows.Forms.Label()
        Me.chkHotStrategyFinderMode = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkRealMode
        '
        Me.chkRealMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRealMode.AutoCheck = False
        Me.chkRealMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chkRealMode.FlatAppearance.BorderColor = System.Drawing.Color.Yellow
        Me.chkRealMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkRealMode.Image = CType(resources.GetObject("chkRealMode.Image"), System.Drawing.Image)
        Me.chkRealMode.Location = New System.Drawing.Point(11, 38)
        Me.chkRealMode.Name = "chkRealMode"
        Me.chkRealMode.Size = New System.Drawing.Size(49, 44)
        Me.chkRealMode.TabIndex = 9
        Me.chkRealMode.UseVisualStyleBackColor = True
        '
        'chkGameMode
        '
        Me.chkGameMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkGameMode.AutoCheck = False
        Me.chkGameMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chkGameMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkGameMode.Image = CType(resources.GetObject("chkGameMode.Image"), System.Drawing.Image)
        Me.chkGameMode.Location = New System.Drawing.Point(12, 101)
        Me.chkGameMode.Name = "chkGameMode"
        Me.chkGameMode.Size = New System.Drawing.Size(49, 44)
        Me.chkGameMode.TabIndex = 10
        Me.chkGameMode.UseVisualStyleBackColor = True
        '
        'chkLabMode
        '
        Me.chkLabMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkLabMode.AutoCheck = False
        Me.chkLabMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chkLabMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkLabMode.Image = CType(resources.GetObject("chkLabMode.Image"), System.Drawing.Image)
        Me.chkLabMode.Location = New System.Drawing.Point(12, 164)
        Me.chkLabMode.Name = "chkLabMode"
        Me.chkLabMode.Size = New System.Drawing.Size(49, 44)
        Me.chkLabMode.TabIndex = 11
        Me.chkLabMode.UseVisualStyleBackColor = True
        '
        'chkAutoMode
        '
        Me.chkAutoMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkAutoMode.AutoCheck = False
        Me.chkAutoMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chkAutoMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkAutoMode.Image = CType(resources.GetObject("chkAutoMode.Image"), System.Drawing.Image)
        Me.chkAutoMode.Location = New System.Drawing.Point(11, 227)
        Me.chkAutoMode.Name = "chkAutoMode"
        Me.chkAutoMode.Size = New System.Drawing.Size(49, 44)
        Me.chkAutoMode.TabIndex = 12
        Me.chkAutoMode.UseVisualStyleBackColor = True
        '
        'chkRemoteMode
        '
        Me.chkRemoteMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRemoteMode.AutoCheck = False
        Me.chkRemoteMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chkRemoteMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkRemoteMode.Image = CType(resources.GetObject("chkRemoteMode.Image"), System.Drawing.Image)
        Me.chkRemoteMode.Location = New System.Drawing.Point(11, 290)
        Me.chkRemoteMode.Name = "chkRemoteMode"
        Me.chkRemoteMode.Size = New System.Drawing.Size(49, 44)
        Me.chkRemoteMode.TabIndex = 13
        Me.chkRemoteMode.UseVisualStyleBackColor = True
        '
        'chkSimulationMode
        '
        Me.chkSimulationMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSimulationMode.AutoCheck = False
        Me.chkSimulationMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chkSimulationMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkSimulationMode.Image = CType(resources.GetObject("chkSimulationMode.Image"), System.Drawing.Image)
        Me.chkSimulationMode.Location = New System.Drawing.Point(11, 353)
        Me.chkSimulationMode.Name = "chkSimulationMode"
        Me.chkSimulationMode.Size = New System.Drawing.Size(49, 44)
        Me.chkSimulationMode.TabIndex = 14
        Me.chkSimulationMode.UseVisualStyleBackColor = True
        '
        'lblRealMode
        '
        Me.lblRealMode.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblRealMode.Location = New System.Drawing.Point(19, 85)
        Me.lblRealMode.Name = "lblRealMode"
        Me.lblRealMode.Size = New System.Drawing.Size(29, 13)
        Me.lblRealMode.TabIndex = 15
        Me.lblRealMode.Text = "Real"
        Me.lblRealMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblGameMode
        '
        Me.lblGameMode.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblGameMode.Location = New System.Drawing.Point(19, 148)
        Me.lblGameMode.Name = "lblGameMode"
        Me.lblGameMode.Size = New System.Drawing.Size(35, 13)
        Me.lblGameMode.TabIndex = 16
        Me.lblGameMode.Text = "Game"
        Me.lblGameMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabMode
        '
        Me.lblLabMode.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblLabMode.Location = New System.Drawing.Point(23, 211)
        Me.lblLabMode.Name = "lblLabMode"
        Me.lblLabMode.Size = New System.Drawing.Size(25, 13)
        Me.lblLabMode.TabIndex = 17
        Me.lblLabMode.Text = "Lab"
        Me.lblLabMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAutoMode
        '
        Me.lblAutoMode.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblAutoMode.Location = New System.Drawing.Point(19, 274)
        Me.lblAutoMode.Name = "lblAutoMode"
        Me.lblAutoMode.Size = New System.Drawing.Size(29, 13)
        Me.lblAutoMode.TabIndex = 18
        Me.lblAutoMode.Text = "Auto"
        Me.lblAutoMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblRemoteMode
        '
        Me.lblRemoteMode.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblRemoteMode.Location = New System.Drawing.Point(16, 337)
        Me.lblRemoteMode.Name = "lblRemoteMode"
        Me.lblRemoteMode.Size = New System.Drawing.Size(44, 13)
        Me.lblRemoteMode.TabIndex = 19
        Me.lblRemoteMode.Text = "Remote"
        Me.lblRemoteMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSimulationMode
        '
        Me.lblSimulationMode.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblSimulationMode.Location = New System.Drawing.Point(12, 400)
        Me.lblSimulationMode.Name = "lblSimulationMode"
        Me.lblSimulationMode.Size = New System.Drawing.Size(55, 26)
        Me.lblSimulationMode.TabIndex = 20
        Me.lblSimulationMode.Text = "Portfolio Simulation"
        Me.lblSimulationMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.Location = New System.Drawing.Point(120, 13)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(18, 16)
        Me.cmdClose.TabIndex = 23
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdTitle
        '
        Me.cmdTitle.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTitle.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTitle.Location = New System.Drawing.Point(11, 9)
        Me.cmdTitle.Name = "cmdTitle"
        Me.cmdTitle.Size = New System.Drawing.Size(74, 20)
        Me.cmdTitle.TabIndex = 24
        Me.cmdTitle.Text = "MODE"
        Me.cmdTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTitle.UseVisualStyleBackColor = False
        '
        'lblHotStrategyFinderMode
        '
        Me.lblHotStrategyFinderMode.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblHotStrategyFinderMode.Location = New System.Drawing.Point(12, 480)
        Me.lblHotStrategyFinderMode.Name = "lblHotStrategyFinderMode"
        Me.lblHotStrategyFinderMode.Size = New System.Drawing.Size(55, 40)
        Me.lblHotStrategyFinderMode.TabIndex = 25
        Me.lblHotStrategyFinderMode.Text = "Strategy Finder"
        Me.lblHotStrategyFinderMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'chkHotStrategyFinderMode
        '
        Me.chkHotStrategyFinderMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkHotStrategyFinderMode.AutoCheck = False
        Me.chkHotStrategyFinderMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chkHotStrategyFinderMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkHotStrategyFinderMode.Image = CType(resources.GetObject("chkHotStrategyFinderMode.Image"), System.Drawing.Image)
        Me.chkHotStrategyFinderMode.Location = New System.Drawing.Point(12, 432)
        Me.chkHotStrategyFinderMode.Name = "chkHotStrategyFinderMode"
        Me.chkHotStrategyFinderMode.Size = New System.Drawing.Size(49, 44)
        Me.chkHotStrategyFinderMode.TabIndex = 26
        Me.chkHotStrategyFinderMode.UseVisualStyleBackColor = True
        '
        'frmTBModeBar
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(160, 527)
        Me.Controls.Add(Me.chkHotStrategyFinderMode)
        Me.Controls.Add(Me.lblHotStrategyFinderMode)
        Me.Controls.Add(Me.cmdTitle)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblSimulationMode)
        Me.Controls.Add(Me.lblRemoteMode)
        Me.Controls.Add(Me.lblAutoMode)
        Me.Controls.Add(Me.lblLabMode)
        Me.Controls.Add(Me.lblGameMode)
        Me.Controls.Add(Me.lblRealMode)
        Me.Controls.Add(Me.chkSimulationMode)
        Me.Controls.Add(Me.chkRemoteMode)
        Me.Controls.Add(Me.chkAutoMode)
        Me.Controls.Add(Me.chkLabMode)
        Me.Controls.Add(Me.chkGameMode)
        Me.Controls.Add(Me.chkRealMode)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTBModeBar"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "frmTBModeBar"
        Me.ResumeLayout(False)

    End Sub

End Class
