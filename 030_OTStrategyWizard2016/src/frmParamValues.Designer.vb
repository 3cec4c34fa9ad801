<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParamValues
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtIncrement As System.Windows.Forms.TextBox
    Friend WithEvents optOptimize As System.Windows.Forms.RadioButton
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblIncrement As System.Windows.Forms.Label
    Friend WithEvents txtDefault As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents optTrue As System.Windows.Forms.RadioButton
    Friend WithEvents optFalse As System.Windows.Forms.RadioButton
    Friend WithEvents pnlBoolean As System.Windows.Forms.Panel
    Friend WithEvents pnlOptimizeBool As System.Windows.Forms.Panel
    Friend WithEvents lblBoolOptimize As System.Windows.Forms.Label
    Friend WithEvents optFixedValue As System.Windows.Forms.RadioButton
    Friend WithEvents optCustom As System.Windows.Forms.RadioButton
    Friend WithEvents txtCustom As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParamValues))
        Me.txtIncrement = New System.Windows.Forms.TextBox()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.optOptimize = New System.Windows.Forms.RadioButton()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblIncrement = New System.Windows.Forms.Label()
        Me.txtDefault = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.optTrue = New System.Windows.Forms.RadioButton()
        Me.optFalse = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBoolean = New System.Windows.Forms.Panel()
        Me.pnlOptimizeBool = New System.Windows.Forms.Panel()
        Me.lblBoolOptimize = New System.Windows.Forms.Label()
        Me.optFixedValue = New System.Windows.Forms.RadioButton()
        Me.optCustom = New System.Windows.Forms.RadioButton()
        Me.txtCustom = New System.Windows.Forms.TextBox()
        Me.pnlBoolean.SuspendLayout()
        Me.pnlOptimizeBool.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtIncrement
        '
        Me.txtIncrement.Location = New System.Drawing.Point(128, 72)
        Me.txtIncrement.Name = "txtIncrement"
        Me.txtIncrement.Size = New System.Drawing.Size(64, 20)
        Me.txtIncrement.TabIndex = 3
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(128, 48)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(64, 20)
        Me.txtMax.TabIndex = 2
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(128, 24)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(64, 20)
        Me.txtMin.TabIndex = 1
        '
        'optOptimize
        '
        Me.optOptimize.Location = New System.Drawing.Point(4, 4)
        Me.optOptimize.Name = "optOptimize"
        Me.optOptimize.Size = New System.Drawing.Size(152, 20)
        Me.optOptimize.TabIndex = 0
        Me.optOptimize.Text = "Optimize Value:"
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(28, 28)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(92, 16)
        Me.lblMin.TabIndex = 17
        Me.lblMin.Text = "Min:"
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(28, 52)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(92, 16)
        Me.lblMax.TabIndex = 18
        Me.lblMax.Text = "Max:"
        '
        'lblIncrement
        '
        Me.lblIncrement.Location = New System.Drawing.Point(28, 76)
        Me.lblIncrement.Name = "lblIncrement"
        Me.lblIncrement.Size = New System.Drawing.Size(92, 16)
        Me.lblIncrement.TabIndex = 19
        Me.lblIncrement.Text = "Increment:"
        '
        'txtDefault
        '
        Me.txtDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtDefault.Location = New System.Drawing.Point(128, 159)
        Me.txtDefault.Name = "txtDefault"
        Me.txtDefault.Size = New System.Drawing.Size(64, 20)
        Me.txtDefault.TabIndex = 5
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(58, 190)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(130, 190)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 24)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "&OK"
        '
        'optTrue
        '
        Me.optTrue.AutoSize = True
        Me.optTrue.Checked = True
        Me.optTrue.Location = New System.Drawing.Point(100, 3)
        Me.optTrue.Name = "optTrue"
        Me.optTrue.Size = New System.Drawing.Size(68, 17)
        Me.optTrue.TabIndex = 1
        Me.optTrue.TabStop = True
        Me.optTrue.Text = "Checked"
        '
        'optFalse
        '
        Me.optFalse.Location = New System.Drawing.Point(8, 3)
        Me.optFalse.Name = "optFalse"
        Me.optFalse.Size = New System.Drawing.Size(89, 17)
        Me.optFalse.TabIndex = 0
        Me.optFalse.Text = "Unchecked"
        '
        'pnlBoolean
        '
        Me.pnlBoolean.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlBoolean.Controls.Add(Me.optTrue)
        Me.pnlBoolean.Controls.Add(Me.optFalse)
        Me.pnlBoolean.Location = New System.Drawing.Point(23, 159)
        Me.pnlBoolean.Name = "pnlBoolean"
        Me.pnlBoolean.Size = New System.Drawing.Size(171, 22)
        Me.pnlBoolean.TabIndex = 22
        '
        'pnlOptimizeBool
        '
        Me.pnlOptimizeBool.Controls.Add(Me.lblBoolOptimize)
        Me.pnlOptimizeBool.Location = New System.Drawing.Point(23, 24)
        Me.pnlOptimizeBool.Name = "pnlOptimizeBool"
        Me.pnlOptimizeBool.Size = New System.Drawing.Size(171, 70)
        Me.pnlOptimizeBool.TabIndex = 23
        '
        'lblBoolOptimize
        '
        Me.lblBoolOptimize.Location = New System.Drawing.Point(5, 8)
        Me.lblBoolOptimize.Name = "lblBoolOptimize"
        Me.lblBoolOptimize.Size = New System.Drawing.Size(158, 39)
        Me.lblBoolOptimize.TabIndex = 0
        Me.lblBoolOptimize.Text = "Run with Checked and Unchecked"
        '
        'optFixedValue
        '
        Me.optFixedValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optFixedValue.Location = New System.Drawing.Point(4, 139)
        Me.optFixedValue.Name = "optFixedValue"
        Me.optFixedValue.Size = New System.Drawing.Size(152, 20)
        Me.optFixedValue.TabIndex = 4
        Me.optFixedValue.Text = "Fixed Value:"
        '
        'optCustom
        '
        Me.optCustom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optCustom.Location = New System.Drawing.Point(4, 98)
        Me.optCustom.Name = "optCustom"
        Me.optCustom.Size = New System.Drawing.Size(152, 20)
        Me.optCustom.TabIndex = 24
        Me.optCustom.Text = "Custom Optimization:"
        '
        'txtCustom
        '
        Me.txtCustom.AcceptsReturn = True
        Me.txtCustom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtCustom.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustom.Location = New System.Drawing.Point(23, 119)
        Me.txtCustom.MaxLength = 120
        Me.txtCustom.Name = "txtCustom"
        Me.txtCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustom.Size = New System.Drawing.Size(171, 20)
        Me.txtCustom.TabIndex = 65
        Me.txtCustom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmParamValues
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(198, 215)
        Me.Controls.Add(Me.txtCustom)
        Me.Controls.Add(Me.optCustom)
        Me.Controls.Add(Me.pnlOptimizeBool)
        Me.Controls.Add(Me.pnlBoolean)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtDefault)
        Me.Controls.Add(Me.txtIncrement)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.lblIncrement)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.lblMin)
        Me.Controls.Add(Me.optOptimize)
        Me.Controls.Add(Me.optFixedValue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParamValues"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parameter Values"
        Me.pnlBoolean.ResumeLayout(False)
        Me.pnlBoolean.PerformLayout()
        Me.pnlOptimizeBool.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
