<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBSnapShot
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBSnapShot))
        Me.cmdCaptureWindowLarge = New System.Windows.Forms.Button()
        Me.cmdCaptureWindowSmall = New System.Windows.Forms.Button()
        Me.cmdCaptureRegionLarge = New System.Windows.Forms.Button()
        Me.cmdCaptureRegionSmall = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdCaptureWindowLarge
        '
        Me.cmdCaptureWindowLarge.Image = CType(resources.GetObject("cmdCaptureWindowLarge.Image"), System.Drawing.Image)
        Me.cmdCaptureWindowLarge.Location = New System.Drawing.Point(12, 87)
        Me.cmdCaptureWindowLarge.Name = "cmdCaptureWindowLarge"
        Me.cmdCaptureWindowLarge.Size = New System.Drawing.Size(96, 32)
        Me.cmdCaptureWindowLarge.TabIndex = 5
        '
        'cmdCaptureWindowSmall
        '
        Me.cmdCaptureWindowSmall.Image = CType(resources.GetObject("cmdCaptureWindowSmall.Image"), System.Drawing.Image)
        Me.cmdCaptureWindowSmall.Location = New System.Drawing.Point(12, 47)
        Me.cmdCaptureWindowSmall.Name = "cmdCaptureWindowSmall"
        Me.cmdCaptureWindowSmall.Size = New System.Drawing.Size(40, 32)
        Me.cmdCaptureWindowSmall.TabIndex = 4
        '
        'cmdCaptureRegionLarge
        '
        Me.cmdCaptureRegionLarge.Image = CType(resources.GetObject("cmdCaptureRegionLarge.Image"), System.Drawing.Image)
        Me.cmdCaptureRegionLarge.Location = New System.Drawing.Point(121, 87)
        Me.cmdCaptureRegionLarge.Name = "cmdCaptureRegionLarge"
        Me.cmdCaptureRegionLarge.Size = New System.Drawing.Size(96, 32)
        Me.cmdCaptureRegionLarge.TabIndex = 7
        '
        'cmdCaptureRegionSmall
        '
        Me.cmdCaptureRegionSmall.Image = CType(resources.GetObject("cmdCaptureRegionSmall.Image"), System.Drawing.Image)
        Me.cmdCaptureRegionSmall.Location = New System.Drawing.Point(68, 47)
        Me.cmdCaptureRegionSmall.Name = "cmdCaptureRegionSmall"
        Me.cmdCaptureRegionSmall.Size = New System.Drawing.Size(40, 32)
        Me.cmdCaptureRegionSmall.TabIndex = 6
        '
        'frmTBSnapShot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 131)
        Me.Controls.Add(Me.cmdCaptureRegionLarge)
        Me.Controls.Add(Me.cmdCaptureRegionSmall)
        Me.Controls.Add(Me.cmdCaptureWindowLarge)
        Me.Controls.Add(Me.cmdCaptureWindowSmall)
        Me.Name = "frmTBSnapShot"
        Me.Text = "frmTBSnapShot"
        Me.Controls.SetChildIndex(Me.cmdCaptureWindowSmall, 0)
        Me.Controls.SetChildIndex(Me.cmdCaptureWindowLarge, 0)
        Me.Controls.SetChildIndex(Me.cmdCaptureRegionSmall, 0)
        Me.Controls.SetChildIndex(Me.cmdCaptureRegionLarge, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCaptureWindowLarge As System.Windows.Forms.Button
    Friend WithEvents cmdCaptureWindowSmall As System.Windows.Forms.Button
    Friend WithEvents cmdCaptureRegionLarge As System.Windows.Forms.Button
    Friend WithEvents cmdCaptureRegionSmall As System.Windows.Forms.Button

End Class
