Partial Friend Class frmTBFulcrum

#Region "FORM OVERRIDES BELOW "
    'Form overrides dispose to clean up the component list.  
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer  
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdFulcrumDraw As System.Windows.Forms.Button
    Friend WithEvents cmdFulcrumList As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer 
    'It can be modified using the Windows Form Designer.   
    'Do not modify it using the code editor.  
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBFulcrum))
        Me.cmdFulcrumDraw = New System.Windows.Forms.Button()
        Me.cmdFulcrumList = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdFulcrumDraw
        '
        Me.cmdFulcrumDraw.Image = CType(resources.GetObject("cmdFulcrumDraw.Image"), System.Drawing.Image)
        Me.cmdFulcrumDraw.Location = New System.Drawing.Point(3, 42)
        Me.cmdFulcrumDraw.Name = "cmdFulcrumDraw"
        Me.cmdFulcrumDraw.Size = New System.Drawing.Size(29, 27)
        Me.cmdFulcrumDraw.TabIndex = 2
        '
        'cmdFulcrumList
        '
        Me.cmdFulcrumList.Image = CType(resources.GetObject("cmdFulcrumList.Image"), System.Drawing.Image)
        Me.cmdFulcrumList.Location = New System.Drawing.Point(38, 42)
        Me.cmdFulcrumList.Name = "cmdFulcrumList"
        Me.cmdFulcrumList.Size = New System.Drawing.Size(29, 27)
        Me.cmdFulcrumList.TabIndex = 3
        '
        'frmTBFulcrum
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(70, 72)
        Me.Controls.Add(Me.cmdFulcrumList)
        Me.Controls.Add(Me.cmdFulcrumDraw)
        Me.Name = "frmTBFulcrum"
        Me.Text = "frmTBFulcrum"
        Me.Controls.SetChildIndex(Me.cmdFulcrumDraw, 0)
        Me.Controls.SetChildIndex(Me.cmdFulcrumList, 0)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
