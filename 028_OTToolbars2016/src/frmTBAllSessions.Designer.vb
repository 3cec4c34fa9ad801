<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBAllSessions
    Inherits OTToolbars2016.frmTBBase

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
        Me.chkAllSessions = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkAllSessions
        '
        Me.chkAllSessions.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllSessions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllSessions.Location = New System.Drawing.Point(2, 34)
        Me.chkAllSessions.Margin = New System.Windows.Forms.Padding(0)
        Me.chkAllSessions.MaximumSize = New System.Drawing.Size(117, 24)
        Me.chkAllSessions.MinimumSize = New System.Drawing.Size(117, 24)
        Me.chkAllSessions.Name = "chkAllSessions"
        Me.chkAllSessions.Size = New System.Drawing.Size(119, 24)
        Me.chkAllSessions.TabIndex = 5
        Me.chkAllSessions.Text = "View All Sessions "
        Me.chkAllSessions.UseVisualStyleBackColor = False
        '
        'frmTBAllSessions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 67)
        Me.Controls.Add(Me.chkAllSessions)
        Me.Name = "frmTBAllSessions"
        Me.Text = "frmTBAllSessions"
        Me.Controls.SetChildIndex(Me.chkAllSessions, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkAllSessions As System.Windows.Forms.CheckBox
End Class
