<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplitAdd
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
        Me.lblDate = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.txtRatio = New System.Windows.Forms.TextBox()
        Me.lblSplit = New System.Windows.Forms.Label()
        Me.txtPrevClose = New System.Windows.Forms.TextBox()
        Me.lblPrevDay = New System.Windows.Forms.Label()
        Me.txtClose = New System.Windows.Forms.TextBox()
        Me.lblClose = New System.Windows.Forms.Label()
        Me.lblDescSplit = New System.Windows.Forms.Label()
        Me.lblDescPrevClose = New System.Windows.Forms.Label()
        Me.lblDescClose = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblDescDate = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(12, 9)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(33, 13)
        Me.lblDate.TabIndex = 0
        Me.lblDate.Text = "Date:"
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(15, 25)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(79, 20)
        Me.txtDate.TabIndex = 1
        '
        'txtRatio
        '
        Me.txtRatio.Location = New System.Drawing.Point(15, 84)
        Me.txtRatio.Name = "txtRatio"
        Me.txtRatio.Size = New System.Drawing.Size(79, 20)
        Me.txtRatio.TabIndex = 3
        '
        'lblSplit
        '
        Me.lblSplit.AutoSize = True
        Me.lblSplit.Location = New System.Drawing.Point(12, 68)
        Me.lblSplit.Name = "lblSplit"
        Me.lblSplit.Size = New System.Drawing.Size(30, 13)
        Me.lblSplit.TabIndex = 2
        Me.lblSplit.Text = "Split:"
        '
        'txtPrevClose
        '
        Me.txtPrevClose.Location = New System.Drawing.Point(15, 152)
        Me.txtPrevClose.Name = "txtPrevClose"
        Me.txtPrevClose.Size = New System.Drawing.Size(79, 20)
        Me.txtPrevClose.TabIndex = 6
        '
        'lblPrevDay
        '
        Me.lblPrevDay.AutoSize = True
        Me.lblPrevDay.Location = New System.Drawing.Point(12, 136)
        Me.lblPrevDay.Name = "lblPrevDay"
        Me.lblPrevDay.Size = New System.Drawing.Size(109, 13)
        Me.lblPrevDay.TabIndex = 5
        Me.lblPrevDay.Text = "Previous Day's Close:"
        '
        'txtClose
        '
        Me.txtClose.Location = New System.Drawing.Point(15, 217)
        Me.txtClose.Name = "txtClose"
        Me.txtClose.Size = New System.Drawing.Size(79, 20)
        Me.txtClose.TabIndex = 9
        '
        'lblClose
        '
        Me.lblClose.AutoSize = True
        Me.lblClose.Location = New System.Drawing.Point(12, 201)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.Size = New System.Drawing.Size(92, 13)
        Me.lblClose.TabIndex = 8
        Me.lblClose.Text = "Split Date's Close:"
        '
        'lblDescSplit
        '
        Me.lblDescSplit.Location = New System.Drawing.Point(143, 84)
        Me.lblDescSplit.Name = "lblDescSplit"
        Me.lblDescSplit.Size = New System.Drawing.Size(326, 50)
        Me.lblDescSplit.TabIndex = 4
        Me.lblDescSplit.Text = "Ratio of pre close shares to post close shares.  (i.e. a 2 for 1 split would have " & _
            "a split ration of .5)."
        '
        'lblDescPrevClose
        '
        Me.lblDescPrevClose.Location = New System.Drawing.Point(143, 152)
        Me.lblDescPrevClose.Name = "lblDescPrevClose"
        Me.lblDescPrevClose.Size = New System.Drawing.Size(326, 56)
        Me.lblDescPrevClose.TabIndex = 7
        Me.lblDescPrevClose.Text = "Correct value for the closing price on the day before the split once it has been " & _
            "adjusted for the split.  To calculate, mulitiply the unadjusted closing price by " & _
            "the split ratio above."
        '
        'lblDescClose
        '
        Me.lblDescClose.Location = New System.Drawing.Point(143, 217)
        Me.lblDescClose.Name = "lblDescClose"
        Me.lblDescClose.Size = New System.Drawing.Size(326, 49)
        Me.lblDescClose.TabIndex = 10
        Me.lblDescClose.Text = "As above, but using the closing price on the Day of the split."
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(309, 280)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(77, 31)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(392, 280)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(77, 31)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblDescDate
        '
        Me.lblDescDate.Location = New System.Drawing.Point(143, 25)
        Me.lblDescDate.Name = "lblDescDate"
        Me.lblDescDate.Size = New System.Drawing.Size(326, 49)
        Me.lblDescDate.TabIndex = 13
        Me.lblDescDate.Text = "Date of the split."
        '
        'frmSplitAdd
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(471, 315)
        Me.Controls.Add(Me.lblDescDate)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblDescClose)
        Me.Controls.Add(Me.lblDescPrevClose)
        Me.Controls.Add(Me.lblDescSplit)
        Me.Controls.Add(Me.txtClose)
        Me.Controls.Add(Me.lblClose)
        Me.Controls.Add(Me.txtPrevClose)
        Me.Controls.Add(Me.lblPrevDay)
        Me.Controls.Add(Me.txtRatio)
        Me.Controls.Add(Me.lblSplit)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.lblDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplitAdd"
        Me.Text = "Add Split"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents txtRatio As System.Windows.Forms.TextBox
    Friend WithEvents lblSplit As System.Windows.Forms.Label
    Friend WithEvents txtPrevClose As System.Windows.Forms.TextBox
    Friend WithEvents lblPrevDay As System.Windows.Forms.Label
    Friend WithEvents txtClose As System.Windows.Forms.TextBox
    Friend WithEvents lblClose As System.Windows.Forms.Label
    Friend WithEvents lblDescSplit As System.Windows.Forms.Label
    Friend WithEvents lblDescPrevClose As System.Windows.Forms.Label
    Friend WithEvents lblDescClose As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblDescDate As System.Windows.Forms.Label
End Class
