<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlFLField
    Inherits System.Windows.Forms.UserControl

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
        Me.lblField = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblField
        '
        Me.lblField.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblField.BackColor = System.Drawing.Color.White
        Me.lblField.Location = New System.Drawing.Point(0, 3)
        Me.lblField.MinimumSize = New System.Drawing.Size(20, 15)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(75, 18)
        Me.lblField.TabIndex = 0
        Me.lblField.Text = "Label1"
        '
        'ctlFLField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblField)
        Me.Name = "ctlFLField"
        Me.Size = New System.Drawing.Size(75, 22)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblField As System.Windows.Forms.Label

End Class
