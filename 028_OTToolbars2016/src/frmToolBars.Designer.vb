Partial Class frmToolBars
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents fraOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkIcons As System.Windows.Forms.CheckBox
    Friend WithEvents chkTooltips As System.Windows.Forms.CheckBox
    Friend WithEvents chkLockToolbars As System.Windows.Forms.CheckBox
    Friend WithEvents pnlToolbars As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraOptions = New System.Windows.Forms.GroupBox
        Me.chkTooltips = New System.Windows.Forms.CheckBox
        Me.chkLockToolbars = New System.Windows.Forms.CheckBox
        Me.chkIcons = New System.Windows.Forms.CheckBox
        Me.pnlToolbars = New System.Windows.Forms.Panel
        Me.fraOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.cmdOK.Location = New System.Drawing.Point(48, 517)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'fraOptions
        '
        Me.fraOptions.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.fraOptions.Controls.Add(Me.chkTooltips)
        Me.fraOptions.Controls.Add(Me.chkLockToolbars)
        Me.fraOptions.Controls.Add(Me.chkIcons)
        Me.fraOptions.Location = New System.Drawing.Point(4, 457)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Size = New System.Drawing.Size(156, 52)
        Me.fraOptions.TabIndex = 2
        Me.fraOptions.TabStop = False
        '
        'chkTooltips
        '
        Me.chkTooltips.Location = New System.Drawing.Point(92, 12)
        Me.chkTooltips.Name = "chkTooltips"
        Me.chkTooltips.Size = New System.Drawing.Size(60, 16)
        Me.chkTooltips.TabIndex = 2
        Me.chkTooltips.Text = "Tips"
        '
        'chkLockToolbars
        '
        Me.chkLockToolbars.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.chkLockToolbars.Location = New System.Drawing.Point(8, 32)
        Me.chkLockToolbars.Name = "chkLockToolbars"
        Me.chkLockToolbars.Size = New System.Drawing.Size(142, 16)
        Me.chkLockToolbars.TabIndex = 1
        Me.chkLockToolbars.Text = "Lock toolbars in place"
        '
        'chkIcons
        '
        Me.chkIcons.Location = New System.Drawing.Point(8, 12)
        Me.chkIcons.Name = "chkIcons"
        Me.chkIcons.Size = New System.Drawing.Size(100, 16)
        Me.chkIcons.TabIndex = 0
        Me.chkIcons.Text = "Icons Only"
        '
        'pnlToolbars
        '
        Me.pnlToolbars.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.pnlToolbars.BackColor = System.Drawing.Color.White
        Me.pnlToolbars.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlToolbars.Location = New System.Drawing.Point(4, 4)
        Me.pnlToolbars.Name = "pnlToolbars"
        Me.pnlToolbars.Size = New System.Drawing.Size(156, 449)
        Me.pnlToolbars.TabIndex = 3
        '
        'frmToolBars
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(164, 546)
        Me.Controls.Add(Me.pnlToolbars)
        Me.Controls.Add(Me.fraOptions)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmToolBars"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ToolBars"
        Me.fraOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
