<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlFastSearchSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.fraConstraints = New System.Windows.Forms.GroupBox()
        Me.lblDeviationFunction = New System.Windows.Forms.Label()
        Me.lblMaxDrawdown = New System.Windows.Forms.Label()
        Me.cmbDeviationFunction = New System.Windows.Forms.ComboBox()
        Me.txtMaxDrawDown = New System.Windows.Forms.TextBox()
        Me.txtMinTrades = New System.Windows.Forms.TextBox()
        Me.txtMaxDeviation = New System.Windows.Forms.TextBox()
        Me.lblMinNumTrades = New System.Windows.Forms.Label()
        Me.lblMaxDeviation = New System.Windows.Forms.Label()
        Me.fraGASettings = New System.Windows.Forms.GroupBox()
        Me.lblStop = New System.Windows.Forms.Label()
        Me.lblIter = New System.Windows.Forms.Label()
        Me.optManual = New System.Windows.Forms.RadioButton()
        Me.optMaxIter = New System.Windows.Forms.RadioButton()
        Me.txtIterations = New System.Windows.Forms.TextBox()
        Me.lblIterations = New System.Windows.Forms.Label()
        Me.txtReinitialize = New System.Windows.Forms.TextBox()
        Me.lblReInitialize = New System.Windows.Forms.Label()
        Me.txtMutation = New System.Windows.Forms.TextBox()
        Me.txtCandidates = New System.Windows.Forms.TextBox()
        Me.lblRandomizationRate = New System.Windows.Forms.Label()
        Me.lblCandidates = New System.Windows.Forms.Label()
        Me.txtRandomization = New System.Windows.Forms.TextBox()
        Me.lblSearchRandomization = New System.Windows.Forms.Label()
        Me.lblFunction = New System.Windows.Forms.Label()
        Me.cmbFunction = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraConstraints.SuspendLayout()
        Me.fraGASettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraConstraints
        '
        Me.fraConstraints.Controls.Add(Me.lblDeviationFunction)
        Me.fraConstraints.Controls.Add(Me.lblMaxDrawdown)
        Me.fraConstraints.Controls.Add(Me.cmbDeviationFunction)
        Me.fraConstraints.Controls.Add(Me.txtMaxDrawDown)
        Me.fraConstraints.Controls.Add(Me.txtMinTrades)
        Me.fraConstraints.Controls.Add(Me.txtMaxDeviation)
        Me.fraConstraints.Controls.Add(Me.lblMinNumTrades)
        Me.fraConstraints.Controls.Add(Me.lblMaxDeviation)
        Me.fraConstraints.Location = New System.Drawing.Point(306, 0)
        Me.fraConstraints.Name = "fraConstraints"
        Me.fraConstraints.Size = New System.Drawing.Size(270, 169)
        Me.fraConstraints.TabIndex = 39
        Me.fraConstraints.TabStop = False
        Me.fraConstraints.Text = "Constraints"
        '
        'lblDeviationFunction
        '
        Me.lblDeviationFunction.BackColor = System.Drawing.SystemColors.Control
        Me.lblDeviationFunction.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDeviationFunction.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeviationFunction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDeviationFunction.Location = New System.Drawing.Point(6, 74)
        Me.lblDeviationFunction.Name = "lblDeviationFunction"
        Me.lblDeviationFunction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDeviationFunction.Size = New System.Drawing.Size(120, 16)
        Me.lblDeviationFunction.TabIndex = 37
        Me.lblDeviationFunction.Text = "Deviation Function:"
        '
        'lblMaxDrawdown
        '
        Me.lblMaxDrawdown.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxDrawdown.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxDrawdown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxDrawdown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxDrawdown.Location = New System.Drawing.Point(6, 47)
        Me.lblMaxDrawdown.Name = "lblMaxDrawdown"
        Me.lblMaxDrawdown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxDrawdown.Size = New System.Drawing.Size(120, 17)
        Me.lblMaxDrawdown.TabIndex = 30
        Me.lblMaxDrawdown.Text = "Max Draw Down (%):"
        '
        'cmbDeviationFunction
        '
        Me.cmbDeviationFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeviationFunction.Location = New System.Drawing.Point(147, 71)
        Me.cmbDeviationFunction.Name = "cmbDeviationFunction"
        Me.cmbDeviationFunction.Size = New System.Drawing.Size(114, 21)
        Me.cmbDeviationFunction.TabIndex = 36
        '
        'txtMaxDrawDown
        '
        Me.txtMaxDrawDown.AcceptsReturn = True
        Me.txtMaxDrawDown.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxDrawDown.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxDrawDown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxDrawDown.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxDrawDown.Location = New System.Drawing.Point(147, 44)
        Me.txtMaxDrawDown.MaxLength = 6
        Me.txtMaxDrawDown.Name = "txtMaxDrawDown"
        Me.txtMaxDrawDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxDrawDown.Size = New System.Drawing.Size(65, 20)
        Me.txtMaxDrawDown.TabIndex = 6
        '
        'txtMinTrades
        '
        Me.txtMinTrades.AcceptsReturn = True
        Me.txtMinTrades.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinTrades.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinTrades.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinTrades.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinTrades.Location = New System.Drawing.Point(147, 17)
        Me.txtMinTrades.MaxLength = 6
        Me.txtMinTrades.Name = "txtMinTrades"
        Me.txtMinTrades.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinTrades.Size = New System.Drawing.Size(65, 20)
        Me.txtMinTrades.TabIndex = 5
        '
        'txtMaxDeviation
        '
        Me.txtMaxDeviation.AcceptsReturn = True
        Me.txtMaxDeviation.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxDeviation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxDeviation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxDeviation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxDeviation.Location = New System.Drawing.Point(147, 96)
        Me.txtMaxDeviation.MaxLength = 6
        Me.txtMaxDeviation.Name = "txtMaxDeviation"
        Me.txtMaxDeviation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxDeviation.Size = New System.Drawing.Size(65, 20)
        Me.txtMaxDeviation.TabIndex = 7
        '
        'lblMinNumTrades
        '
        Me.lblMinNumTrades.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinNumTrades.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinNumTrades.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinNumTrades.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinNumTrades.Location = New System.Drawing.Point(6, 20)
        Me.lblMinNumTrades.Name = "lblMinNumTrades"
        Me.lblMinNumTrades.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinNumTrades.Size = New System.Drawing.Size(120, 16)
        Me.lblMinNumTrades.TabIndex = 28
        Me.lblMinNumTrades.Text = "Min Number of Trades:"
        '
        'lblMaxDeviation
        '
        Me.lblMaxDeviation.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxDeviation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxDeviation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxDeviation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxDeviation.Location = New System.Drawing.Point(6, 99)
        Me.lblMaxDeviation.Name = "lblMaxDeviation"
        Me.lblMaxDeviation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxDeviation.Size = New System.Drawing.Size(135, 16)
        Me.lblMaxDeviation.TabIndex = 35
        Me.lblMaxDeviation.Text = "Max FT/BT Deviation (%):"
        '
        'fraGASettings
        '
        Me.fraGASettings.BackColor = System.Drawing.SystemColors.Control
        Me.fraGASettings.Controls.Add(Me.lblStop)
        Me.fraGASettings.Controls.Add(Me.lblIter)
        Me.fraGASettings.Controls.Add(Me.optManual)
        Me.fraGASettings.Controls.Add(Me.optMaxIter)
        Me.fraGASettings.Controls.Add(Me.txtIterations)
        Me.fraGASettings.Controls.Add(Me.lblIterations)
        Me.fraGASettings.Controls.Add(Me.txtReinitialize)
        Me.fraGASettings.Controls.Add(Me.lblReInitialize)
        Me.fraGASettings.Controls.Add(Me.txtMutation)
        Me.fraGASettings.Controls.Add(Me.txtCandidates)
        Me.fraGASettings.Controls.Add(Me.lblRandomizationRate)
        Me.fraGASettings.Controls.Add(Me.lblCandidates)
        Me.fraGASettings.Controls.Add(Me.txtRandomization)
        Me.fraGASettings.Controls.Add(Me.lblSearchRandomization)
        Me.fraGASettings.Controls.Add(Me.lblFunction)
        Me.fraGASettings.Controls.Add(Me.cmbFunction)
        Me.fraGASettings.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraGASettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraGASettings.Location = New System.Drawing.Point(2, 0)
        Me.fraGASettings.Name = "fraGASettings"
        Me.fraGASettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraGASettings.Size = New System.Drawing.Size(302, 169)
        Me.fraGASettings.TabIndex = 38
        Me.fraGASettings.TabStop = False
        Me.fraGASettings.Text = "Fast Search Settings"
        '
        'lblStop
        '
        Me.lblStop.BackColor = System.Drawing.SystemColors.Control
        Me.lblStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStop.Location = New System.Drawing.Point(5, 149)
        Me.lblStop.Name = "lblStop"
        Me.lblStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStop.Size = New System.Drawing.Size(38, 16)
        Me.lblStop.TabIndex = 38
        Me.lblStop.Text = "Stop"
        '
        'lblIter
        '
        Me.lblIter.Location = New System.Drawing.Point(240, 148)
        Me.lblIter.Name = "lblIter"
        Me.lblIter.Size = New System.Drawing.Size(56, 16)
        Me.lblIter.TabIndex = 37
        Me.lblIter.Text = "iterations."
        '
        'optManual
        '
        Me.optManual.Location = New System.Drawing.Point(42, 148)
        Me.optManual.Name = "optManual"
        Me.optManual.Size = New System.Drawing.Size(73, 16)
        Me.optManual.TabIndex = 34
        Me.optManual.Text = "Automatic"
        '
        'optMaxIter
        '
        Me.optMaxIter.Checked = True
        Me.optMaxIter.Location = New System.Drawing.Point(121, 148)
        Me.optMaxIter.Name = "optMaxIter"
        Me.optMaxIter.Size = New System.Drawing.Size(50, 16)
        Me.optMaxIter.TabIndex = 35
        Me.optMaxIter.TabStop = True
        Me.optMaxIter.Text = "After"
        '
        'txtIterations
        '
        Me.txtIterations.AcceptsReturn = True
        Me.txtIterations.BackColor = System.Drawing.SystemColors.Window
        Me.txtIterations.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIterations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIterations.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIterations.Location = New System.Drawing.Point(177, 144)
        Me.txtIterations.MaxLength = 6
        Me.txtIterations.Name = "txtIterations"
        Me.txtIterations.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIterations.Size = New System.Drawing.Size(64, 20)
        Me.txtIterations.TabIndex = 36
        Me.txtIterations.Text = "10000"
        '
        'lblIterations
        '
        Me.lblIterations.BackColor = System.Drawing.SystemColors.Control
        Me.lblIterations.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIterations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIterations.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIterations.Location = New System.Drawing.Point(240, 125)
        Me.lblIterations.Name = "lblIterations"
        Me.lblIterations.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIterations.Size = New System.Drawing.Size(56, 19)
        Me.lblIterations.TabIndex = 33
        Me.lblIterations.Text = "iterations."
        '
        'txtReinitialize
        '
        Me.txtReinitialize.AcceptsReturn = True
        Me.txtReinitialize.BackColor = System.Drawing.SystemColors.Window
        Me.txtReinitialize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReinitialize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReinitialize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReinitialize.Location = New System.Drawing.Point(177, 121)
        Me.txtReinitialize.MaxLength = 6
        Me.txtReinitialize.Name = "txtReinitialize"
        Me.txtReinitialize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReinitialize.Size = New System.Drawing.Size(65, 20)
        Me.txtReinitialize.TabIndex = 4
        '
        'lblReInitialize
        '
        Me.lblReInitialize.BackColor = System.Drawing.SystemColors.Control
        Me.lblReInitialize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReInitialize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReInitialize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReInitialize.Location = New System.Drawing.Point(5, 125)
        Me.lblReInitialize.Name = "lblReInitialize"
        Me.lblReInitialize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReInitialize.Size = New System.Drawing.Size(144, 16)
        Me.lblReInitialize.TabIndex = 32
        Me.lblReInitialize.Text = "Reinitialize search every"
        '
        'txtMutation
        '
        Me.txtMutation.AcceptsReturn = True
        Me.txtMutation.BackColor = System.Drawing.SystemColors.Window
        Me.txtMutation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMutation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMutation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMutation.Location = New System.Drawing.Point(177, 97)
        Me.txtMutation.MaxLength = 6
        Me.txtMutation.Name = "txtMutation"
        Me.txtMutation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMutation.Size = New System.Drawing.Size(65, 20)
        Me.txtMutation.TabIndex = 1
        '
        'txtCandidates
        '
        Me.txtCandidates.AcceptsReturn = True
        Me.txtCandidates.BackColor = System.Drawing.SystemColors.Window
        Me.txtCandidates.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCandidates.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCandidates.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCandidates.Location = New System.Drawing.Point(177, 72)
        Me.txtCandidates.MaxLength = 6
        Me.txtCandidates.Name = "txtCandidates"
        Me.txtCandidates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCandidates.Size = New System.Drawing.Size(65, 20)
        Me.txtCandidates.TabIndex = 3
        '
        'lblRandomizationRate
        '
        Me.lblRandomizationRate.BackColor = System.Drawing.SystemColors.Control
        Me.lblRandomizationRate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRandomizationRate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRandomizationRate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRandomizationRate.Location = New System.Drawing.Point(5, 99)
        Me.lblRandomizationRate.Name = "lblRandomizationRate"
        Me.lblRandomizationRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRandomizationRate.Size = New System.Drawing.Size(144, 18)
        Me.lblRandomizationRate.TabIndex = 8
        Me.lblRandomizationRate.Text = "Randomization Rate (%):"
        '
        'lblCandidates
        '
        Me.lblCandidates.BackColor = System.Drawing.SystemColors.Control
        Me.lblCandidates.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCandidates.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCandidates.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCandidates.Location = New System.Drawing.Point(5, 75)
        Me.lblCandidates.Name = "lblCandidates"
        Me.lblCandidates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCandidates.Size = New System.Drawing.Size(88, 18)
        Me.lblCandidates.TabIndex = 6
        Me.lblCandidates.Text = "Candidates:"
        '
        'txtRandomization
        '
        Me.txtRandomization.AcceptsReturn = True
        Me.txtRandomization.BackColor = System.Drawing.SystemColors.Window
        Me.txtRandomization.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRandomization.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRandomization.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRandomization.Location = New System.Drawing.Point(177, 44)
        Me.txtRandomization.MaxLength = 6
        Me.txtRandomization.Name = "txtRandomization"
        Me.txtRandomization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRandomization.Size = New System.Drawing.Size(65, 20)
        Me.txtRandomization.TabIndex = 2
        '
        'lblSearchRandomization
        '
        Me.lblSearchRandomization.BackColor = System.Drawing.SystemColors.Control
        Me.lblSearchRandomization.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSearchRandomization.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchRandomization.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSearchRandomization.Location = New System.Drawing.Point(5, 48)
        Me.lblSearchRandomization.Name = "lblSearchRandomization"
        Me.lblSearchRandomization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSearchRandomization.Size = New System.Drawing.Size(165, 23)
        Me.lblSearchRandomization.TabIndex = 2
        Me.lblSearchRandomization.Text = "Seach Randomization Rate (%): "
        '
        'lblFunction
        '
        Me.lblFunction.Location = New System.Drawing.Point(5, 20)
        Me.lblFunction.Name = "lblFunction"
        Me.lblFunction.Size = New System.Drawing.Size(129, 16)
        Me.lblFunction.TabIndex = 25
        Me.lblFunction.Text = "Search Function:"
        '
        'cmbFunction
        '
        Me.cmbFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFunction.Location = New System.Drawing.Point(177, 17)
        Me.cmbFunction.Name = "cmbFunction"
        Me.cmbFunction.Size = New System.Drawing.Size(114, 22)
        Me.cmbFunction.TabIndex = 0
        '
        'ctlFastSearchSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fraConstraints)
        Me.Controls.Add(Me.fraGASettings)
        Me.Name = "ctlFastSearchSettings"
        Me.Size = New System.Drawing.Size(576, 171)
        Me.fraConstraints.ResumeLayout(False)
        Me.fraConstraints.PerformLayout()
        Me.fraGASettings.ResumeLayout(False)
        Me.fraGASettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraConstraints As System.Windows.Forms.GroupBox
    Friend WithEvents lblDeviationFunction As System.Windows.Forms.Label
    Friend WithEvents lblMaxDrawdown As System.Windows.Forms.Label
    Friend WithEvents cmbDeviationFunction As System.Windows.Forms.ComboBox
    Friend WithEvents txtMaxDrawDown As System.Windows.Forms.TextBox
    Friend WithEvents txtMinTrades As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxDeviation As System.Windows.Forms.TextBox
    Friend WithEvents lblMinNumTrades As System.Windows.Forms.Label
    Friend WithEvents lblMaxDeviation As System.Windows.Forms.Label
    Friend WithEvents fraGASettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblStop As System.Windows.Forms.Label
    Friend WithEvents lblIter As System.Windows.Forms.Label
    Friend WithEvents optManual As System.Windows.Forms.RadioButton
    Friend WithEvents optMaxIter As System.Windows.Forms.RadioButton
    Public WithEvents txtIterations As System.Windows.Forms.TextBox
    Friend WithEvents lblIterations As System.Windows.Forms.Label
    Friend WithEvents txtReinitialize As System.Windows.Forms.TextBox
    Friend WithEvents lblReInitialize As System.Windows.Forms.Label
    Friend WithEvents txtMutation As System.Windows.Forms.TextBox
    Friend WithEvents txtCandidates As System.Windows.Forms.TextBox
    Friend WithEvents lblRandomizationRate As System.Windows.Forms.Label
    Friend WithEvents lblCandidates As System.Windows.Forms.Label
    Friend WithEvents txtRandomization As System.Windows.Forms.TextBox
    Friend WithEvents lblSearchRandomization As System.Windows.Forms.Label
    Friend WithEvents lblFunction As System.Windows.Forms.Label
    Friend WithEvents cmbFunction As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
