<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlResearchTab
    Inherits DrasaDex.ctlVB6UserControlBase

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
        Me.lblAddLink = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'lblAddLink
        '
        Me.lblAddLink.AutoSize = True
        Me.lblAddLink.Location = New System.Drawing.Point(48, 155)
        Me.lblAddLink.Name = "lblAddLink"
        Me.lblAddLink.Size = New System.Drawing.Size(107, 13)
        Me.lblAddLink.TabIndex = 16
        Me.lblAddLink.TabStop = True
        Me.lblAddLink.Text = "Add Research Link..."
        '
        'ctlResearchTab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblAddLink)
        Me.Name = "ctlResearchTab"
        Me.Size = New System.Drawing.Size(498, 203)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAddLink As System.Windows.Forms.LinkLabel

End Class
