Partial Class frmTBTradeScope

  Private components As System.ComponentModel.IContainer

  Friend WithEvents lblDescription As System.Windows.Forms.Label
  Friend WithEvents cmdEdit As System.Windows.Forms.Button
  Friend WithEvents cmdTemplates As System.Windows.Forms.Button
  Friend WithEvents optSymbol As System.Windows.Forms.RadioButton
  Friend WithEvents optGlobal As System.Windows.Forms.RadioButton
  Friend WithEvents cmbTradeScope As System.Windows.Forms.ComboBox

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

#Region "Windows Form Designer generated code"
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBTradeScope))
    Me.lblDescription = New System.Windows.Forms.Label
    Me.cmdEdit = New System.Windows.Forms.Button
    Me.cmbTradeScope = New System.Windows.Forms.ComboBox
    Me.cmdTemplates = New System.Windows.Forms.Button
    Me.optSymbol = New System.Windows.Forms.RadioButton
    Me.optGlobal = New System.Windows.Forms.RadioButton
    Me.SuspendLayout()
    '
    'lblDescription
    '
    Me.lblDescription.AutoSize = True
    Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDescription.Location = New System.Drawing.Point(3, 46)
    Me.lblDescription.Name = "lblDescription"
    Me.lblDescription.Size = New System.Drawing.Size(27, 13)
    Me.lblDescription.TabIndex = 2
    Me.lblDescription.Text = "TS:"
    '
    'cmdEdit
    '
    Me.cmdEdit.Image = CType(resources.GetObject("cmdEdit.Image"), System.Drawing.Image)
    Me.cmdEdit.Location = New System.Drawing.Point(234, 37)
    Me.cmdEdit.Name = "cmdEdit"
    Me.cmdEdit.Size = New System.Drawing.Size(32, 32)
    Me.cmdEdit.TabIndex = 3
    '
    'cmbTradeScope
    '
    Me.cmbTradeScope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbTradeScope.Location = New System.Drawing.Point(31, 43)
    Me.cmbTradeScope.Name = "cmbTradeScope"
    Me.cmbTradeScope.Size = New System.Drawing.Size(132, 21)
    Me.cmbTradeScope.TabIndex = 4
    '
    'cmdTemplates
    '
    Me.cmdTemplates.Image = CType(resources.GetObject("cmdTemplates.Image"), System.Drawing.Image)
    Me.cmdTemplates.Location = New System.Drawing.Point(267, 37)
    Me.cmdTemplates.Name = "cmdTemplates"
    Me.cmdTemplates.Size = New System.Drawing.Size(32, 32)
    Me.cmdTemplates.TabIndex = 5
    '
    'optSymbol
    '
    Me.optSymbol.AutoSize = True
    Me.optSymbol.Checked = True
    Me.optSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optSymbol.Location = New System.Drawing.Point(169, 45)
    Me.optSymbol.Name = "optSymbol"
    Me.optSymbol.Size = New System.Drawing.Size(33, 17)
    Me.optSymbol.TabIndex = 6
    Me.optSymbol.TabStop = True
    Me.optSymbol.Text = "S"
    Me.optSymbol.UseVisualStyleBackColor = True
    '
    'optGlobal
    '
    Me.optGlobal.AutoSize = True
    Me.optGlobal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optGlobal.Location = New System.Drawing.Point(200, 45)
    Me.optGlobal.Name = "optGlobal"
    Me.optGlobal.Size = New System.Drawing.Size(34, 17)
    Me.optGlobal.TabIndex = 7
    Me.optGlobal.Text = "G"
    Me.optGlobal.UseVisualStyleBackColor = True
    '
    'frmTBTradeScope
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.ClientSize = New System.Drawing.Size(300, 96)
    Me.Controls.Add(Me.optGlobal)
    Me.Controls.Add(Me.optSymbol)
    Me.Controls.Add(Me.cmdTemplates)
    Me.Controls.Add(Me.cmbTradeScope)
    Me.Controls.Add(Me.cmdEdit)
    Me.Controls.Add(Me.lblDescription)
    Me.Name = "frmTBTradeScope"
    Me.Text = "frmTBTradeScope"
    Me.Controls.SetChildIndex(Me.lblDescription, 0)
    Me.Controls.SetChildIndex(Me.cmdEdit, 0)
    Me.Controls.SetChildIndex(Me.cmbTradeScope, 0)
    Me.Controls.SetChildIndex(Me.cmdTemplates, 0)
    Me.Controls.SetChildIndex(Me.optSymbol, 0)
    Me.Controls.SetChildIndex(Me.optGlobal, 0)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region

End Class
