<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSID
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSID))
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.ilsSigns = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'TreeView
        '
        Me.TreeView.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TreeView.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.TreeView.HotTracking = True
        resources.ApplyResources(Me.TreeView, "TreeView")
        Me.TreeView.ImageList = Me.ilsSigns
        Me.TreeView.LineColor = System.Drawing.Color.Maroon
        Me.TreeView.Name = "TreeView"
        Me.TreeView.ShowLines = False
        Me.TreeView.ShowNodeToolTips = True
        Me.TreeView.ShowPlusMinus = False
        Me.TreeView.ShowRootLines = False
        '
        'ilsSigns
        '
        Me.ilsSigns.ImageStream = CType(resources.GetObject("ilsSigns.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilsSigns.TransparentColor = System.Drawing.Color.White
        Me.ilsSigns.Images.SetKeyName(0, "Minus.bmp")
        Me.ilsSigns.Images.SetKeyName(1, "Plus.bmp")
        '
        'ctlSID
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.TreeView)
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Name = "ctlSID"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents ilsSigns As System.Windows.Forms.ImageList

End Class
