<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAutoTimer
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
        Me.fraStatistics = New System.Windows.Forms.GroupBox()
        Me.txtTargetTime = New System.Windows.Forms.TextBox()
        Me.txtCurrentTime = New System.Windows.Forms.TextBox()
        Me.lblNextEvent = New System.Windows.Forms.Label()
        Me.lblCurrentTime = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.tmrAuto = New System.Windows.Forms.Timer(Me.components)
        Me.fraStatistics.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraStatistics
        '
        Me.fraStatistics.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fraStatistics.Controls.Add(Me.txtTargetTime)
        Me.fraStatistics.Controls.Add(Me.txtCurrentTime)
        Me.fraStatistics.Controls.Add(Me.lblNextEvent)
        Me.fraStatistics.Controls.Add(Me.lblCurrentTime)
        Me.fraStatistics.Controls.Add(Me.lblStatus)
        Me.fraStatistics.Location = New System.Drawing.Point(12, 12)
        Me.fraStatistics.Name = "fraStatistics"
        Me.fraStatistics.Size = New System.Drawing.Size(220, 166)
        Me.fraStatistics.TabIndex = 0
        Me.fraStatistics.TabStop = False
        Me.fraStatistics.Text = "Timer Statistics"
        '
        'txtTargetTime
        '
        Me.txtTargetTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTargetTime.Location = New System.Drawing.Point(6, 89)
        Me.txtTargetTime.Name = "txtTargetTime"
        Me.txtTargetTime.ReadOnly = True
        Me.txtTargetTime.Size = New System.Drawing.Size(203, 20)
        Me.txtTargetTime.TabIndex = 4
        '
        'txtCurrentTime
        '
        Me.txtCurrentTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCurrentTime.Location = New System.Drawing.Point(6, 39)
        Me.txtCurrentTime.Name = "txtCurrentTime"
        Me.txtCurrentTime.ReadOnly = True
        Me.txtCurrentTime.Size = New System.Drawing.Size(203, 20)
        Me.txtCurrentTime.TabIndex = 3
        '
        'lblNextEvent
        '
        Me.lblNextEvent.AutoSize = True
        Me.lblNextEvent.Location = New System.Drawing.Point(6, 73)
        Me.lblNextEvent.Name = "lblNextEvent"
        Me.lblNextEvent.Size = New System.Drawing.Size(101, 13)
        Me.lblNextEvent.TabIndex = 2
        Me.lblNextEvent.Text = "Time of Next Event:"
        '
        'lblCurrentTime
        '
        Me.lblCurrentTime.AutoSize = True
        Me.lblCurrentTime.Location = New System.Drawing.Point(6, 23)
        Me.lblCurrentTime.Name = "lblCurrentTime"
        Me.lblCurrentTime.Size = New System.Drawing.Size(70, 13)
        Me.lblCurrentTime.TabIndex = 1
        Me.lblCurrentTime.Text = "Current Time:"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(9, 125)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(200, 25)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Status"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(157, 184)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 30)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmAutoTimer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 226)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraStatistics)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmAutoTimer"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scheduled Auto Mode"
        Me.fraStatistics.ResumeLayout(False)
        Me.fraStatistics.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraStatistics As System.Windows.Forms.GroupBox
    Friend WithEvents txtTargetTime As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentTime As System.Windows.Forms.TextBox
    Friend WithEvents lblNextEvent As System.Windows.Forms.Label
    Friend WithEvents lblCurrentTime As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents tmrAuto As System.Windows.Forms.Timer
End Class
