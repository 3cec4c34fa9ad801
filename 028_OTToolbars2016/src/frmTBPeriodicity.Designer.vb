Partial Class frmTBPeriodicity
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblDescription As System.Windows.Forms.Label
#End Region
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ctlCmbPC1 = New OTUtility2016.ctlCmbPC
        Me.lblDescription = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ctlCmbPC1
        '
        Me.ctlCmbPC1.Editable = False
        Me.ctlCmbPC1.EOD = False
        Me.ctlCmbPC1.Location = New System.Drawing.Point(78, 56)
        Me.ctlCmbPC1.Name = "ctlCmbPC1"
        Me.ctlCmbPC1.Short = False
        Me.ctlCmbPC1.ShowAll = False
        Me.ctlCmbPC1.Size = New System.Drawing.Size(202, 21)
        Me.ctlCmbPC1.TabIndex = 3
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(8, 48)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(64, 16)
        Me.lblDescription.TabIndex = 4
        Me.lblDescription.Text = "Period Type:"
        '
        'frmTBPeriodicity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(298, 88)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.ctlCmbPC1)
        Me.Name = "frmTBPeriodicity"
        Me.Text = "frmTBPeriodicity"
        Me.Controls.SetChildIndex(Me.ctlCmbPC1, 0)
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctlCmbPC1 As OTUtility2016.ctlCmbPC
End Class
