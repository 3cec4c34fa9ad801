<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBMoneyZone
    Inherits frmTBBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBMoneyZone))
        Me.cmdMoneyZoneLarge = New System.Windows.Forms.Button()
        Me.cmdMoneyZoneSmall = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdMoneyZoneLarge
        '
        Me.cmdMoneyZoneLarge.Image = CType(resources.GetObject("cmdMoneyZoneLarge.Image"), System.Drawing.Image)
        Me.cmdMoneyZoneLarge.Location = New System.Drawing.Point(58, 62)
        Me.cmdMoneyZoneLarge.Name = "cmdMoneyZoneLarge"
        Me.cmdMoneyZoneLarge.Size = New System.Drawing.Size(112, 32)
        Me.cmdMoneyZoneLarge.TabIndex = 5
        '
        'cmdMoneyZoneSmall
        '
        Me.cmdMoneyZoneSmall.Image = CType(resources.GetObject("cmdMoneyZoneSmall.Image"), System.Drawing.Image)
        Me.cmdMoneyZoneSmall.Location = New System.Drawing.Point(12, 62)
        Me.cmdMoneyZoneSmall.Name = "cmdMoneyZoneSmall"
        Me.cmdMoneyZoneSmall.Size = New System.Drawing.Size(40, 32)
        Me.cmdMoneyZoneSmall.TabIndex = 4
        '
        'frmTBMoneyZone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 178)
        Me.Controls.Add(Me.cmdMoneyZoneSmall)
        Me.Controls.Add(Me.cmdMoneyZoneLarge)
        Me.Name = "frmTBMoneyZone"
        Me.Text = "frmTBMoneyZone"
        Me.Controls.SetChildIndex(Me.cmdMoneyZoneLarge, 0)
        Me.Controls.SetChildIndex(Me.cmdMoneyZoneSmall, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdMoneyZoneLarge As System.Windows.Forms.Button
    Friend WithEvents cmdMoneyZoneSmall As System.Windows.Forms.Button
End Class
