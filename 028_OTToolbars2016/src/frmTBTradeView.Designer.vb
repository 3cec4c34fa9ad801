<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBTradeView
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBTradeView))
        Me.cmdUserInterface = New System.Windows.Forms.Button()
        Me.imgListTradeView = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdEnable = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.cmdStatus = New System.Windows.Forms.Button()
        Me.tmrStatusUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'cmdUserInterface
        '
        Me.cmdUserInterface.ImageKey = "UI"
        Me.cmdUserInterface.ImageList = Me.imgListTradeView
        Me.cmdUserInterface.Location = New System.Drawing.Point(140, 32)
        Me.cmdUserInterface.Name = "cmdUserInterface"
        Me.cmdUserInterface.Size = New System.Drawing.Size(29, 27)
        Me.cmdUserInterface.TabIndex = 3
        Me.cmdUserInterface.UseVisualStyleBackColor = True
        '
        'imgListTradeView
        '
        Me.imgListTradeView.ImageStream = CType(resources.GetObject("imgListTradeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListTradeView.TransparentColor = System.Drawing.Color.White
        Me.imgListTradeView.Images.SetKeyName(0, "Enabled")
        Me.imgListTradeView.Images.SetKeyName(1, "Disabled")
        Me.imgListTradeView.Images.SetKeyName(2, "Connected")
        Me.imgListTradeView.Images.SetKeyName(3, "Disconnected")
        Me.imgListTradeView.Images.SetKeyName(4, "UI")
        '
        'cmdEnable
        '
        Me.cmdEnable.ImageKey = "Disabled"
        Me.cmdEnable.ImageList = Me.imgListTradeView
        Me.cmdEnable.Location = New System.Drawing.Point(105, 31)
        Me.cmdEnable.Name = "cmdEnable"
        Me.cmdEnable.Size = New System.Drawing.Size(29, 27)
        Me.cmdEnable.TabIndex = 4
        Me.cmdEnable.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(12, 39)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(71, 13)
        Me.lblDescription.TabIndex = 5
        Me.lblDescription.Text = "TradeView:"
        '
        'cmdStatus
        '
        Me.cmdStatus.ImageKey = "Disconnected"
        Me.cmdStatus.ImageList = Me.imgListTradeView
        Me.cmdStatus.Location = New System.Drawing.Point(175, 32)
        Me.cmdStatus.Name = "cmdStatus"
        Me.cmdStatus.Size = New System.Drawing.Size(29, 27)
        Me.cmdStatus.TabIndex = 6
        Me.cmdStatus.UseVisualStyleBackColor = True
        '
        'tmrStatusUpdate
        '
        Me.tmrStatusUpdate.Enabled = True
        Me.tmrStatusUpdate.Interval = 2000
        '
        'frmTBTradeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 73)
        Me.Controls.Add(Me.cmdStatus)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdEnable)
        Me.Controls.Add(Me.cmdUserInterface)
        Me.Name = "frmTBTradeView"
        Me.Text = "frmTBOptionFinder"
        Me.Controls.SetChildIndex(Me.cmdUserInterface, 0)
        Me.Controls.SetChildIndex(Me.cmdEnable, 0)
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.cmdStatus, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdUserInterface As System.Windows.Forms.Button
    Friend WithEvents cmdEnable As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmdStatus As System.Windows.Forms.Button
    Friend WithEvents imgListTradeView As System.Windows.Forms.ImageList
    Friend WithEvents tmrStatusUpdate As System.Windows.Forms.Timer
End Class
