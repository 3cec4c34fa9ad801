Partial Friend Class frmTBDynamicTarget

    'FORM OVERRIDES BELOW  
    'Form overrides dispose to clean up the component list.  
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents chkTargetLong As CheckBox
    Friend WithEvents chkTargetShort As CheckBox
    Friend WithEvents chkTargetAuto As CheckBox
    'Required by the Windows Form Designer  
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer 
    'It can be modified using the Windows Form Designer.   
    'Do not modify it using the code editor.  
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDynamicTarget))
        Me.chkTargetLong = New System.Windows.Forms.CheckBox()
        Me.chkTargetShort = New System.Windows.Forms.CheckBox()
        Me.chkTargetAuto = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkTargetLong
        '
        Me.chkTargetLong.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkTargetLong.Image = CType(resources.GetObject("chkTargetLong.Image"), System.Drawing.Image)
        Me.chkTargetLong.Location = New System.Drawing.Point(12, 28)
        Me.chkTargetLong.Name = "chkTargetLong"
        Me.chkTargetLong.Padding = New System.Windows.Forms.Padding(0, 0, 2, 2)
        Me.chkTargetLong.Size = New System.Drawing.Size(27, 27)
        Me.chkTargetLong.TabIndex = 45
        '
        'chkTargetShort
        '
        Me.chkTargetShort.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkTargetShort.Image = CType(resources.GetObject("chkTargetShort.Image"), System.Drawing.Image)
        Me.chkTargetShort.Location = New System.Drawing.Point(45, 28)
        Me.chkTargetShort.Name = "chkTargetShort"
        Me.chkTargetShort.Padding = New System.Windows.Forms.Padding(0, 0, 2, 2)
        Me.chkTargetShort.Size = New System.Drawing.Size(27, 27)
        Me.chkTargetShort.TabIndex = 46
        '
        'chkTargetAuto
        '
        Me.chkTargetAuto.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkTargetAuto.Image = CType(resources.GetObject("chkTargetAuto.Image"), System.Drawing.Image)
        Me.chkTargetAuto.Location = New System.Drawing.Point(78, 28)
        Me.chkTargetAuto.Name = "chkTargetAuto"
        Me.chkTargetAuto.Padding = New System.Windows.Forms.Padding(0, 0, 2, 2)
        Me.chkTargetAuto.Size = New System.Drawing.Size(27, 27)
        Me.chkTargetAuto.TabIndex = 47
        '
        'frmTBDynamicTarget
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(118, 63)
        Me.Controls.Add(Me.chkTargetAuto)
        Me.Controls.Add(Me.chkTargetShort)
        Me.Controls.Add(Me.chkTargetLong)
        Me.Name = "frmTBDynamicTarget"
        Me.Text = "frmTBDynamicTarget"
        Me.Controls.SetChildIndex(Me.chkTargetLong, 0)
        Me.Controls.SetChildIndex(Me.chkTargetShort, 0)
        Me.Controls.SetChildIndex(Me.chkTargetAuto, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
