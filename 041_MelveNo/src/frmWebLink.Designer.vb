<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWebLink
    Inherits DrasaDex.frmBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblLinkName = New System.Windows.Forms.Label()
        Me.txtLinkName = New System.Windows.Forms.TextBox()
        Me.lblLinkURL = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtLinkURL = New System.Windows.Forms.TextBox()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblLinkName
        '
        Me.lblLinkName.Location = New System.Drawing.Point(7, 12)
        Me.lblLinkName.Name = "lblLinkName"
        Me.lblLinkName.Size = New System.Drawing.Size(57, 20)
        Me.lblLinkName.TabIndex = 0
        Me.lblLinkName.Text = "Name:"
        '
        'txtLinkName
        '
        Me.txtLinkName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLinkName.Location = New System.Drawing.Point(70, 9)
        Me.txtLinkName.Name = "txtLinkName"
        Me.txtLinkName.Size = New System.Drawing.Size(260, 20)
        Me.txtLinkName.TabIndex = 1
        '
        'lblLinkURL
        '
        Me.lblLinkURL.Location = New System.Drawing.Point(7, 37)
        Me.lblLinkURL.Name = "lblLinkURL"
        Me.lblLinkURL.Size = New System.Drawing.Size(57, 20)
        Me.lblLinkURL.TabIndex = 2
        Me.lblLinkURL.Text = "Link URL:"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(256, 81)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 28)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(176, 81)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 28)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtLinkURL
        '
        Me.txtLinkURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLinkURL.Location = New System.Drawing.Point(70, 34)
        Me.txtLinkURL.Name = "txtLinkURL"
        Me.txtLinkURL.Size = New System.Drawing.Size(260, 20)
        Me.txtLinkURL.TabIndex = 3
        '
        'lblTip
        '
        Me.lblTip.Location = New System.Drawing.Point(70, 57)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(260, 20)
        Me.lblTip.TabIndex = 4
        Me.lblTip.Text = "Replace Symbol with {sym}"
        '
        'frmWebLink
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(335, 115)
        Me.Controls.Add(Me.lblTip)
        Me.Controls.Add(Me.txtLinkURL)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblLinkURL)
        Me.Controls.Add(Me.txtLinkName)
        Me.Controls.Add(Me.lblLinkName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWebLink"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Text = "Web Link"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLinkName As System.Windows.Forms.Label
    Friend WithEvents txtLinkName As System.Windows.Forms.TextBox
    Friend WithEvents lblLinkURL As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtLinkURL As System.Windows.Forms.TextBox
    Friend WithEvents lblTip As System.Windows.Forms.Label
End Class
