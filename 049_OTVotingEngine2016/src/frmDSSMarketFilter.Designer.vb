<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDSSMarketFilter
    Inherits System.Windows.Forms.Form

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
        Me.grpName = New System.Windows.Forms.GroupBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpVBAFormula = New System.Windows.Forms.GroupBox()
        Me.cmbTimeframe = New System.Windows.Forms.ComboBox()
        Me.lblTimeframe = New System.Windows.Forms.Label()
        Me.txtSymbol = New System.Windows.Forms.TextBox()
        Me.lblSymbol = New System.Windows.Forms.Label()
        Me.btnEditFormula = New System.Windows.Forms.Button()
        Me.pnlVBAFormula = New System.Windows.Forms.Panel()
        Me.grpAllocation = New System.Windows.Forms.GroupBox()
        Me.txtMaxShorts = New System.Windows.Forms.TextBox()
        Me.txtMaxLongPerc = New System.Windows.Forms.TextBox()
        Me.txtMinLongPerc = New System.Windows.Forms.TextBox()
        Me.txtMaxLongs = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.grpName.SuspendLayout()
        Me.grpVBAFormula.SuspendLayout()
        Me.grpAllocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpName
        '
        Me.grpName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.grpName.Controls.Add(Me.txtName)
        Me.grpName.Location = New System.Drawing.Point(10, 6)
        Me.grpName.Name = "grpName"
        Me.grpName.Size = New System.Drawing.Size(347, 44)
        Me.grpName.TabIndex = 8
        Me.grpName.TabStop = False
        Me.grpName.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(9, 17)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(328, 20)
        Me.txtName.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(100, 294)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(276, 294)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(82, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "Save"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpVBAFormula
        '
        Me.grpVBAFormula.Anchor = CType(((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right) _
            Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.grpVBAFormula.Controls.Add(Me.cmbTimeframe)
        Me.grpVBAFormula.Controls.Add(Me.lblTimeframe)
        Me.grpVBAFormula.Controls.Add(Me.txtSymbol)
        Me.grpVBAFormula.Controls.Add(Me.lblSymbol)
        Me.grpVBAFormula.Controls.Add(Me.btnEditFormula)
        Me.grpVBAFormula.Controls.Add(Me.pnlVBAFormula)
        Me.grpVBAFormula.Location = New System.Drawing.Point(12, 55)
        Me.grpVBAFormula.Name = "grpVBAFormula"
        Me.grpVBAFormula.Size = New System.Drawing.Size(346, 160)
        Me.grpVBAFormula.TabIndex = 5
        Me.grpVBAFormula.TabStop = False
        Me.grpVBAFormula.Text = "Formula"
        '
        'cmbTimeframe
        '
        Me.cmbTimeframe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbTimeframe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTimeframe.FormattingEnabled = True
        Me.cmbTimeframe.Location = New System.Drawing.Point(170, 134)
        Me.cmbTimeframe.Name = "cmbTimeframe"
        Me.cmbTimeframe.Size = New System.Drawing.Size(95, 21)
        Me.cmbTimeframe.TabIndex = 11
        '
        'lblTimeframe
        '
        Me.lblTimeframe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTimeframe.AutoSize = True
        Me.lblTimeframe.Location = New System.Drawing.Point(109, 138)
        Me.lblTimeframe.Name = "lblTimeframe"
        Me.lblTimeframe.Size = New System.Drawing.Size(59, 13)
        Me.lblTimeframe.TabIndex = 10
        Me.lblTimeframe.Text = "Timeframe:"
        '
        'txtSymbol
        '
        Me.txtSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSymbol.Location = New System.Drawing.Point(47, 135)
        Me.txtSymbol.MaxLength = 250
        Me.txtSymbol.Name = "txtSymbol"
        Me.txtSymbol.Size = New System.Drawing.Size(52, 20)
        Me.txtSymbol.TabIndex = 6
        '
        'lblSymbol
        '
        Me.lblSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSymbol.Location = New System.Drawing.Point(3, 138)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(56, 16)
        Me.lblSymbol.TabIndex = 5
        Me.lblSymbol.Text = "Symbol:"
        '
        'btnEditFormula
        '
        Me.btnEditFormula.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditFormula.Location = New System.Drawing.Point(276, 135)
        Me.btnEditFormula.Name = "btnEditFormula"
        Me.btnEditFormula.Size = New System.Drawing.Size(63, 21)
        Me.btnEditFormula.TabIndex = 1
        Me.btnEditFormula.Text = "Edit..."
        Me.btnEditFormula.UseVisualStyleBackColor = True
        '
        'pnlVBAFormula
        '
        Me.pnlVBAFormula.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVBAFormula.Location = New System.Drawing.Point(8, 16)
        Me.pnlVBAFormula.Name = "pnlVBAFormula"
        Me.pnlVBAFormula.Size = New System.Drawing.Size(330, 113)
        Me.pnlVBAFormula.TabIndex = 12
        '
        'grpAllocation
        '
        Me.grpAllocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAllocation.Controls.Add(Me.txtMaxShorts)
        Me.grpAllocation.Controls.Add(Me.txtMaxLongPerc)
        Me.grpAllocation.Controls.Add(Me.txtMinLongPerc)
        Me.grpAllocation.Controls.Add(Me.txtMaxLongs)
        Me.grpAllocation.Controls.Add(Me.Label4)
        Me.grpAllocation.Controls.Add(Me.Label2)
        Me.grpAllocation.Controls.Add(Me.Label6)
        Me.grpAllocation.Controls.Add(Me.Label5)
        Me.grpAllocation.Controls.Add(Me.Label3)
        Me.grpAllocation.Controls.Add(Me.Label1)
        Me.grpAllocation.Location = New System.Drawing.Point(12, 219)
        Me.grpAllocation.Name = "grpAllocation"
        Me.grpAllocation.Size = New System.Drawing.Size(345, 69)
        Me.grpAllocation.TabIndex = 10
        Me.grpAllocation.TabStop = False
        Me.grpAllocation.Text = "Allocation"
        '
        'txtMaxShorts
        '
        Me.txtMaxShorts.Location = New System.Drawing.Point(74, 43)
        Me.txtMaxShorts.Name = "txtMaxShorts"
        Me.txtMaxShorts.Size = New System.Drawing.Size(36, 20)
        Me.txtMaxShorts.TabIndex = 14
        '
        'txtMaxLongPerc
        '
        Me.txtMaxLongPerc.Location = New System.Drawing.Point(235, 43)
        Me.txtMaxLongPerc.Name = "txtMaxLongPerc"
        Me.txtMaxLongPerc.Size = New System.Drawing.Size(36, 20)
        Me.txtMaxLongPerc.TabIndex = 14
        '
        'txtMinLongPerc
        '
        Me.txtMinLongPerc.Location = New System.Drawing.Point(235, 17)
        Me.txtMinLongPerc.Name = "txtMinLongPerc"
        Me.txtMinLongPerc.Size = New System.Drawing.Size(36, 20)
        Me.txtMinLongPerc.TabIndex = 14
        '
        'txtMaxLongs
        '
        Me.txtMaxLongs.Location = New System.Drawing.Point(74, 17)
        Me.txtMaxLongs.Name = "txtMaxLongs"
        Me.txtMaxLongs.Size = New System.Drawing.Size(36, 20)
        Me.txtMaxLongs.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(167, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Max Long%:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Max Shorts:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(271, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(15, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(271, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "%"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(167, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Min Long%:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Max Longs:"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAs.Location = New System.Drawing.Point(188, 294)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(82, 23)
        Me.btnSaveAs.TabIndex = 6
        Me.btnSaveAs.Text = "Save As..."
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'frmDSSMarketFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 322)
        Me.Controls.Add(Me.grpAllocation)
        Me.Controls.Add(Me.grpName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpVBAFormula)
        Me.Name = "frmDSSMarketFilter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Market Balance"
        Me.grpName.ResumeLayout(False)
        Me.grpName.PerformLayout()
        Me.grpVBAFormula.ResumeLayout(False)
        Me.grpVBAFormula.PerformLayout()
        Me.grpAllocation.ResumeLayout(False)
        Me.grpAllocation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpName As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpVBAFormula As System.Windows.Forms.GroupBox
    Friend WithEvents txtSymbol As System.Windows.Forms.TextBox
    Friend WithEvents lblSymbol As System.Windows.Forms.Label
    Friend WithEvents btnEditFormula As System.Windows.Forms.Button
    Friend WithEvents cmbTimeframe As System.Windows.Forms.ComboBox
    Friend WithEvents lblTimeframe As System.Windows.Forms.Label
    Friend WithEvents grpAllocation As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMaxShorts As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxLongPerc As System.Windows.Forms.TextBox
    Friend WithEvents txtMinLongPerc As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxLongs As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnlVBAFormula As System.Windows.Forms.Panel
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
End Class
