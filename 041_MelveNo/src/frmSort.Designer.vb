<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSort
    Inherits DrasaDex.frmBase

    'Form overrides dispose to clean up the component list.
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
        Me.fraOrder1 = New System.Windows.Forms.GroupBox()
        Me.optDESC1 = New System.Windows.Forms.RadioButton()
        Me.optASC1 = New System.Windows.Forms.RadioButton()
        Me.cmbSort1 = New System.Windows.Forms.ComboBox()
        Me.fraOrder2 = New System.Windows.Forms.GroupBox()
        Me.optDESC2 = New System.Windows.Forms.RadioButton()
        Me.optASC2 = New System.Windows.Forms.RadioButton()
        Me.cmbSort2 = New System.Windows.Forms.ComboBox()
        Me.fraOrder3 = New System.Windows.Forms.GroupBox()
        Me.optDESC3 = New System.Windows.Forms.RadioButton()
        Me.optASC3 = New System.Windows.Forms.RadioButton()
        Me.cmbSort3 = New System.Windows.Forms.ComboBox()
        Me.fraOrder4 = New System.Windows.Forms.GroupBox()
        Me.optDESC4 = New System.Windows.Forms.RadioButton()
        Me.optASC4 = New System.Windows.Forms.RadioButton()
        Me.cmbSort4 = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDefault = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraOrder1.SuspendLayout()
        Me.fraOrder2.SuspendLayout()
        Me.fraOrder3.SuspendLayout()
        Me.fraOrder4.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraOrder1
        '
        Me.fraOrder1.Controls.Add(Me.optDESC1)
        Me.fraOrder1.Controls.Add(Me.optASC1)
        Me.fraOrder1.Controls.Add(Me.cmbSort1)
        Me.fraOrder1.Location = New System.Drawing.Point(9, 7)
        Me.fraOrder1.Name = "fraOrder1"
        Me.fraOrder1.Size = New System.Drawing.Size(299, 63)
        Me.fraOrder1.TabIndex = 0
        Me.fraOrder1.TabStop = False
        Me.fraOrder1.Text = "Sort by"
        '
        'optDESC1
        '
        Me.optDESC1.AutoSize = True
        Me.optDESC1.Location = New System.Drawing.Point(211, 40)
        Me.optDESC1.Name = "optDESC1"
        Me.optDESC1.Size = New System.Drawing.Size(82, 17)
        Me.optDESC1.TabIndex = 2
        Me.optDESC1.Text = "Descending"
        Me.optDESC1.UseVisualStyleBackColor = True
        '
        'optASC1
        '
        Me.optASC1.AutoSize = True
        Me.optASC1.Checked = True
        Me.optASC1.Location = New System.Drawing.Point(211, 20)
        Me.optASC1.Name = "optASC1"
        Me.optASC1.Size = New System.Drawing.Size(75, 17)
        Me.optASC1.TabIndex = 1
        Me.optASC1.TabStop = True
        Me.optASC1.Text = "Ascending"
        Me.optASC1.UseVisualStyleBackColor = True
        '
        'cmbSort1
        '
        Me.cmbSort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSort1.FormattingEnabled = True
        Me.cmbSort1.Location = New System.Drawing.Point(12, 21)
        Me.cmbSort1.Name = "cmbSort1"
        Me.cmbSort1.Size = New System.Drawing.Size(185, 21)
        Me.cmbSort1.Sorted = True
        Me.cmbSort1.TabIndex = 0
        '
        'fraOrder2
        '
        Me.fraOrder2.Controls.Add(Me.optDESC2)
        Me.fraOrder2.Controls.Add(Me.optASC2)
        Me.fraOrder2.Controls.Add(Me.cmbSort2)
        Me.fraOrder2.Location = New System.Drawing.Point(9, 76)
        Me.fraOrder2.Name = "fraOrder2"
        Me.fraOrder2.Size = New System.Drawing.Size(299, 63)
        Me.fraOrder2.TabIndex = 1
        Me.fraOrder2.TabStop = False
        Me.fraOrder2.Text = "Then by"
        '
        'optDESC2
        '
        Me.optDESC2.AutoSize = True
        Me.optDESC2.Location = New System.Drawing.Point(211, 40)
        Me.optDESC2.Name = "optDESC2"
        Me.optDESC2.Size = New System.Drawing.Size(82, 17)
        Me.optDESC2.TabIndex = 2
        Me.optDESC2.Text = "Descending"
        Me.optDESC2.UseVisualStyleBackColor = True
        '
        'optASC2
        '
        Me.optASC2.AutoSize = True
        Me.optASC2.Checked = True
        Me.optASC2.Location = New System.Drawing.Point(211, 20)
        Me.optASC2.Name = "optASC2"
        Me.optASC2.Size = New System.Drawing.Size(75, 17)
        Me.optASC2.TabIndex = 1
        Me.optASC2.TabStop = True
        Me.optASC2.Text = "Ascending"
        Me.optASC2.UseVisualStyleBackColor = True
        '
        'cmbSort2
        '
        Me.cmbSort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSort2.FormattingEnabled = True
        Me.cmbSort2.Location = New System.Drawing.Point(12, 21)
        Me.cmbSort2.Name = "cmbSort2"
        Me.cmbSort2.Size = New System.Drawing.Size(185, 21)
        Me.cmbSort2.Sorted = True
        Me.cmbSort2.TabIndex = 0
        '
        'fraOrder3
        '
        Me.fraOrder3.Controls.Add(Me.optDESC3)
        Me.fraOrder3.Controls.Add(Me.optASC3)
        Me.fraOrder3.Controls.Add(Me.cmbSort3)
        Me.fraOrder3.Location = New System.Drawing.Point(9, 145)
        Me.fraOrder3.Name = "fraOrder3"
        Me.fraOrder3.Size = New System.Drawing.Size(299, 63)
        Me.fraOrder3.TabIndex = 2
        Me.fraOrder3.TabStop = False
        Me.fraOrder3.Text = "Then by"
        '
        'optDESC3
        '
        Me.optDESC3.AutoSize = True
        Me.optDESC3.Location = New System.Drawing.Point(211, 40)
        Me.optDESC3.Name = "optDESC3"
        Me.optDESC3.Size = New System.Drawing.Size(82, 17)
        Me.optDESC3.TabIndex = 2
        Me.optDESC3.Text = "Descending"
        Me.optDESC3.UseVisualStyleBackColor = True
        '
        'optASC3
        '
        Me.optASC3.AutoSize = True
        Me.optASC3.Checked = True
        Me.optASC3.Location = New System.Drawing.Point(211, 20)
        Me.optASC3.Name = "optASC3"
        Me.optASC3.Size = New System.Drawing.Size(75, 17)
        Me.optASC3.TabIndex = 1
        Me.optASC3.TabStop = True
        Me.optASC3.Text = "Ascending"
        Me.optASC3.UseVisualStyleBackColor = True
        '
        'cmbSort3
        '
        Me.cmbSort3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSort3.FormattingEnabled = True
        Me.cmbSort3.Location = New System.Drawing.Point(12, 21)
        Me.cmbSort3.Name = "cmbSort3"
        Me.cmbSort3.Size = New System.Drawing.Size(185, 21)
        Me.cmbSort3.Sorted = True
        Me.cmbSort3.TabIndex = 0
        '
        'fraOrder4
        '
        Me.fraOrder4.Controls.Add(Me.optDESC4)
        Me.fraOrder4.Controls.Add(Me.optASC4)
        Me.fraOrder4.Controls.Add(Me.cmbSort4)
        Me.fraOrder4.Location = New System.Drawing.Point(9, 214)
        Me.fraOrder4.Name = "fraOrder4"
        Me.fraOrder4.Size = New System.Drawing.Size(299, 63)
        Me.fraOrder4.TabIndex = 3
        Me.fraOrder4.TabStop = False
        Me.fraOrder4.Text = "Then by"
        '
        'optDESC4
        '
        Me.optDESC4.AutoSize = True
        Me.optDESC4.Location = New System.Drawing.Point(211, 39)
        Me.optDESC4.Name = "optDESC4"
        Me.optDESC4.Size = New System.Drawing.Size(82, 17)
        Me.optDESC4.TabIndex = 2
        Me.optDESC4.Text = "Descending"
        Me.optDESC4.UseVisualStyleBackColor = True
        '
        'optASC4
        '
        Me.optASC4.AutoSize = True
        Me.optASC4.Checked = True
        Me.optASC4.Location = New System.Drawing.Point(211, 19)
        Me.optASC4.Name = "optASC4"
        Me.optASC4.Size = New System.Drawing.Size(75, 17)
        Me.optASC4.TabIndex = 1
        Me.optASC4.TabStop = True
        Me.optASC4.Text = "Ascending"
        Me.optASC4.UseVisualStyleBackColor = True
        '
        'cmbSort4
        '
        Me.cmbSort4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSort4.FormattingEnabled = True
        Me.cmbSort4.Location = New System.Drawing.Point(12, 21)
        Me.cmbSort4.Name = "cmbSort4"
        Me.cmbSort4.Size = New System.Drawing.Size(185, 21)
        Me.cmbSort4.Sorted = True
        Me.cmbSort4.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(243, 293)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(65, 31)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(172, 293)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(65, 31)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDefault
        '
        Me.cmdDefault.Location = New System.Drawing.Point(9, 293)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(65, 31)
        Me.cmdDefault.TabIndex = 4
        Me.cmdDefault.Text = "&Default"
        Me.cmdDefault.UseVisualStyleBackColor = True
        '
        'frmSort
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(315, 328)
        Me.Controls.Add(Me.cmdDefault)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraOrder4)
        Me.Controls.Add(Me.fraOrder3)
        Me.Controls.Add(Me.fraOrder2)
        Me.Controls.Add(Me.fraOrder1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSort"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sort"
        Me.fraOrder1.ResumeLayout(False)
        Me.fraOrder1.PerformLayout()
        Me.fraOrder2.ResumeLayout(False)
        Me.fraOrder2.PerformLayout()
        Me.fraOrder3.ResumeLayout(False)
        Me.fraOrder3.PerformLayout()
        Me.fraOrder4.ResumeLayout(False)
        Me.fraOrder4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents fraOrder1 As System.Windows.Forms.GroupBox
    Friend WithEvents optDESC1 As System.Windows.Forms.RadioButton
    Friend WithEvents optASC1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbSort1 As System.Windows.Forms.ComboBox
    Friend WithEvents fraOrder2 As System.Windows.Forms.GroupBox
    Friend WithEvents optDESC2 As System.Windows.Forms.RadioButton
    Friend WithEvents optASC2 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbSort2 As System.Windows.Forms.ComboBox
    Friend WithEvents fraOrder3 As System.Windows.Forms.GroupBox
    Friend WithEvents optDESC3 As System.Windows.Forms.RadioButton
    Friend WithEvents optASC3 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbSort3 As System.Windows.Forms.ComboBox
    Friend WithEvents fraOrder4 As System.Windows.Forms.GroupBox
    Friend WithEvents optDESC4 As System.Windows.Forms.RadioButton
    Friend WithEvents optASC4 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbSort4 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDefault As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
