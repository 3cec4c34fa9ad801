Partial Class frmFibonacciSet
#Region "Windows Form Designer generated code "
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents optExtendLinesToLastBar As System.Windows.Forms.RadioButton
	Public WithEvents txtNumExtendBars As System.Windows.Forms.TextBox
	Public WithEvents optExtendLinesBy As System.Windows.Forms.RadioButton
	Public WithEvents fraEights As System.Windows.Forms.GroupBox
	Public WithEvents cboStyle As System.Windows.Forms.ComboBox
	Public WithEvents lblStyle As System.Windows.Forms.Label
	Public WithEvents fraLine As System.Windows.Forms.GroupBox
	Public WithEvents cmdSetAsDefault As System.Windows.Forms.Button
	Public WithEvents cmdApply As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Public WithEvents lblBars As System.Windows.Forms.Label
    Friend WithEvents UdLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowAccrossTimeframes As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtLevel5 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel4 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel3 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel2 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel1 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel10 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel9 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel8 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel7 As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel6 As System.Windows.Forms.TextBox
    Friend WithEvents chkLevel10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLevel6 As System.Windows.Forms.CheckBox
    Public WithEvents lblColor1 As System.Windows.Forms.Label
    Public WithEvents lblColor10 As System.Windows.Forms.Label
    Public WithEvents lblColor9 As System.Windows.Forms.Label
    Public WithEvents lblColor8 As System.Windows.Forms.Label
    Public WithEvents lblColor7 As System.Windows.Forms.Label
    Public WithEvents lblColor6 As System.Windows.Forms.Label
    Public WithEvents lblColor5 As System.Windows.Forms.Label
    Public WithEvents lblColor4 As System.Windows.Forms.Label
    Public WithEvents lblColor3 As System.Windows.Forms.Label
    Public WithEvents lblColor2 As System.Windows.Forms.Label
    Public WithEvents lblBaseColor As System.Windows.Forms.Label
    Friend WithEvents chkDrawBaseLine As System.Windows.Forms.CheckBox
    Friend WithEvents chkDrawLabels As System.Windows.Forms.CheckBox
    Public WithEvents cmdRestoreDefault As System.Windows.Forms.Button
    Public WithEvents lblBaseLineColor As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblColor1 = New System.Windows.Forms.Label
        Me.lblColor2 = New System.Windows.Forms.Label
        Me.lblColor3 = New System.Windows.Forms.Label
        Me.lblColor4 = New System.Windows.Forms.Label
        Me.lblColor5 = New System.Windows.Forms.Label
        Me.lblColor6 = New System.Windows.Forms.Label
        Me.lblColor7 = New System.Windows.Forms.Label
        Me.lblColor8 = New System.Windows.Forms.Label
        Me.lblColor9 = New System.Windows.Forms.Label
        Me.lblColor10 = New System.Windows.Forms.Label
        Me.lblBaseLineColor = New System.Windows.Forms.Label
        Me.fraEights = New System.Windows.Forms.GroupBox
        Me.chkDrawLabels = New System.Windows.Forms.CheckBox
        Me.chkDrawBaseLine = New System.Windows.Forms.CheckBox
        Me.lblBars = New System.Windows.Forms.Label
        Me.lblBaseColor = New System.Windows.Forms.Label
        Me.optExtendLinesBy = New System.Windows.Forms.RadioButton
        Me.optExtendLinesToLastBar = New System.Windows.Forms.RadioButton
        Me.txtNumExtendBars = New System.Windows.Forms.TextBox
        Me.chkShowAccrossTimeframes = New System.Windows.Forms.CheckBox
        Me.cboStyle = New System.Windows.Forms.ComboBox
        Me.UdLineWidth = New System.Windows.Forms.NumericUpDown
        Me.lblStyle = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.fraLine = New System.Windows.Forms.GroupBox
        Me.cmdRestoreDefault = New System.Windows.Forms.Button
        Me.txtLevel10 = New System.Windows.Forms.TextBox
        Me.txtLevel9 = New System.Windows.Forms.TextBox
        Me.txtLevel8 = New System.Windows.Forms.TextBox
        Me.txtLevel7 = New System.Windows.Forms.TextBox
        Me.txtLevel6 = New System.Windows.Forms.TextBox
        Me.chkLevel10 = New System.Windows.Forms.CheckBox
        Me.chkLevel9 = New System.Windows.Forms.CheckBox
        Me.chkLevel8 = New System.Windows.Forms.CheckBox
        Me.chkLevel7 = New System.Windows.Forms.CheckBox
        Me.chkLevel6 = New System.Windows.Forms.CheckBox
        Me.txtLevel5 = New System.Windows.Forms.TextBox
        Me.txtLevel4 = New System.Windows.Forms.TextBox
        Me.txtLevel3 = New System.Windows.Forms.TextBox
        Me.txtLevel2 = New System.Windows.Forms.TextBox
        Me.txtLevel1 = New System.Windows.Forms.TextBox
        Me.chkLevel5 = New System.Windows.Forms.CheckBox
        Me.chkLevel4 = New System.Windows.Forms.CheckBox
        Me.chkLevel3 = New System.Windows.Forms.CheckBox
        Me.chkLevel2 = New System.Windows.Forms.CheckBox
        Me.chkLevel1 = New System.Windows.Forms.CheckBox
        Me.cmdSetAsDefault = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.fraEights.SuspendLayout()
        CType(Me.UdLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblColor1
        '
        Me.lblColor1.BackColor = System.Drawing.Color.Blue
        Me.lblColor1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor1.Location = New System.Drawing.Point(112, 18)
        Me.lblColor1.Name = "lblColor1"
        Me.lblColor1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor1.Size = New System.Drawing.Size(49, 17)
        Me.lblColor1.TabIndex = 49
        Me.ToolTip1.SetToolTip(Me.lblColor1, "Click to edit color")
        '
        'lblColor2
        '
        Me.lblColor2.BackColor = System.Drawing.Color.Blue
        Me.lblColor2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor2.Location = New System.Drawing.Point(112, 42)
        Me.lblColor2.Name = "lblColor2"
        Me.lblColor2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor2.Size = New System.Drawing.Size(49, 17)
        Me.lblColor2.TabIndex = 50
        Me.ToolTip1.SetToolTip(Me.lblColor2, "Click to edit color")
        '
        'lblColor3
        '
        Me.lblColor3.BackColor = System.Drawing.Color.Blue
        Me.lblColor3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor3.Location = New System.Drawing.Point(112, 66)
        Me.lblColor3.Name = "lblColor3"
        Me.lblColor3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor3.Size = New System.Drawing.Size(49, 17)
        Me.lblColor3.TabIndex = 51
        Me.ToolTip1.SetToolTip(Me.lblColor3, "Click to edit color")
        '
        'lblColor4
        '
        Me.lblColor4.BackColor = System.Drawing.Color.Blue
        Me.lblColor4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor4.Location = New System.Drawing.Point(112, 90)
        Me.lblColor4.Name = "lblColor4"
        Me.lblColor4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor4.Size = New System.Drawing.Size(49, 17)
        Me.lblColor4.TabIndex = 52
        Me.ToolTip1.SetToolTip(Me.lblColor4, "Click to edit color")
        '
        'lblColor5
        '
        Me.lblColor5.BackColor = System.Drawing.Color.Blue
        Me.lblColor5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor5.Location = New System.Drawing.Point(112, 114)
        Me.lblColor5.Name = "lblColor5"
        Me.lblColor5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor5.Size = New System.Drawing.Size(49, 17)
        Me.lblColor5.TabIndex = 53
        Me.ToolTip1.SetToolTip(Me.lblColor5, "Click to edit color")
        '
        'lblColor6
        '
        Me.lblColor6.BackColor = System.Drawing.Color.Blue
        Me.lblColor6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor6.Location = New System.Drawing.Point(305, 18)
        Me.lblColor6.Name = "lblColor6"
        Me.lblColor6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor6.Size = New System.Drawing.Size(49, 17)
        Me.lblColor6.TabIndex = 54
        Me.ToolTip1.SetToolTip(Me.lblColor6, "Click to edit color")
        '
        'lblColor7
        '
        Me.lblColor7.BackColor = System.Drawing.Color.Blue
        Me.lblColor7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor7.Location = New System.Drawing.Point(305, 43)
        Me.lblColor7.Name = "lblColor7"
        Me.lblColor7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor7.Size = New System.Drawing.Size(49, 17)
        Me.lblColor7.TabIndex = 55
        Me.ToolTip1.SetToolTip(Me.lblColor7, "Click to edit color")
        '
        'lblColor8
        '
        Me.lblColor8.BackColor = System.Drawing.Color.Blue
        Me.lblColor8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor8.Location = New System.Drawing.Point(305, 67)
        Me.lblColor8.Name = "lblColor8"
        Me.lblColor8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor8.Size = New System.Drawing.Size(49, 17)
        Me.lblColor8.TabIndex = 56
        Me.ToolTip1.SetToolTip(Me.lblColor8, "Click to edit color")
        '
        'lblColor9
        '
        Me.lblColor9.BackColor = System.Drawing.Color.Blue
        Me.lblColor9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor9.Location = New System.Drawing.Point(305, 90)
        Me.lblColor9.Name = "lblColor9"
        Me.lblColor9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor9.Size = New System.Drawing.Size(49, 17)
        Me.lblColor9.TabIndex = 57
        Me.ToolTip1.SetToolTip(Me.lblColor9, "Click to edit color")
        '
        'lblColor10
        '
        Me.lblColor10.BackColor = System.Drawing.Color.Blue
        Me.lblColor10.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColor10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColor10.Location = New System.Drawing.Point(305, 114)
        Me.lblColor10.Name = "lblColor10"
        Me.lblColor10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblColor10.Size = New System.Drawing.Size(49, 17)
        Me.lblColor10.TabIndex = 58
        Me.ToolTip1.SetToolTip(Me.lblColor10, "Click to edit color")
        '
        'lblBaseLineColor
        '
        Me.lblBaseLineColor.BackColor = System.Drawing.Color.Blue
        Me.lblBaseLineColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBaseLineColor.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBaseLineColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBaseLineColor.Location = New System.Drawing.Point(305, 16)
        Me.lblBaseLineColor.Name = "lblBaseLineColor"
        Me.lblBaseLineColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBaseLineColor.Size = New System.Drawing.Size(49, 17)
        Me.lblBaseLineColor.TabIndex = 59
        Me.ToolTip1.SetToolTip(Me.lblBaseLineColor, "Click to edit color")
        '
        'fraEights
        '
        Me.fraEights.BackColor = System.Drawing.SystemColors.Control
        Me.fraEights.Controls.Add(Me.chkDrawLabels)
        Me.fraEights.Controls.Add(Me.chkDrawBaseLine)
        Me.fraEights.Controls.Add(Me.lblBaseLineColor)
        Me.fraEights.Controls.Add(Me.lblBars)
        Me.fraEights.Controls.Add(Me.lblBaseColor)
        Me.fraEights.Controls.Add(Me.optExtendLinesBy)
        Me.fraEights.Controls.Add(Me.optExtendLinesToLastBar)
        Me.fraEights.Controls.Add(Me.txtNumExtendBars)
        Me.fraEights.Controls.Add(Me.chkShowAccrossTimeframes)
        Me.fraEights.Controls.Add(Me.cboStyle)
        Me.fraEights.Controls.Add(Me.UdLineWidth)
        Me.fraEights.Controls.Add(Me.lblStyle)
        Me.fraEights.Controls.Add(Me.lblWidth)
        Me.fraEights.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraEights.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraEights.Location = New System.Drawing.Point(8, 168)
        Me.fraEights.Name = "fraEights"
        Me.fraEights.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraEights.Size = New System.Drawing.Size(360, 142)
        Me.fraEights.TabIndex = 9
        Me.fraEights.TabStop = False
        Me.fraEights.Text = "Plot Properties"
        '
        'chkDrawLabels
        '
        Me.chkDrawLabels.AutoSize = True
        Me.chkDrawLabels.Location = New System.Drawing.Point(10, 94)
        Me.chkDrawLabels.Name = "chkDrawLabels"
        Me.chkDrawLabels.Size = New System.Drawing.Size(88, 18)
        Me.chkDrawLabels.TabIndex = 62
        Me.chkDrawLabels.Text = "Draw Labels"
        Me.chkDrawLabels.UseVisualStyleBackColor = True
        '
        'chkDrawBaseLine
        '
        Me.chkDrawBaseLine.AutoSize = True
        Me.chkDrawBaseLine.Location = New System.Drawing.Point(10, 15)
        Me.chkDrawBaseLine.Name = "chkDrawBaseLine"
        Me.chkDrawBaseLine.Size = New System.Drawing.Size(104, 18)
        Me.chkDrawBaseLine.TabIndex = 61
        Me.chkDrawBaseLine.Text = "Draw Base Line"
        Me.chkDrawBaseLine.UseVisualStyleBackColor = True
        '
        'lblBars
        '
        Me.lblBars.AutoSize = True
        Me.lblBars.BackColor = System.Drawing.SystemColors.Control
        Me.lblBars.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBars.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBars.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBars.Location = New System.Drawing.Point(324, 72)
        Me.lblBars.Name = "lblBars"
        Me.lblBars.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBars.Size = New System.Drawing.Size(29, 14)
        Me.lblBars.TabIndex = 14
        Me.lblBars.Text = "bars"
        '
        'lblBaseColor
        '
        Me.lblBaseColor.BackColor = System.Drawing.SystemColors.Control
        Me.lblBaseColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBaseColor.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBaseColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBaseColor.Location = New System.Drawing.Point(204, 16)
        Me.lblBaseColor.Name = "lblBaseColor"
        Me.lblBaseColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBaseColor.Size = New System.Drawing.Size(73, 17)
        Me.lblBaseColor.TabIndex = 60
        Me.lblBaseColor.Text = "Base Color:"
        '
        'optExtendLinesBy
        '
        Me.optExtendLinesBy.AutoSize = True
        Me.optExtendLinesBy.BackColor = System.Drawing.SystemColors.Control
        Me.optExtendLinesBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.optExtendLinesBy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtendLinesBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExtendLinesBy.Location = New System.Drawing.Point(168, 70)
        Me.optExtendLinesBy.Name = "optExtendLinesBy"
        Me.optExtendLinesBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optExtendLinesBy.Size = New System.Drawing.Size(103, 18)
        Me.optExtendLinesBy.TabIndex = 27
        Me.optExtendLinesBy.TabStop = True
        Me.optExtendLinesBy.Text = "E&xtend Lines By"
        Me.optExtendLinesBy.UseVisualStyleBackColor = False
        '
        'optExtendLinesToLastBar
        '
        Me.optExtendLinesToLastBar.BackColor = System.Drawing.SystemColors.Control
        Me.optExtendLinesToLastBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.optExtendLinesToLastBar.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtendLinesToLastBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExtendLinesToLastBar.Location = New System.Drawing.Point(10, 71)
        Me.optExtendLinesToLastBar.Name = "optExtendLinesToLastBar"
        Me.optExtendLinesToLastBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optExtendLinesToLastBar.Size = New System.Drawing.Size(155, 16)
        Me.optExtendLinesToLastBar.TabIndex = 26
        Me.optExtendLinesToLastBar.TabStop = True
        Me.optExtendLinesToLastBar.Text = "&Extend Lines to Last Bar"
        Me.optExtendLinesToLastBar.UseVisualStyleBackColor = False
        '
        'txtNumExtendBars
        '
        Me.txtNumExtendBars.AcceptsReturn = True
        Me.txtNumExtendBars.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumExtendBars.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNumExtendBars.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumExtendBars.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNumExtendBars.Location = New System.Drawing.Point(274, 69)
        Me.txtNumExtendBars.MaxLength = 0
        Me.txtNumExtendBars.Name = "txtNumExtendBars"
        Me.txtNumExtendBars.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumExtendBars.Size = New System.Drawing.Size(48, 20)
        Me.txtNumExtendBars.TabIndex = 13
        Me.txtNumExtendBars.Text = "14"
        '
        'chkShowAccrossTimeframes
        '
        Me.chkShowAccrossTimeframes.AutoSize = True
        Me.chkShowAccrossTimeframes.Location = New System.Drawing.Point(10, 118)
        Me.chkShowAccrossTimeframes.Name = "chkShowAccrossTimeframes"
        Me.chkShowAccrossTimeframes.Size = New System.Drawing.Size(189, 18)
        Me.chkShowAccrossTimeframes.TabIndex = 9
        Me.chkShowAccrossTimeframes.Text = "Show Line Across All Timeframes"
        Me.chkShowAccrossTimeframes.UseVisualStyleBackColor = True
        '
        'cboStyle
        '
        Me.cboStyle.BackColor = System.Drawing.SystemColors.Window
        Me.cboStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStyle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStyle.Location = New System.Drawing.Point(257, 42)
        Me.cboStyle.Name = "cboStyle"
        Me.cboStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStyle.Size = New System.Drawing.Size(95, 22)
        Me.cboStyle.TabIndex = 8
        '
        'UdLineWidth
        '
        Me.UdLineWidth.Location = New System.Drawing.Point(112, 43)
        Me.UdLineWidth.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.UdLineWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UdLineWidth.Name = "UdLineWidth"
        Me.UdLineWidth.ReadOnly = True
        Me.UdLineWidth.Size = New System.Drawing.Size(52, 20)
        Me.UdLineWidth.TabIndex = 5
        Me.UdLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblStyle
        '
        Me.lblStyle.BackColor = System.Drawing.SystemColors.Control
        Me.lblStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStyle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStyle.Location = New System.Drawing.Point(202, 45)
        Me.lblStyle.Name = "lblStyle"
        Me.lblStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStyle.Size = New System.Drawing.Size(49, 17)
        Me.lblStyle.TabIndex = 7
        Me.lblStyle.Text = "&Style:"
        '
        'lblWidth
        '
        Me.lblWidth.BackColor = System.Drawing.SystemColors.Control
        Me.lblWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWidth.Location = New System.Drawing.Point(5, 45)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWidth.Size = New System.Drawing.Size(49, 17)
        Me.lblWidth.TabIndex = 4
        Me.lblWidth.Text = "&Width:"
        '
        'fraLine
        '
        Me.fraLine.BackColor = System.Drawing.SystemColors.Control
        Me.fraLine.Controls.Add(Me.cmdRestoreDefault)
        Me.fraLine.Controls.Add(Me.lblColor10)
        Me.fraLine.Controls.Add(Me.lblColor9)
        Me.fraLine.Controls.Add(Me.lblColor8)
        Me.fraLine.Controls.Add(Me.lblColor7)
        Me.fraLine.Controls.Add(Me.lblColor6)
        Me.fraLine.Controls.Add(Me.lblColor5)
        Me.fraLine.Controls.Add(Me.lblColor4)
        Me.fraLine.Controls.Add(Me.lblColor3)
        Me.fraLine.Controls.Add(Me.lblColor2)
        Me.fraLine.Controls.Add(Me.lblColor1)
        Me.fraLine.Controls.Add(Me.txtLevel10)
        Me.fraLine.Controls.Add(Me.txtLevel9)
        Me.fraLine.Controls.Add(Me.txtLevel8)
        Me.fraLine.Controls.Add(Me.txtLevel7)
        Me.fraLine.Controls.Add(Me.txtLevel6)
        Me.fraLine.Controls.Add(Me.chkLevel10)
        Me.fraLine.Controls.Add(Me.chkLevel9)
        Me.fraLine.Controls.Add(Me.chkLevel8)
        Me.fraLine.Controls.Add(Me.chkLevel7)
        Me.fraLine.Controls.Add(Me.chkLevel6)
        Me.fraLine.Controls.Add(Me.txtLevel5)
        Me.fraLine.Controls.Add(Me.txtLevel4)
        Me.fraLine.Controls.Add(Me.txtLevel3)
        Me.fraLine.Controls.Add(Me.txtLevel2)
        Me.fraLine.Controls.Add(Me.txtLevel1)
        Me.fraLine.Controls.Add(Me.chkLevel5)
        Me.fraLine.Controls.Add(Me.chkLevel4)
        Me.fraLine.Controls.Add(Me.chkLevel3)
        Me.fraLine.Controls.Add(Me.chkLevel2)
        Me.fraLine.Controls.Add(Me.chkLevel1)
        Me.fraLine.Cursor = System.Windows.Forms.Cursors.Hand
        Me.fraLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLine.Location = New System.Drawing.Point(8, 0)
        Me.fraLine.Name = "fraLine"
        Me.fraLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLine.Size = New System.Drawing.Size(360, 165)
        Me.fraLine.TabIndex = 0
        Me.fraLine.TabStop = False
        Me.fraLine.Text = "Fibonacci Levels"
        '
        'cmdRestoreDefault
        '
        Me.cmdRestoreDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRestoreDefault.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRestoreDefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRestoreDefault.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRestoreDefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRestoreDefault.Location = New System.Drawing.Point(233, 138)
        Me.cmdRestoreDefault.Name = "cmdRestoreDefault"
        Me.cmdRestoreDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRestoreDefault.Size = New System.Drawing.Size(121, 22)
        Me.cmdRestoreDefault.TabIndex = 59
        Me.cmdRestoreDefault.Text = "&Restore Defaults"
        Me.cmdRestoreDefault.UseVisualStyleBackColor = False
        '
        'txtLevel10
        '
        Me.txtLevel10.Location = New System.Drawing.Point(233, 111)
        Me.txtLevel10.Name = "txtLevel10"
        Me.txtLevel10.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel10.TabIndex = 48
        '
        'txtLevel9
        '
        Me.txtLevel9.Location = New System.Drawing.Point(233, 87)
        Me.txtLevel9.Name = "txtLevel9"
        Me.txtLevel9.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel9.TabIndex = 47
        '
        'txtLevel8
        '
        Me.txtLevel8.Location = New System.Drawing.Point(233, 63)
        Me.txtLevel8.Name = "txtLevel8"
        Me.txtLevel8.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel8.TabIndex = 46
        '
        'txtLevel7
        '
        Me.txtLevel7.Location = New System.Drawing.Point(233, 39)
        Me.txtLevel7.Name = "txtLevel7"
        Me.txtLevel7.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel7.TabIndex = 45
        '
        'txtLevel6
        '
        Me.txtLevel6.Location = New System.Drawing.Point(233, 15)
        Me.txtLevel6.Name = "txtLevel6"
        Me.txtLevel6.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel6.TabIndex = 44
        '
        'chkLevel10
        '
        Me.chkLevel10.AutoSize = True
        Me.chkLevel10.Location = New System.Drawing.Point(207, 114)
        Me.chkLevel10.Name = "chkLevel10"
        Me.chkLevel10.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel10.TabIndex = 39
        Me.chkLevel10.UseVisualStyleBackColor = True
        '
        'chkLevel9
        '
        Me.chkLevel9.AutoSize = True
        Me.chkLevel9.Location = New System.Drawing.Point(207, 90)
        Me.chkLevel9.Name = "chkLevel9"
        Me.chkLevel9.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel9.TabIndex = 38
        Me.chkLevel9.UseVisualStyleBackColor = True
        '
        'chkLevel8
        '
        Me.chkLevel8.AutoSize = True
        Me.chkLevel8.Location = New System.Drawing.Point(207, 66)
        Me.chkLevel8.Name = "chkLevel8"
        Me.chkLevel8.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel8.TabIndex = 37
        Me.chkLevel8.UseVisualStyleBackColor = True
        '
        'chkLevel7
        '
        Me.chkLevel7.AutoSize = True
        Me.chkLevel7.Location = New System.Drawing.Point(207, 42)
        Me.chkLevel7.Name = "chkLevel7"
        Me.chkLevel7.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel7.TabIndex = 36
        Me.chkLevel7.UseVisualStyleBackColor = True
        '
        'chkLevel6
        '
        Me.chkLevel6.AutoSize = True
        Me.chkLevel6.Location = New System.Drawing.Point(207, 18)
        Me.chkLevel6.Name = "chkLevel6"
        Me.chkLevel6.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel6.TabIndex = 35
        Me.chkLevel6.UseVisualStyleBackColor = True
        '
        'txtLevel5
        '
        Me.txtLevel5.Location = New System.Drawing.Point(36, 112)
        Me.txtLevel5.Name = "txtLevel5"
        Me.txtLevel5.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel5.TabIndex = 33
        '
        'txtLevel4
        '
        Me.txtLevel4.Location = New System.Drawing.Point(36, 88)
        Me.txtLevel4.Name = "txtLevel4"
        Me.txtLevel4.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel4.TabIndex = 32
        '
        'txtLevel3
        '
        Me.txtLevel3.Location = New System.Drawing.Point(36, 64)
        Me.txtLevel3.Name = "txtLevel3"
        Me.txtLevel3.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel3.TabIndex = 31
        '
        'txtLevel2
        '
        Me.txtLevel2.Location = New System.Drawing.Point(36, 40)
        Me.txtLevel2.Name = "txtLevel2"
        Me.txtLevel2.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel2.TabIndex = 30
        '
        'txtLevel1
        '
        Me.txtLevel1.Location = New System.Drawing.Point(36, 16)
        Me.txtLevel1.Name = "txtLevel1"
        Me.txtLevel1.Size = New System.Drawing.Size(60, 20)
        Me.txtLevel1.TabIndex = 29
        '
        'chkLevel5
        '
        Me.chkLevel5.AutoSize = True
        Me.chkLevel5.Location = New System.Drawing.Point(10, 115)
        Me.chkLevel5.Name = "chkLevel5"
        Me.chkLevel5.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel5.TabIndex = 14
        Me.chkLevel5.UseVisualStyleBackColor = True
        '
        'chkLevel4
        '
        Me.chkLevel4.AutoSize = True
        Me.chkLevel4.Location = New System.Drawing.Point(10, 91)
        Me.chkLevel4.Name = "chkLevel4"
        Me.chkLevel4.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel4.TabIndex = 13
        Me.chkLevel4.UseVisualStyleBackColor = True
        '
        'chkLevel3
        '
        Me.chkLevel3.AutoSize = True
        Me.chkLevel3.Location = New System.Drawing.Point(10, 67)
        Me.chkLevel3.Name = "chkLevel3"
        Me.chkLevel3.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel3.TabIndex = 12
        Me.chkLevel3.UseVisualStyleBackColor = True
        '
        'chkLevel2
        '
        Me.chkLevel2.AutoSize = True
        Me.chkLevel2.Location = New System.Drawing.Point(10, 43)
        Me.chkLevel2.Name = "chkLevel2"
        Me.chkLevel2.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel2.TabIndex = 11
        Me.chkLevel2.UseVisualStyleBackColor = True
        '
        'chkLevel1
        '
        Me.chkLevel1.AutoSize = True
        Me.chkLevel1.Location = New System.Drawing.Point(10, 19)
        Me.chkLevel1.Name = "chkLevel1"
        Me.chkLevel1.Size = New System.Drawing.Size(15, 14)
        Me.chkLevel1.TabIndex = 10
        Me.chkLevel1.UseVisualStyleBackColor = True
        '
        'cmdSetAsDefault
        '
        Me.cmdSetAsDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSetAsDefault.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSetAsDefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSetAsDefault.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetAsDefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSetAsDefault.Location = New System.Drawing.Point(8, 316)
        Me.cmdSetAsDefault.Name = "cmdSetAsDefault"
        Me.cmdSetAsDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSetAsDefault.Size = New System.Drawing.Size(92, 22)
        Me.cmdSetAsDefault.TabIndex = 22
        Me.cmdSetAsDefault.Text = "Set As &Default"
        Me.cmdSetAsDefault.UseVisualStyleBackColor = False
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(101, 316)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdApply.Size = New System.Drawing.Size(89, 22)
        Me.cmdApply.TabIndex = 21
        Me.cmdApply.Text = "Appl&y"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(191, 316)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(89, 22)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(279, 316)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(89, 22)
        Me.cmdOK.TabIndex = 19
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmFibonacciSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(373, 341)
        Me.Controls.Add(Me.fraEights)
        Me.Controls.Add(Me.fraLine)
        Me.Controls.Add(Me.cmdSetAsDefault)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFibonacciSet"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Fibonacci Retracements Settings"
        Me.fraEights.ResumeLayout(False)
        Me.fraEights.PerformLayout()
        CType(Me.UdLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraLine.ResumeLayout(False)
        Me.fraLine.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
