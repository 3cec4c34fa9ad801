<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBSeasonality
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBSeasonality))
        Me.cmdSeasonalityLarge = New System.Windows.Forms.Button()
        Me.cmdSeasonalitySmall = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdSeasonalityLarge
        '
        Me.cmdSeasonalityLarge.Image = CType(resources.GetObject("cmdSeasonalityLarge.Image"), System.Drawing.Image)
        Me.cmdSeasonalityLarge.Location = New System.Drawing.Point(68, 46)
        Me.cmdSeasonalityLarge.Name = "cmdSeasonalityLarge"
        Me.cmdSeasonalityLarge.Size = New System.Drawing.Size(112, 32)
        Me.cmdSeasonalityLarge.TabIndex = 5
        '
        'cmdSeasonalitySmall
        '
        Me.cmdSeasonalitySmall.Image = CType(resources.GetObject("cmdSeasonalitySmall.Image"), System.Drawing.Image)
        Me.cmdSeasonalitySmall.Location = New System.Drawing.Point(12, 46)
        Me.cmdSeasonalitySmall.Name = "cmdSeasonalitySmall"
        Me.cmdSeasonalitySmall.Size = New System.Drawing.Size(40, 32)
        Me.cmdSeasonalitySmall.TabIndex = 4
        '
        'frmTBSeasonality
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 90)
        Me.Controls.Add(Me.cmdSeasonalityLarge)
        Me.Controls.Add(Me.cmdSeasonalitySmall)
        Me.Name = "frmTBSeasonality"
        Me.Text = "frmTBSeasonality"
        Me.Controls.SetChildIndex(Me.cmdSeasonalitySmall, 0)
        Me.Controls.SetChildIndex(Me.cmdSeasonalityLarge, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdSeasonalityLarge As System.Windows.Forms.Button
    Friend WithEvents cmdSeasonalitySmall As System.Windows.Forms.Button

End Class
