<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBViews
    Inherits frmTBBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdFocusSmall As System.Windows.Forms.Button
    Friend WithEvents cmdToDoSmall As System.Windows.Forms.Button
    Friend WithEvents cmdFocusLarge As System.Windows.Forms.Button
    Friend WithEvents cmdToDoLarge As System.Windows.Forms.Button
    Friend WithEvents ImageListSmall As System.Windows.Forms.ImageList
    Friend WithEvents ImageListLarge As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTBViews))
        Me.cmdFocusSmall = New System.Windows.Forms.Button()
        Me.cmdToDoSmall = New System.Windows.Forms.Button()
        Me.cmdFocusLarge = New System.Windows.Forms.Button()
        Me.cmdToDoLarge = New System.Windows.Forms.Button()
        Me.ImageListSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'cmdFocusSmall
        '
        Me.cmdFocusSmall.Image = CType(resources.GetObject("cmdFocusSmall.Image"), System.Drawing.Image)
        Me.cmdFocusSmall.Location = New System.Drawing.Point(8, 48)
        Me.cmdFocusSmall.Name = "cmdFocusSmall"
        Me.cmdFocusSmall.Size = New System.Drawing.Size(40, 32)
        Me.cmdFocusSmall.TabIndex = 2
        '
        'cmdToDoSmall
        '
        Me.cmdToDoSmall.Image = CType(resources.GetObject("cmdToDoSmall.Image"), System.Drawing.Image)
        Me.cmdToDoSmall.Location = New System.Drawing.Point(160, 48)
        Me.cmdToDoSmall.Name = "cmdToDoSmall"
        Me.cmdToDoSmall.Size = New System.Drawing.Size(40, 32)
        Me.cmdToDoSmall.TabIndex = 3
        '
        'cmdFocusLarge
        '
        Me.cmdFocusLarge.Image = CType(resources.GetObject("cmdFocusLarge.Image"), System.Drawing.Image)
        Me.cmdFocusLarge.Location = New System.Drawing.Point(8, 88)
        Me.cmdFocusLarge.Name = "cmdFocusLarge"
        Me.cmdFocusLarge.Size = New System.Drawing.Size(144, 32)
        Me.cmdFocusLarge.TabIndex = 4
        '
        'cmdToDoLarge
        '
        Me.cmdToDoLarge.Image = CType(resources.GetObject("cmdToDoLarge.Image"), System.Drawing.Image)
        Me.cmdToDoLarge.Location = New System.Drawing.Point(160, 88)
        Me.cmdToDoLarge.Name = "cmdToDoLarge"
        Me.cmdToDoLarge.Size = New System.Drawing.Size(144, 32)
        Me.cmdToDoLarge.TabIndex = 5
        '
        'ImageListSmall
        '
        Me.ImageListSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListSmall.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageListSmall.ImageStream = CType(resources.GetObject("ImageListSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmall.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageListLarge
        '
        Me.ImageListLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListLarge.ImageSize = New System.Drawing.Size(90, 26)
        Me.ImageListLarge.ImageStream = CType(resources.GetObject("ImageListLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLarge.TransparentColor = System.Drawing.Color.Silver
        '
        'frmTBViews
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 128)
        Me.Controls.Add(Me.cmdToDoLarge)
        Me.Controls.Add(Me.cmdFocusLarge)
        Me.Controls.Add(Me.cmdToDoSmall)
        Me.Controls.Add(Me.cmdFocusSmall)
        Me.Name = "frmTBViews"
        Me.Text = "frmTBViews"
        Me.Controls.SetChildIndex(Me.cmdFocusSmall, 0)
        Me.Controls.SetChildIndex(Me.cmdToDoSmall, 0)
        Me.Controls.SetChildIndex(Me.cmdFocusLarge, 0)
        Me.Controls.SetChildIndex(Me.cmdToDoLarge, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
