<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTempOptionValidation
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
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtStrike = New System.Windows.Forms.TextBox()
        Me.chkCall = New System.Windows.Forms.CheckBox()
        Me.txtExp = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtBars = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkCopyLocal = New System.Windows.Forms.CheckBox()
        Me.cmbTradeplan = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(122, 149)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(70, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Strike Price"
        '
        'txtStrike
        '
        Me.txtStrike.Location = New System.Drawing.Point(92, 19)
        Me.txtStrike.Name = "txtStrike"
        Me.txtStrike.Size = New System.Drawing.Size(100, 20)
        Me.txtStrike.TabIndex = 2
        '
        'chkCall
        '
        Me.chkCall.AutoSize = True
        Me.chkCall.Location = New System.Drawing.Point(15, 102)
        Me.chkCall.Name = "chkCall"
        Me.chkCall.Size = New System.Drawing.Size(43, 17)
        Me.chkCall.TabIndex = 3
        Me.chkCall.Text = "Call"
        Me.chkCall.UseVisualStyleBackColor = True
        '
        'txtExp
        '
        Me.txtExp.Location = New System.Drawing.Point(92, 45)
        Me.txtExp.Name = "txtExp"
        Me.txtExp.Size = New System.Drawing.Size(100, 20)
        Me.txtExp.TabIndex = 5
        Me.txtExp.Text = "mm/yyyy"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Exp Date"
        '
        'txtBars
        '
        Me.txtBars.Location = New System.Drawing.Point(122, 71)
        Me.txtBars.Name = "txtBars"
        Me.txtBars.Size = New System.Drawing.Size(68, 20)
        Me.txtBars.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Num of Bars to Load"
        '
        'chkCopyLocal
        '
        Me.chkCopyLocal.AutoSize = True
        Me.chkCopyLocal.Checked = True
        Me.chkCopyLocal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCopyLocal.Location = New System.Drawing.Point(73, 102)
        Me.chkCopyLocal.Name = "chkCopyLocal"
        Me.chkCopyLocal.Size = New System.Drawing.Size(91, 17)
        Me.chkCopyLocal.TabIndex = 8
        Me.chkCopyLocal.Text = "Copy to Local"
        Me.chkCopyLocal.UseVisualStyleBackColor = True
        '
        'cmbTradeplan
        '
        Me.cmbTradeplan.FormattingEnabled = True
        Me.cmbTradeplan.Location = New System.Drawing.Point(12, 125)
        Me.cmbTradeplan.Name = "cmbTradeplan"
        Me.cmbTradeplan.Size = New System.Drawing.Size(180, 21)
        Me.cmbTradeplan.TabIndex = 9
        '
        'frmTempOptionValidation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(202, 174)
        Me.Controls.Add(Me.cmbTradeplan)
        Me.Controls.Add(Me.chkCopyLocal)
        Me.Controls.Add(Me.txtBars)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtExp)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkCall)
        Me.Controls.Add(Me.txtStrike)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "frmTempOptionValidation"
        Me.Text = "frmTempOptionValidation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStrike As System.Windows.Forms.TextBox
    Friend WithEvents chkCall As System.Windows.Forms.CheckBox
    Friend WithEvents txtExp As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBars As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkCopyLocal As System.Windows.Forms.CheckBox
    Friend WithEvents cmbTradeplan As System.Windows.Forms.ComboBox
End Class
