<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlOutputSettings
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
        Me.fraOtherSettings = New System.Windows.Forms.GroupBox()
        Me.cmdOpenFolder = New System.Windows.Forms.Button()
        Me.chkAppendToFile = New System.Windows.Forms.CheckBox()
        Me.lblOuputFile = New System.Windows.Forms.Label()
        Me.txtOutputFile = New System.Windows.Forms.TextBox()
        Me.chkAutomatic = New System.Windows.Forms.CheckBox()
        Me.fraOtherSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraOtherSettings
        '
        Me.fraOtherSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraOtherSettings.Controls.Add(Me.chkAutomatic)
        Me.fraOtherSettings.Controls.Add(Me.cmdOpenFolder)
        Me.fraOtherSettings.Controls.Add(Me.chkAppendToFile)
        Me.fraOtherSettings.Controls.Add(Me.lblOuputFile)
        Me.fraOtherSettings.Controls.Add(Me.txtOutputFile)
        Me.fraOtherSettings.Location = New System.Drawing.Point(2, 0)
        Me.fraOtherSettings.Name = "fraOtherSettings"
        Me.fraOtherSettings.Size = New System.Drawing.Size(604, 49)
        Me.fraOtherSettings.TabIndex = 44
        Me.fraOtherSettings.TabStop = False
        Me.fraOtherSettings.Text = "Output Settings"
        '
        'cmdOpenFolder
        '
        Me.cmdOpenFolder.Location = New System.Drawing.Point(300, 16)
        Me.cmdOpenFolder.Name = "cmdOpenFolder"
        Me.cmdOpenFolder.Size = New System.Drawing.Size(78, 24)
        Me.cmdOpenFolder.TabIndex = 35
        Me.cmdOpenFolder.Text = "Open Folder"
        Me.cmdOpenFolder.UseVisualStyleBackColor = True
        '
        'chkAppendToFile
        '
        Me.chkAppendToFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAppendToFile.Checked = True
        Me.chkAppendToFile.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppendToFile.Location = New System.Drawing.Point(502, 19)
        Me.chkAppendToFile.Name = "chkAppendToFile"
        Me.chkAppendToFile.Size = New System.Drawing.Size(96, 20)
        Me.chkAppendToFile.TabIndex = 34
        Me.chkAppendToFile.Text = "Append to File"
        '
        'lblOuputFile
        '
        Me.lblOuputFile.Location = New System.Drawing.Point(8, 22)
        Me.lblOuputFile.Name = "lblOuputFile"
        Me.lblOuputFile.Size = New System.Drawing.Size(68, 16)
        Me.lblOuputFile.TabIndex = 31
        Me.lblOuputFile.Text = "Output file:"
        '
        'txtOutputFile
        '
        Me.txtOutputFile.Location = New System.Drawing.Point(107, 19)
        Me.txtOutputFile.Name = "txtOutputFile"
        Me.txtOutputFile.Size = New System.Drawing.Size(187, 20)
        Me.txtOutputFile.TabIndex = 32
        Me.txtOutputFile.Text = "SWOutput.txt"
        '
        'chkAutomatic
        '
        Me.chkAutomatic.AutoSize = True
        Me.chkAutomatic.Location = New System.Drawing.Point(384, 21)
        Me.chkAutomatic.Name = "chkAutomatic"
        Me.chkAutomatic.Size = New System.Drawing.Size(79, 17)
        Me.chkAutomatic.TabIndex = 36
        Me.chkAutomatic.Text = "Auto Name"
        '
        'ctlOutputSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fraOtherSettings)
        Me.Name = "ctlOutputSettings"
        Me.Size = New System.Drawing.Size(606, 53)
        Me.fraOtherSettings.ResumeLayout(False)
        Me.fraOtherSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraOtherSettings As GroupBox
    Friend WithEvents cmdOpenFolder As Button
    Friend WithEvents chkAppendToFile As CheckBox
    Friend WithEvents lblOuputFile As Label
    Friend WithEvents txtOutputFile As TextBox
    Friend WithEvents chkAutomatic As CheckBox
End Class
