<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBOptionFinder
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBOptionFinder))
        Me.cmdInRange = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdTarget = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.cmdOutRange = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdInRange
        '
        Me.cmdInRange.ImageIndex = 1
        Me.cmdInRange.ImageList = Me.ImageList1
        Me.cmdInRange.Location = New System.Drawing.Point(140, 32)
        Me.cmdInRange.Name = "cmdInRange"
        Me.cmdInRange.Size = New System.Drawing.Size(29, 27)
        Me.cmdInRange.TabIndex = 3
        Me.cmdInRange.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Red
        Me.ImageList1.Images.SetKeyName(0, "Target.bmp")
        Me.ImageList1.Images.SetKeyName(1, "InsideRange.bmp")
        Me.ImageList1.Images.SetKeyName(2, "DoubleRange.bmp")
        '
        'cmdTarget
        '
        Me.cmdTarget.ImageIndex = 0
        Me.cmdTarget.ImageList = Me.ImageList1
        Me.cmdTarget.Location = New System.Drawing.Point(105, 31)
        Me.cmdTarget.Name = "cmdTarget"
        Me.cmdTarget.Size = New System.Drawing.Size(29, 27)
        Me.cmdTarget.TabIndex = 4
        Me.cmdTarget.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(12, 39)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(87, 13)
        Me.lblDescription.TabIndex = 5
        Me.lblDescription.Text = "Option Finder:"
        '
        'cmdOutRange
        '
        Me.cmdOutRange.ImageIndex = 2
        Me.cmdOutRange.ImageList = Me.ImageList1
        Me.cmdOutRange.Location = New System.Drawing.Point(175, 32)
        Me.cmdOutRange.Name = "cmdOutRange"
        Me.cmdOutRange.Size = New System.Drawing.Size(29, 27)
        Me.cmdOutRange.TabIndex = 6
        Me.cmdOutRange.UseVisualStyleBackColor = True
        '
        'frmTBOptionFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 73)
        Me.Controls.Add(Me.cmdOutRange)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdTarget)
        Me.Controls.Add(Me.cmdInRange)
        Me.Name = "frmTBOptionFinder"
        Me.Text = "frmTBOptionFinder"
        Me.Controls.SetChildIndex(Me.cmdInRange, 0)
        Me.Controls.SetChildIndex(Me.cmdTarget, 0)
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.cmdOutRange, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdInRange As System.Windows.Forms.Button
    Friend WithEvents cmdTarget As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmdOutRange As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
