<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTBDrawings
    Inherits OTToolbars2016.frmTBBase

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

    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents optSupport As System.Windows.Forms.RadioButton
    Friend WithEvents optTrendLine As System.Windows.Forms.RadioButton
    Friend WithEvents optEights As System.Windows.Forms.RadioButton
    Friend WithEvents optAlert As System.Windows.Forms.RadioButton
    Friend WithEvents optSignal As System.Windows.Forms.RadioButton
    Friend WithEvents optText As System.Windows.Forms.RadioButton
    Friend WithEvents optDelete As System.Windows.Forms.RadioButton
    Friend WithEvents optPointer As System.Windows.Forms.RadioButton
    Friend WithEvents chkPriceMagnet As System.Windows.Forms.CheckBox
    Friend WithEvents ctxtMenuEights As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEightsTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtMenuTrendline As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxtMenuSignals As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuLongSignal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShortSignal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReinfLongSignal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReinfShortSignal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSegment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imgSignals As System.Windows.Forms.ImageList
    Friend WithEvents imgTrendline As System.Windows.Forms.ImageList
    Friend WithEvents imgEights As System.Windows.Forms.ImageList
    Friend WithEvents optRewardRisk As System.Windows.Forms.RadioButton
    Friend WithEvents mnuFibonacci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdProperties As System.Windows.Forms.Button
    Friend WithEvents ctxtMenuAdvanced As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuRegression As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuPitchfork As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFibonacciArc As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents MenuGannFan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCycleLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFibExt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTironeLevels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtMenuDrawingTools As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEllipe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuParallelLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRectangle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuArrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVLine As System.Windows.Forms.ToolStripMenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDrawings))
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.optSupport = New System.Windows.Forms.RadioButton()
        Me.optTrendLine = New System.Windows.Forms.RadioButton()
        Me.ctxtMenuTrendline = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSegment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.optEights = New System.Windows.Forms.RadioButton()
        Me.ctxtMenuEights = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEightsTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFibonacci = New System.Windows.Forms.ToolStripMenuItem()
        Me.optAlert = New System.Windows.Forms.RadioButton()
        Me.optSignal = New System.Windows.Forms.RadioButton()
        Me.ctxtMenuSignals = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuLongSignal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShortSignal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReinfLongSignal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReinfShortSignal = New System.Windows.Forms.ToolStripMenuItem()
        Me.optText = New System.Windows.Forms.RadioButton()
        Me.optDelete = New System.Windows.Forms.RadioButton()
        Me.optPointer = New System.Windows.Forms.RadioButton()
        Me.chkPriceMagnet = New System.Windows.Forms.CheckBox()
        Me.cmdProperties = New System.Windows.Forms.Button()
        Me.imgSignals = New System.Windows.Forms.ImageList(Me.components)
        Me.imgTrendline = New System.Windows.Forms.ImageList(Me.components)
        Me.imgEights = New System.Windows.Forms.ImageList(Me.components)
        Me.optRewardRisk = New System.Windows.Forms.RadioButton()
        Me.ctxtMenuAdvanced = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuPitchfork = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCycleLines = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFibonacciArc = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFibExt = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuGannFan = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRegression = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTironeLevels = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxtMenuDrawingTools = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuArc = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuArrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEllipe = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuParallelLines = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRectangle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuVLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxtMenuTrendline.SuspendLayout()
        Me.ctxtMenuEights.SuspendLayout()
        Me.ctxtMenuSignals.SuspendLayout()
        Me.ctxtMenuAdvanced.SuspendLayout()
        Me.ctxtMenuDrawingTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(12, 52)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(64, 16)
        Me.lblDescription.TabIndex = 7
        Me.lblDescription.Text = "Drawings:"
        '
        'optSupport
        '
        Me.optSupport.Appearance = System.Windows.Forms.Appearance.Button
        Me.optSupport.Image = CType(resources.GetObject("optSupport.Image"), System.Drawing.Image)
        Me.optSupport.Location = New System.Drawing.Point(119, 52)
        Me.optSupport.Name = "optSupport"
        Me.optSupport.Size = New System.Drawing.Size(29, 27)
        Me.optSupport.TabIndex = 25
        '
        'optTrendLine
        '
        Me.optTrendLine.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTrendLine.ContextMenuStrip = Me.ctxtMenuTrendline
        Me.optTrendLine.Image = CType(resources.GetObject("optTrendLine.Image"), System.Drawing.Image)
        Me.optTrendLine.Location = New System.Drawing.Point(154, 52)
        Me.optTrendLine.Name = "optTrendLine"
        Me.optTrendLine.Size = New System.Drawing.Size(29, 27)
        Me.optTrendLine.TabIndex = 26
        '
        'ctxtMenuTrendline
        '
        Me.ctxtMenuTrendline.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSegment, Me.mnuRay, Me.mnuLine})
        Me.ctxtMenuTrendline.Name = "ctxtMenuTrendline"
        Me.ctxtMenuTrendline.Size = New System.Drawing.Size(128, 70)
        '
        'mnuSegment
        '
        Me.mnuSegment.Image = CType(resources.GetObject("mnuSegment.Image"), System.Drawing.Image)
        Me.mnuSegment.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSegment.ImageTransparentColor = System.Drawing.Color.Red
        Me.mnuSegment.Name = "mnuSegment"
        Me.mnuSegment.Size = New System.Drawing.Size(127, 22)
        Me.mnuSegment.Text = "Segment"
        '
        'mnuRay
        '
        Me.mnuRay.Image = CType(resources.GetObject("mnuRay.Image"), System.Drawing.Image)
        Me.mnuRay.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuRay.ImageTransparentColor = System.Drawing.Color.Red
        Me.mnuRay.Name = "mnuRay"
        Me.mnuRay.Size = New System.Drawing.Size(127, 22)
        Me.mnuRay.Text = "Ray"
        '
        'mnuLine
        '
        Me.mnuLine.Image = CType(resources.GetObject("mnuLine.Image"), System.Drawing.Image)
        Me.mnuLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuLine.ImageTransparentColor = System.Drawing.Color.Red
        Me.mnuLine.Name = "mnuLine"
        Me.mnuLine.Size = New System.Drawing.Size(127, 22)
        Me.mnuLine.Text = "Line"
        '
        'optEights
        '
        Me.optEights.Appearance = System.Windows.Forms.Appearance.Button
        Me.optEights.ContextMenuStrip = Me.ctxtMenuEights
        Me.optEights.Image = CType(resources.GetObject("optEights.Image"), System.Drawing.Image)
        Me.optEights.Location = New System.Drawing.Point(224, 52)
        Me.optEights.Name = "optEights"
        Me.optEights.Size = New System.Drawing.Size(29, 27)
        Me.optEights.TabIndex = 30
        '
        'ctxtMenuEights
        '
        Me.ctxtMenuEights.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEightsTool, Me.mnuFibonacci})
        Me.ctxtMenuEights.Name = "ctxtMenuRewardRisk"
        Me.ctxtMenuEights.Size = New System.Drawing.Size(130, 52)
        '
        'mnuEightsTool
        '
        Me.mnuEightsTool.Image = CType(resources.GetObject("mnuEightsTool.Image"), System.Drawing.Image)
        Me.mnuEightsTool.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEightsTool.ImageTransparentColor = System.Drawing.Color.Red
        Me.mnuEightsTool.Name = "mnuEightsTool"
        Me.mnuEightsTool.Size = New System.Drawing.Size(129, 24)
        Me.mnuEightsTool.Text = "Eights"
        '
        'mnuFibonacci
        '
        Me.mnuFibonacci.Image = CType(resources.GetObject("mnuFibonacci.Image"), System.Drawing.Image)
        Me.mnuFibonacci.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFibonacci.ImageTransparentColor = System.Drawing.Color.Red
        Me.mnuFibonacci.Name = "mnuFibonacci"
        Me.mnuFibonacci.Size = New System.Drawing.Size(129, 24)
        Me.mnuFibonacci.Text = "Fibonacci"
        '
        'optAlert
        '
        Me.optAlert.Appearance = System.Windows.Forms.Appearance.Button
        Me.optAlert.Image = CType(resources.GetObject("optAlert.Image"), System.Drawing.Image)
        Me.optAlert.Location = New System.Drawing.Point(189, 52)
        Me.optAlert.Name = "optAlert"
        Me.optAlert.Size = New System.Drawing.Size(29, 27)
        Me.optAlert.TabIndex = 29
        '
        'optSignal
        '
        Me.optSignal.Appearance = System.Windows.Forms.Appearance.Button
        Me.optSignal.ContextMenuStrip = Me.ctxtMenuSignals
        Me.optSignal.Image = CType(resources.GetObject("optSignal.Image"), System.Drawing.Image)
        Me.optSignal.Location = New System.Drawing.Point(329, 52)
        Me.optSignal.Name = "optSignal"
        Me.optSignal.Size = New System.Drawing.Size(29, 27)
        Me.optSignal.TabIndex = 34
        '
        'ctxtMenuSignals
        '
        Me.ctxtMenuSignals.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLongSignal, Me.mnuShortSignal, Me.mnuReinfLongSignal, Me.mnuReinfShortSignal})
        Me.ctxtMenuSignals.Name = "ctxtMenuSignals"
        Me.ctxtMenuSignals.Size = New System.Drawing.Size(171, 92)
        '
        'mnuLongSignal
        '
        Me.mnuLongSignal.Image = CType(resources.GetObject("mnuLongSignal.Image"), System.Drawing.Image)
        Me.mnuLongSignal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuLongSignal.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuLongSignal.Name = "mnuLongSignal"
        Me.mnuLongSignal.Size = New System.Drawing.Size(170, 22)
        Me.mnuLongSignal.Text = "Long Signal"
        '
        'mnuShortSignal
        '
        Me.mnuShortSignal.Image = CType(resources.GetObject("mnuShortSignal.Image"), System.Drawing.Image)
        Me.mnuShortSignal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuShortSignal.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuShortSignal.Name = "mnuShortSignal"
        Me.mnuShortSignal.Size = New System.Drawing.Size(170, 22)
        Me.mnuShortSignal.Text = "Short Signal"
        '
        'mnuReinfLongSignal
        '
        Me.mnuReinfLongSignal.Image = CType(resources.GetObject("mnuReinfLongSignal.Image"), System.Drawing.Image)
        Me.mnuReinfLongSignal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuReinfLongSignal.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuReinfLongSignal.Name = "mnuReinfLongSignal"
        Me.mnuReinfLongSignal.Size = New System.Drawing.Size(170, 22)
        Me.mnuReinfLongSignal.Text = "Reinf Long Signal"
        '
        'mnuReinfShortSignal
        '
        Me.mnuReinfShortSignal.Image = CType(resources.GetObject("mnuReinfShortSignal.Image"), System.Drawing.Image)
        Me.mnuReinfShortSignal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuReinfShortSignal.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuReinfShortSignal.Name = "mnuReinfShortSignal"
        Me.mnuReinfShortSignal.Size = New System.Drawing.Size(170, 22)
        Me.mnuReinfShortSignal.Text = "Reinf Short Signal"
        '
        'optText
        '
        Me.optText.Appearance = System.Windows.Forms.Appearance.Button
        Me.optText.Image = CType(resources.GetObject("optText.Image"), System.Drawing.Image)
        Me.optText.Location = New System.Drawing.Point(294, 52)
        Me.optText.Name = "optText"
        Me.optText.Size = New System.Drawing.Size(29, 27)
        Me.optText.TabIndex = 33
        '
        'optDelete
        '
        Me.optDelete.Appearance = System.Windows.Forms.Appearance.Button
        Me.optDelete.Image = CType(resources.GetObject("optDelete.Image"), System.Drawing.Image)
        Me.optDelete.Location = New System.Drawing.Point(364, 52)
        Me.optDelete.Name = "optDelete"
        Me.optDelete.Size = New System.Drawing.Size(29, 27)
        Me.optDelete.TabIndex = 38
        '
        'optPointer
        '
        Me.optPointer.Appearance = System.Windows.Forms.Appearance.Button
        Me.optPointer.Checked = True
        Me.optPointer.Image = CType(resources.GetObject("optPointer.Image"), System.Drawing.Image)
        Me.optPointer.Location = New System.Drawing.Point(84, 52)
        Me.optPointer.Name = "optPointer"
        Me.optPointer.Size = New System.Drawing.Size(29, 27)
        Me.optPointer.TabIndex = 39
        Me.optPointer.TabStop = True
        '
        'chkPriceMagnet
        '
        Me.chkPriceMagnet.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPriceMagnet.Image = CType(resources.GetObject("chkPriceMagnet.Image"), System.Drawing.Image)
        Me.chkPriceMagnet.Location = New System.Drawing.Point(399, 52)
        Me.chkPriceMagnet.Name = "chkPriceMagnet"
        Me.chkPriceMagnet.Size = New System.Drawing.Size(27, 27)
        Me.chkPriceMagnet.TabIndex = 40
        '
        'cmdProperties
        '
        Me.cmdProperties.Image = CType(resources.GetObject("cmdProperties.Image"), System.Drawing.Image)
        Me.cmdProperties.Location = New System.Drawing.Point(432, 53)
        Me.cmdProperties.Name = "cmdProperties"
        Me.cmdProperties.Size = New System.Drawing.Size(28, 26)
        Me.cmdProperties.TabIndex = 41
        '
        'imgSignals
        '
        Me.imgSignals.ImageStream = CType(resources.GetObject("imgSignals.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSignals.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imgSignals.Images.SetKeyName(0, "SignalLongGraphMenu.bmp")
        Me.imgSignals.Images.SetKeyName(1, "SignalShortGraphMenu.bmp")
        Me.imgSignals.Images.SetKeyName(2, "SignalReinforcingLongGraphMenu.bmp")
        Me.imgSignals.Images.SetKeyName(3, "SignalReinforcingShortGraphMenu.bmp")
        '
        'imgTrendline
        '
        Me.imgTrendline.ImageStream = CType(resources.GetObject("imgTrendline.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTrendline.TransparentColor = System.Drawing.Color.Red
        Me.imgTrendline.Images.SetKeyName(0, "SegGraphMenu.bmp")
        Me.imgTrendline.Images.SetKeyName(1, "RayGraphMenu.bmp")
        Me.imgTrendline.Images.SetKeyName(2, "LineGraphMenu.bmp")
        '
        'imgEights
        '
        Me.imgEights.ImageStream = CType(resources.GetObject("imgEights.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgEights.TransparentColor = System.Drawing.Color.Red
        Me.imgEights.Images.SetKeyName(0, "EightGraphMenu.bmp")
        Me.imgEights.Images.SetKeyName(1, "FibonacciMenu.bmp")
        '
        'optRewardRisk
        '
        Me.optRewardRisk.Appearance = System.Windows.Forms.Appearance.Button
        Me.optRewardRisk.Image = CType(resources.GetObject("optRewardRisk.Image"), System.Drawing.Image)
        Me.optRewardRisk.Location = New System.Drawing.Point(259, 52)
        Me.optRewardRisk.Name = "optRewardRisk"
        Me.optRewardRisk.Size = New System.Drawing.Size(29, 27)
        Me.optRewardRisk.TabIndex = 42
        '
        'ctxtMenuAdvanced
        '
        Me.ctxtMenuAdvanced.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuPitchfork, Me.MenuCycleLines, Me.MenuFibonacciArc, Me.MenuFibExt, Me.MenuGannFan, Me.MenuRegression, Me.MenuTironeLevels})
        Me.ctxtMenuAdvanced.Name = "ctxtMenuAdvanced"
        Me.ctxtMenuAdvanced.Size = New System.Drawing.Size(185, 158)
        '
        'menuPitchfork
        '
        Me.menuPitchfork.Name = "menuPitchfork"
        Me.menuPitchfork.Size = New System.Drawing.Size(184, 22)
        Me.menuPitchfork.Text = "Andrew's Pitchfork"
        '
        'MenuCycleLines
        '
        Me.MenuCycleLines.Name = "MenuCycleLines"
        Me.MenuCycleLines.Size = New System.Drawing.Size(184, 22)
        Me.MenuCycleLines.Text = "Cycle Lines"
        '
        'MenuFibonacciArc
        '
        Me.MenuFibonacciArc.Name = "MenuFibonacciArc"
        Me.MenuFibonacciArc.Size = New System.Drawing.Size(184, 22)
        Me.MenuFibonacciArc.Text = "Fibonacci Arc"
        '
        'MenuFibExt
        '
        Me.MenuFibExt.Name = "MenuFibExt"
        Me.MenuFibExt.Size = New System.Drawing.Size(184, 22)
        Me.MenuFibExt.Text = "Fibonacci Extensions"
        '
        'MenuGannFan
        '
        Me.MenuGannFan.Name = "MenuGannFan"
        Me.MenuGannFan.Size = New System.Drawing.Size(184, 22)
        Me.MenuGannFan.Text = "Gann Fan"
        '
        'MenuRegression
        '
        Me.MenuRegression.Name = "MenuRegression"
        Me.MenuRegression.Size = New System.Drawing.Size(184, 22)
        Me.MenuRegression.Text = "Raff Regression"
        '
        'MenuTironeLevels
        '
        Me.MenuTironeLevels.Name = "MenuTironeLevels"
        Me.MenuTironeLevels.Size = New System.Drawing.Size(184, 22)
        Me.MenuTironeLevels.Text = "Tirone Levels"
        '
        'ctxtMenuDrawingTools
        '
        Me.ctxtMenuDrawingTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuArc, Me.MenuArrow, Me.MenuEllipe, Me.MenuParallelLines, Me.MenuRectangle, Me.MenuVLine})
        Me.ctxtMenuDrawingTools.Name = "ctxtMenuDrawingTools"
        Me.ctxtMenuDrawingTools.Size = New System.Drawing.Size(147, 136)
        '
        'MenuArc
        '
        Me.MenuArc.Name = "MenuArc"
        Me.MenuArc.Size = New System.Drawing.Size(146, 22)
        Me.MenuArc.Text = "Arc"
        '
        'MenuArrow
        '
        Me.MenuArrow.Name = "MenuArrow"
        Me.MenuArrow.Size = New System.Drawing.Size(146, 22)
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
        Me.MenuParallelLines.Name = "MenuParallelLines"
        Me.MenuParallelLines.Size = New System.Drawing.Size(146, 22)
        Me.MenuParallelLines.Text = "Parallel Lines"
        '
        'MenuRectangle
        '
        Me.MenuRectangle.Name = "MenuRectangle"
        Me.MenuRectangle.Size = New System.Drawing.Size(146, 22)
        Me.MenuRectangle.Text = "Rectangle"
        '
        'MenuVLine
        '
        Me.MenuVLine.Name = "MenuVLine"
        Me.MenuVLine.Size = New System.Drawing.Size(146, 22)
        Me.MenuVLine.Text = "V Line"
        '
        'frmTBDrawings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 95)
        Me.Controls.Add(Me.optRewardRisk)
        Me.Controls.Add(Me.cmdProperties)
        Me.Controls.Add(Me.chkPriceMagnet)
        Me.Controls.Add(Me.optPointer)
        Me.Controls.Add(Me.optDelete)
        Me.Controls.Add(Me.optSignal)
        Me.Controls.Add(Me.optText)
        Me.Controls.Add(Me.optEights)
        Me.Controls.Add(Me.optAlert)
        Me.Controls.Add(Me.optTrendLine)
        Me.Controls.Add(Me.optSupport)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "frmTBDrawings"
        Me.Text = "frmTBDrawings"
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.optSupport, 0)
        Me.Controls.SetChildIndex(Me.optTrendLine, 0)
        Me.Controls.SetChildIndex(Me.optAlert, 0)
        Me.Controls.SetChildIndex(Me.optEights, 0)
        Me.Controls.SetChildIndex(Me.optText, 0)
        Me.Controls.SetChildIndex(Me.optSignal, 0)
        Me.Controls.SetChildIndex(Me.optDelete, 0)
        Me.Controls.SetChildIndex(Me.optPointer, 0)
        Me.Controls.SetChildIndex(Me.chkPriceMagnet, 0)
        Me.Controls.SetChildIndex(Me.cmdProperties, 0)
        Me.Controls.SetChildIndex(Me.optRewardRisk, 0)
        Me.ctxtMenuTrendline.ResumeLayout(False)
        Me.ctxtMenuEights.ResumeLayout(False)
        Me.ctxtMenuSignals.ResumeLayout(False)
        Me.ctxtMenuAdvanced.ResumeLayout(False)
        Me.ctxtMenuDrawingTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
