Partial Class frmTBDrawings2
    Inherits frmTBBase

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDrawings2))
        Me.lblDescription = New System.Windows.Forms.Label
        Me.imgLines = New System.Windows.Forms.ImageList(Me.components)
        Me.optAdvanced = New System.Windows.Forms.RadioButton
        Me.ctxtMenuAdvanced = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuPitchfork = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCycleLines = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFibonacciArc = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFibExt = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuGannFan = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuRegression = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuTironeLevels = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtMenuDrawingTools = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuArc = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuArrow = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEllipe = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuParallelLines = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuRectangle = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuVLine = New System.Windows.Forms.ToolStripMenuItem
        Me.optDrawingTools = New System.Windows.Forms.RadioButton
        Me.ImgTools = New System.Windows.Forms.ImageList(Me.components)
        Me.ctxtMenuAdvanced.SuspendLayout()
        Me.ctxtMenuDrawingTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(12, 44)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(77, 24)
        Me.lblDescription.TabIndex = 7
        Me.lblDescription.Text = "Drawings2:"
        '
        'imgLines
        '
        Me.imgLines.ImageStream = CType(resources.GetObject("imgLines.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLines.TransparentColor = System.Drawing.Color.Red
        Me.imgLines.Images.SetKeyName(0, "pitchforkMenu.bmp")
        Me.imgLines.Images.SetKeyName(1, "cycleMenu.bmp")
        Me.imgLines.Images.SetKeyName(2, "fibarcMenu.bmp")
        Me.imgLines.Images.SetKeyName(3, "fibextMenu.bmp")
        Me.imgLines.Images.SetKeyName(4, "gannfanMenu.bmp")
        Me.imgLines.Images.SetKeyName(5, "regchanMenu.bmp")
        Me.imgLines.Images.SetKeyName(6, "regchanMenu.bmp")
        Me.imgLines.Images.SetKeyName(7, "TironeMenu.bmp")
        '
        'optAdvanced
        '
        Me.optAdvanced.Appearance = System.Windows.Forms.Appearance.Button
        Me.optAdvanced.ContextMenuStrip = Me.ctxtMenuAdvanced
        Me.optAdvanced.ImageKey = "pitchforkMenu.bmp"
        Me.optAdvanced.ImageList = Me.imgLines
        Me.optAdvanced.Location = New System.Drawing.Point(83, 41)
        Me.optAdvanced.Name = "optAdvanced"
        Me.optAdvanced.Size = New System.Drawing.Size(29, 27)
        Me.optAdvanced.TabIndex = 43
        Me.optAdvanced.UseVisualStyleBackColor = True
        '
        'ctxtMenuAdvanced
        '
        Me.ctxtMenuAdvanced.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuPitchfork, Me.MenuCycleLines, Me.MenuFibonacciArc, Me.MenuFibExt, Me.MenuGannFan, Me.MenuRegression, Me.MenuTironeLevels})
        Me.ctxtMenuAdvanced.Name = "ctxtMenuAdvanced"
        Me.ctxtMenuAdvanced.Size = New System.Drawing.Size(185, 158)
        '
        'menuPitchfork
        '
        Me.menuPitchfork.Image = CType(resources.GetObject("menuPitchfork.Image"), System.Drawing.Image)
        Me.menuPitchfork.ImageTransparentColor = System.Drawing.Color.Red
        Me.menuPitchfork.Name = "menuPitchfork"
        Me.menuPitchfork.Size = New System.Drawing.Size(184, 22)
        Me.menuPitchfork.Text = "Andrew's Pitchfork"
        '
        'MenuCycleLines
        '
        Me.MenuCycleLines.Image = CType(resources.GetObject("MenuCycleLines.Image"), System.Drawing.Image)
        Me.MenuCycleLines.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuCycleLines.Name = "MenuCycleLines"
        Me.MenuCycleLines.Size = New System.Drawing.Size(184, 22)
        Me.MenuCycleLines.Text = "Cycle Lines"
        '
        'MenuFibonacciArc
        '
        Me.MenuFibonacciArc.Image = CType(resources.GetObject("MenuFibonacciArc.Image"), System.Drawing.Image)
        Me.MenuFibonacciArc.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuFibonacciArc.Name = "MenuFibonacciArc"
        Me.MenuFibonacciArc.Size = New System.Drawing.Size(184, 22)
        Me.MenuFibonacciArc.Text = "Fibonacci Arc"
        '
        'MenuFibExt
        '
        Me.MenuFibExt.Image = CType(resources.GetObject("MenuFibExt.Image"), System.Drawing.Image)
        Me.MenuFibExt.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuFibExt.Name = "MenuFibExt"
        Me.MenuFibExt.Size = New System.Drawing.Size(184, 22)
        Me.MenuFibExt.Text = "Fibonacci Extensions"
        '
        'MenuGannFan
        '
        Me.MenuGannFan.Image = CType(resources.GetObject("MenuGannFan.Image"), System.Drawing.Image)
        Me.MenuGannFan.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuGannFan.Name = "MenuGannFan"
        Me.MenuGannFan.Size = New System.Drawing.Size(184, 22)
        Me.MenuGannFan.Text = "Gann Fan"
        '
        'MenuRegression
        '
        Me.MenuRegression.Image = CType(resources.GetObject("MenuRegression.Image"), System.Drawing.Image)
        Me.MenuRegression.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuRegression.Name = "MenuRegression"
        Me.MenuRegression.Size = New System.Drawing.Size(184, 22)
        Me.MenuRegression.Text = "Raff Regression"
        '
        'MenuTironeLevels
        '
        Me.MenuTironeLevels.Image = CType(resources.GetObject("MenuTironeLevels.Image"), System.Drawing.Image)
        Me.MenuTironeLevels.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuTironeLevels.Name = "MenuTironeLevels"
        Me.MenuTironeLevels.Size = New System.Drawing.Size(184, 22)
        Me.MenuTironeLevels.Text = "Tirone Levels"
        '
        'ctxtMenuDrawingTools
        '
        Me.ctxtMenuDrawingTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuArc, Me.MenuArrow, Me.MenuEllipe, Me.MenuParallelLines, Me.MenuRectangle, Me.MenuVLine})
        Me.ctxtMenuDrawingTools.Name = "ctxtMenuDrawingTools"
        Me.ctxtMenuDrawingTools.Size = New System.Drawing.Size(153, 158)
        '
        'MenuArc
        '
        Me.MenuArc.Image = CType(resources.GetObject("MenuArc.Image"), System.Drawing.Image)
        Me.MenuArc.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuArc.Name = "MenuArc"
        Me.MenuArc.Size = New System.Drawing.Size(146, 22)
        Me.MenuArc.Text = "Arc"
        '
        'MenuArrow
        '
        Me.MenuArrow.Image = CType(resources.GetObject("MenuArrow.Image"), System.Drawing.Image)
        Me.MenuArrow.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuArrow.Name = "MenuArrow"
        Me.MenuArrow.Size = New System.Drawing.Size(152, 22)
        Me.MenuArrow.Text = "Arrow"
        '
        'MenuEllipe
        '
        Me.MenuEllipe.Image = CType(resources.GetObject("MenuEllipe.Image"), System.Drawing.Image)
        Me.MenuEllipe.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuEllipe.Name = "MenuEllipe"
        Me.MenuEllipe.Size = New System.Drawing.Size(146, 22)
        Me.MenuEllipe.Text = "Ellipse"
        '
        'MenuParallelLines
        '
        Me.MenuParallelLines.Image = CType(resources.GetObject("MenuParallelLines.Image"), System.Drawing.Image)
        Me.MenuParallelLines.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuParallelLines.Name = "MenuParallelLines"
        Me.MenuParallelLines.Size = New System.Drawing.Size(146, 22)
        Me.MenuParallelLines.Text = "Parallel Lines"
        '
        'MenuRectangle
        '
        Me.MenuRectangle.Image = CType(resources.GetObject("MenuRectangle.Image"), System.Drawing.Image)
        Me.MenuRectangle.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuRectangle.Name = "MenuRectangle"
        Me.MenuRectangle.Size = New System.Drawing.Size(146, 22)
        Me.MenuRectangle.Text = "Rectangle"
        '
        'MenuVLine
        '
        Me.MenuVLine.Image = CType(resources.GetObject("MenuVLine.Image"), System.Drawing.Image)
        Me.MenuVLine.ImageTransparentColor = System.Drawing.Color.Red
        Me.MenuVLine.Name = "MenuVLine"
        Me.MenuVLine.Size = New System.Drawing.Size(146, 22)
        Me.MenuVLine.Text = "V Line"
        '
        'optDrawingTools
        '
        Me.optDrawingTools.Appearance = System.Windows.Forms.Appearance.Button
        Me.optDrawingTools.ContextMenuStrip = Me.ctxtMenuDrawingTools
        Me.optDrawingTools.ImageKey = "arcMenu.bmp"
        Me.optDrawingTools.ImageList = Me.ImgTools
        Me.optDrawingTools.Location = New System.Drawing.Point(118, 40)
        Me.optDrawingTools.Name = "optDrawingTools"
        Me.optDrawingTools.Size = New System.Drawing.Size(30, 28)
        Me.optDrawingTools.TabIndex = 45
        Me.optDrawingTools.UseVisualStyleBackColor = True
        '
        'ImgTools
        '
        Me.ImgTools.ImageStream = CType(resources.GetObject("ImgTools.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgTools.TransparentColor = System.Drawing.Color.Red
        Me.ImgTools.Images.SetKeyName(0, "arcMenu.bmp")
        Me.ImgTools.Images.SetKeyName(1, "arrowMenu.bmp")
        Me.ImgTools.Images.SetKeyName(2, "ellipseMenu.bmp")
        Me.ImgTools.Images.SetKeyName(3, "parallelMenu.bmp")
        Me.ImgTools.Images.SetKeyName(4, "rectangleMenu.bmp")
        Me.ImgTools.Images.SetKeyName(5, "VlineMenu.bmp")
        '
        'frmTBDrawings2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(155, 73)
        Me.Controls.Add(Me.optDrawingTools)
        Me.Controls.Add(Me.optAdvanced)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "frmTBDrawings2"
        Me.Text = "frmTBDrawings"
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.optAdvanced, 0)
        Me.Controls.SetChildIndex(Me.optDrawingTools, 0)
        Me.ctxtMenuAdvanced.ResumeLayout(False)
        Me.ctxtMenuDrawingTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents imgLines As System.Windows.Forms.ImageList
    Friend WithEvents optAdvanced As System.Windows.Forms.RadioButton
    Friend WithEvents ctxtMenuAdvanced As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuRegression As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuPitchfork As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFibonacciArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGannFan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCycleLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFibExt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTironeLevels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtMenuDrawingTools As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents optDrawingTools As System.Windows.Forms.RadioButton
    Friend WithEvents MenuArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEllipe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuParallelLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRectangle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuArrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgTools As System.Windows.Forms.ImageList
End Class
