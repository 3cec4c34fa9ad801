<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChartPrint
    Inherits DrasaDex.frmBase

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
        Me.components = New System.ComponentModel.Container
        Me.chkPCD = New System.Windows.Forms.CheckBox
        Me.chkSID = New System.Windows.Forms.CheckBox
        Me.fraChartSections = New System.Windows.Forms.GroupBox
        Me.fraColorOptions = New System.Windows.Forms.GroupBox
        Me.optColor = New System.Windows.Forms.RadioButton
        Me.optBlackWhite = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdPrintSetup = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraDateRange = New System.Windows.Forms.GroupBox
        Me.lblEndVisible = New System.Windows.Forms.Label
        Me.lblBeginVisible = New System.Windows.Forms.Label
        Me.lblToVisible = New System.Windows.Forms.Label
        Me.lblFromVisible = New System.Windows.Forms.Label
        Me.txtEnd = New System.Windows.Forms.TextBox
        Me.txtBegin = New System.Windows.Forms.TextBox
        Me.lblToAbsolute = New System.Windows.Forms.Label
        Me.lblFromAbsolute = New System.Windows.Forms.Label
        Me.lblBarsBack = New System.Windows.Forms.Label
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.optVisible = New System.Windows.Forms.RadioButton
        Me.optAbsolute = New System.Windows.Forms.RadioButton
        Me.optRelative = New System.Windows.Forms.RadioButton
        Me.fraChartWidth = New System.Windows.Forms.GroupBox
        Me.txtPages = New System.Windows.Forms.TextBox
        Me.optOptimizeSignalWidth = New System.Windows.Forms.RadioButton
        Me.optPagesWide = New System.Windows.Forms.RadioButton
        Me.fraChartBookPrinting = New System.Windows.Forms.GroupBox
        Me.optChartbookPagesAll = New System.Windows.Forms.RadioButton
        Me.optChartbookPageCurrent = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraChartSections.SuspendLayout()
        Me.fraColorOptions.SuspendLayout()
        Me.fraDateRange.SuspendLayout()
        Me.fraChartWidth.SuspendLayout()
        Me.fraChartBookPrinting.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkPCD
        '
        Me.chkPCD.AutoSize = True
        Me.chkPCD.Checked = True
        Me.chkPCD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPCD.Location = New System.Drawing.Point(16, 19)
        Me.chkPCD.Name = "chkPCD"
        Me.chkPCD.Size = New System.Drawing.Size(51, 17)
        Me.chkPCD.TabIndex = 0
        Me.chkPCD.Text = "Chart"
        Me.chkPCD.UseVisualStyleBackColor = True
        '
        'chkSID
        '
        Me.chkSID.AutoSize = True
        Me.chkSID.Checked = True
        Me.chkSID.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSID.Location = New System.Drawing.Point(16, 42)
        Me.chkSID.Name = "chkSID"
        Me.chkSID.Size = New System.Drawing.Size(60, 17)
        Me.chkSID.TabIndex = 1
        Me.chkSID.Text = "Signals"
        Me.chkSID.UseVisualStyleBackColor = True
        '
        'fraChartSections
        '
        Me.fraChartSections.Controls.Add(Me.chkSID)
        Me.fraChartSections.Controls.Add(Me.chkPCD)
        Me.fraChartSections.Location = New System.Drawing.Point(8, 8)
        Me.fraChartSections.Name = "fraChartSections"
        Me.fraChartSections.Size = New System.Drawing.Size(166, 72)
        Me.fraChartSections.TabIndex = 0
        Me.fraChartSections.TabStop = False
        Me.fraChartSections.Text = "Chart Sections"
        '
        'fraColorOptions
        '
        Me.fraColorOptions.Controls.Add(Me.optColor)
        Me.fraColorOptions.Controls.Add(Me.optBlackWhite)
        Me.fraColorOptions.Location = New System.Drawing.Point(184, 8)
        Me.fraColorOptions.Name = "fraColorOptions"
        Me.fraColorOptions.Size = New System.Drawing.Size(159, 72)
        Me.fraColorOptions.TabIndex = 2
        Me.fraColorOptions.TabStop = False
        Me.fraColorOptions.Text = "Color Options"
        '
        'optColor
        '
        Me.optColor.AutoSize = True
        Me.optColor.Location = New System.Drawing.Point(18, 40)
        Me.optColor.Name = "optColor"
        Me.optColor.Size = New System.Drawing.Size(49, 17)
        Me.optColor.TabIndex = 1
        Me.optColor.Text = "Color"
        Me.optColor.UseVisualStyleBackColor = True
        '
        'optBlackWhite
        '
        Me.optBlackWhite.AutoSize = True
        Me.optBlackWhite.Checked = True
        Me.optBlackWhite.Location = New System.Drawing.Point(18, 17)
        Me.optBlackWhite.Name = "optBlackWhite"
        Me.optBlackWhite.Size = New System.Drawing.Size(92, 17)
        Me.optBlackWhite.TabIndex = 0
        Me.optBlackWhite.TabStop = True
        Me.optBlackWhite.Text = "Black && White"
        Me.optBlackWhite.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(349, 13)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(93, 30)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdPrintSetup
        '
        Me.cmdPrintSetup.Location = New System.Drawing.Point(349, 91)
        Me.cmdPrintSetup.Name = "cmdPrintSetup"
        Me.cmdPrintSetup.Size = New System.Drawing.Size(93, 30)
        Me.cmdPrintSetup.TabIndex = 7
        Me.cmdPrintSetup.Text = "Print Setup"
        Me.cmdPrintSetup.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(349, 50)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(93, 30)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraDateRange
        '
        Me.fraDateRange.Controls.Add(Me.lblEndVisible)
        Me.fraDateRange.Controls.Add(Me.lblBeginVisible)
        Me.fraDateRange.Controls.Add(Me.lblToVisible)
        Me.fraDateRange.Controls.Add(Me.lblFromVisible)
        Me.fraDateRange.Controls.Add(Me.txtEnd)
        Me.fraDateRange.Controls.Add(Me.txtBegin)
        Me.fraDateRange.Controls.Add(Me.lblToAbsolute)
        Me.fraDateRange.Controls.Add(Me.lblFromAbsolute)
        Me.fraDateRange.Controls.Add(Me.lblBarsBack)
        Me.fraDateRange.Controls.Add(Me.txtLength)
        Me.fraDateRange.Controls.Add(Me.optVisible)
        Me.fraDateRange.Controls.Add(Me.optAbsolute)
        Me.fraDateRange.Controls.Add(Me.optRelative)
        Me.fraDateRange.Location = New System.Drawing.Point(8, 86)
        Me.fraDateRange.Name = "fraDateRange"
        Me.fraDateRange.Size = New System.Drawing.Size(335, 169)
        Me.fraDateRange.TabIndex = 3
        Me.fraDateRange.TabStop = False
        Me.fraDateRange.Text = "Data Range"
        '
        'lblEndVisible
        '
        Me.lblEndVisible.AutoSize = True
        Me.lblEndVisible.Location = New System.Drawing.Point(167, 140)
        Me.lblEndVisible.Name = "lblEndVisible"
        Me.lblEndVisible.Size = New System.Drawing.Size(53, 13)
        Me.lblEndVisible.TabIndex = 12
        Me.lblEndVisible.Text = "1/1/2009"
        '
        'lblBeginVisible
        '
        Me.lblBeginVisible.AutoSize = True
        Me.lblBeginVisible.Location = New System.Drawing.Point(167, 116)
        Me.lblBeginVisible.Name = "lblBeginVisible"
        Me.lblBeginVisible.Size = New System.Drawing.Size(53, 13)
        Me.lblBeginVisible.TabIndex = 10
        Me.lblBeginVisible.Text = "1/1/2009"
        '
        'lblToVisible
        '
        Me.lblToVisible.AutoSize = True
        Me.lblToVisible.Location = New System.Drawing.Point(105, 140)
        Me.lblToVisible.Name = "lblToVisible"
        Me.lblToVisible.Size = New System.Drawing.Size(23, 13)
        Me.lblToVisible.TabIndex = 11
        Me.lblToVisible.Text = "To:"
        '
        'lblFromVisible
        '
        Me.lblFromVisible.AutoSize = True
        Me.lblFromVisible.Location = New System.Drawing.Point(105, 116)
        Me.lblFromVisible.Name = "lblFromVisible"
        Me.lblFromVisible.Size = New System.Drawing.Size(33, 13)
        Me.lblFromVisible.TabIndex = 9
        Me.lblFromVisible.Text = "From:"
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(170, 78)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(153, 20)
        Me.txtEnd.TabIndex = 7
        '
        'txtBegin
        '
        Me.txtBegin.Location = New System.Drawing.Point(170, 54)
        Me.txtBegin.Name = "txtBegin"
        Me.txtBegin.Size = New System.Drawing.Size(153, 20)
        Me.txtBegin.TabIndex = 5
        Me.txtBegin.Text = "12/31/2008 13:30:00"
        '
        'lblToAbsolute
        '
        Me.lblToAbsolute.AutoSize = True
        Me.lblToAbsolute.Location = New System.Drawing.Point(105, 81)
        Me.lblToAbsolute.Name = "lblToAbsolute"
        Me.lblToAbsolute.Size = New System.Drawing.Size(23, 13)
        Me.lblToAbsolute.TabIndex = 6
        Me.lblToAbsolute.Text = "To:"
        '
        'lblFromAbsolute
        '
        Me.lblFromAbsolute.AutoSize = True
        Me.lblFromAbsolute.Location = New System.Drawing.Point(105, 57)
        Me.lblFromAbsolute.Name = "lblFromAbsolute"
        Me.lblFromAbsolute.Size = New System.Drawing.Size(33, 13)
        Me.lblFromAbsolute.TabIndex = 4
        Me.lblFromAbsolute.Text = "From:"
        '
        'lblBarsBack
        '
        Me.lblBarsBack.AutoSize = True
        Me.lblBarsBack.Location = New System.Drawing.Point(167, 22)
        Me.lblBarsBack.Name = "lblBarsBack"
        Me.lblBarsBack.Size = New System.Drawing.Size(139, 13)
        Me.lblBarsBack.TabIndex = 2
        Me.lblBarsBack.Text = "bars back from market date."
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(108, 19)
        Me.txtLength.MaxLength = 4
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(53, 20)
        Me.txtLength.TabIndex = 1
        Me.txtLength.Text = "90"
        '
        'optVisible
        '
        Me.optVisible.AutoSize = True
        Me.optVisible.Location = New System.Drawing.Point(14, 114)
        Me.optVisible.Name = "optVisible"
        Me.optVisible.Size = New System.Drawing.Size(58, 17)
        Me.optVisible.TabIndex = 8
        Me.optVisible.Text = "Visible:"
        Me.optVisible.UseVisualStyleBackColor = True
        '
        'optAbsolute
        '
        Me.optAbsolute.AutoSize = True
        Me.optAbsolute.Location = New System.Drawing.Point(14, 55)
        Me.optAbsolute.Name = "optAbsolute"
        Me.optAbsolute.Size = New System.Drawing.Size(69, 17)
        Me.optAbsolute.TabIndex = 3
        Me.optAbsolute.Text = "Absolute:"
        Me.optAbsolute.UseVisualStyleBackColor = True
        '
        'optRelative
        '
        Me.optRelative.AutoSize = True
        Me.optRelative.Checked = True
        Me.optRelative.Location = New System.Drawing.Point(14, 22)
        Me.optRelative.Name = "optRelative"
        Me.optRelative.Size = New System.Drawing.Size(67, 17)
        Me.optRelative.TabIndex = 0
        Me.optRelative.TabStop = True
        Me.optRelative.Text = "Relative:"
        Me.optRelative.UseVisualStyleBackColor = True
        '
        'fraChartWidth
        '
        Me.fraChartWidth.Controls.Add(Me.txtPages)
        Me.fraChartWidth.Controls.Add(Me.optOptimizeSignalWidth)
        Me.fraChartWidth.Controls.Add(Me.optPagesWide)
        Me.fraChartWidth.Location = New System.Drawing.Point(8, 260)
        Me.fraChartWidth.Name = "fraChartWidth"
        Me.fraChartWidth.Size = New System.Drawing.Size(335, 73)
        Me.fraChartWidth.TabIndex = 4
        Me.fraChartWidth.TabStop = False
        Me.fraChartWidth.Text = "Chart Width"
        '
        'txtPages
        '
        Me.txtPages.Location = New System.Drawing.Point(170, 17)
        Me.txtPages.MaxLength = 1
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(34, 20)
        Me.txtPages.TabIndex = 1
        Me.txtPages.Text = "1"
        '
        'optOptimizeSignalWidth
        '
        Me.optOptimizeSignalWidth.AutoSize = True
        Me.optOptimizeSignalWidth.Location = New System.Drawing.Point(10, 43)
        Me.optOptimizeSignalWidth.Name = "optOptimizeSignalWidth"
        Me.optOptimizeSignalWidth.Size = New System.Drawing.Size(138, 17)
        Me.optOptimizeSignalWidth.TabIndex = 2
        Me.optOptimizeSignalWidth.Text = "Optimize for signal width"
        Me.optOptimizeSignalWidth.UseVisualStyleBackColor = True
        '
        'optPagesWide
        '
        Me.optPagesWide.AutoSize = True
        Me.optPagesWide.Checked = True
        Me.optPagesWide.Location = New System.Drawing.Point(10, 20)
        Me.optPagesWide.Name = "optPagesWide"
        Me.optPagesWide.Size = New System.Drawing.Size(86, 17)
        Me.optPagesWide.TabIndex = 0
        Me.optPagesWide.TabStop = True
        Me.optPagesWide.Text = "Pages Wide:"
        Me.optPagesWide.UseVisualStyleBackColor = True
        '
        'fraChartBookPrinting
        '
        Me.fraChartBookPrinting.Controls.Add(Me.optChartbookPagesAll)
        Me.fraChartBookPrinting.Controls.Add(Me.optChartbookPageCurrent)
        Me.fraChartBookPrinting.Location = New System.Drawing.Point(8, 8)
        Me.fraChartBookPrinting.Name = "fraChartBookPrinting"
        Me.fraChartBookPrinting.Size = New System.Drawing.Size(166, 72)
        Me.fraChartBookPrinting.TabIndex = 1
        Me.fraChartBookPrinting.TabStop = False
        Me.fraChartBookPrinting.Text = "Chartbook Printing"
        Me.fraChartBookPrinting.Visible = False
        '
        'optChartbookPagesAll
        '
        Me.optChartbookPagesAll.AutoSize = True
        Me.optChartbookPagesAll.Location = New System.Drawing.Point(10, 42)
        Me.optChartbookPagesAll.Name = "optChartbookPagesAll"
        Me.optChartbookPagesAll.Size = New System.Drawing.Size(121, 17)
        Me.optChartbookPagesAll.TabIndex = 2
        Me.optChartbookPagesAll.Text = "All Chartbook Pages"
        Me.optChartbookPagesAll.UseVisualStyleBackColor = True
        '
        'optChartbookPageCurrent
        '
        Me.optChartbookPageCurrent.AutoSize = True
        Me.optChartbookPageCurrent.Checked = True
        Me.optChartbookPageCurrent.Location = New System.Drawing.Point(10, 19)
        Me.optChartbookPageCurrent.Name = "optChartbookPageCurrent"
        Me.optChartbookPageCurrent.Size = New System.Drawing.Size(139, 17)
        Me.optChartbookPageCurrent.TabIndex = 1
        Me.optChartbookPageCurrent.TabStop = True
        Me.optChartbookPageCurrent.Text = "Current Chartbook Page"
        Me.optChartbookPageCurrent.UseVisualStyleBackColor = True
        '
        'frmChartPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(449, 341)
        Me.Controls.Add(Me.fraChartWidth)
        Me.Controls.Add(Me.fraDateRange)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPrintSetup)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraColorOptions)
        Me.Controls.Add(Me.fraChartSections)
        Me.Controls.Add(Me.fraChartBookPrinting)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmChartPrint"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "frmChartPrint"
        Me.fraChartSections.ResumeLayout(False)
        Me.fraChartSections.PerformLayout()
        Me.fraColorOptions.ResumeLayout(False)
        Me.fraColorOptions.PerformLayout()
        Me.fraDateRange.ResumeLayout(False)
        Me.fraDateRange.PerformLayout()
        Me.fraChartWidth.ResumeLayout(False)
        Me.fraChartWidth.PerformLayout()
        Me.fraChartBookPrinting.ResumeLayout(False)
        Me.fraChartBookPrinting.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkPCD As System.Windows.Forms.CheckBox
    Friend WithEvents chkSID As System.Windows.Forms.CheckBox
    Friend WithEvents fraChartSections As System.Windows.Forms.GroupBox
    Friend WithEvents fraColorOptions As System.Windows.Forms.GroupBox
    Friend WithEvents optBlackWhite As System.Windows.Forms.RadioButton
    Friend WithEvents optColor As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdPrintSetup As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents fraDateRange As System.Windows.Forms.GroupBox
    Friend WithEvents lblBarsBack As System.Windows.Forms.Label
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents optVisible As System.Windows.Forms.RadioButton
    Friend WithEvents optAbsolute As System.Windows.Forms.RadioButton
    Friend WithEvents optRelative As System.Windows.Forms.RadioButton
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtBegin As System.Windows.Forms.TextBox
    Friend WithEvents lblToAbsolute As System.Windows.Forms.Label
    Friend WithEvents lblFromAbsolute As System.Windows.Forms.Label
    Friend WithEvents lblEndVisible As System.Windows.Forms.Label
    Friend WithEvents lblBeginVisible As System.Windows.Forms.Label
    Friend WithEvents lblToVisible As System.Windows.Forms.Label
    Friend WithEvents lblFromVisible As System.Windows.Forms.Label
    Friend WithEvents fraChartWidth As System.Windows.Forms.GroupBox
    Friend WithEvents txtPages As System.Windows.Forms.TextBox
    Friend WithEvents optOptimizeSignalWidth As System.Windows.Forms.RadioButton
    Friend WithEvents optPagesWide As System.Windows.Forms.RadioButton
    Friend WithEvents fraChartBookPrinting As System.Windows.Forms.GroupBox
    Friend WithEvents optChartbookPagesAll As System.Windows.Forms.RadioButton
    Friend WithEvents optChartbookPageCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
