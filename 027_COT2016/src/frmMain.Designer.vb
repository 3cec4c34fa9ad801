<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Friend WithEvents dbgCOT As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents dbgSymbols As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents dlgGetFile As System.Windows.Forms.OpenFileDialog
    Public WithEvents mnufile As System.Windows.Forms.MenuItem
    Public WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Public WithEvents mnuAutoUpd As System.Windows.Forms.MenuItem
    Public WithEvents mnuExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Public WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dbgCOT = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.dbgSymbols = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.dlgGetFile = New System.Windows.Forms.OpenFileDialog
        Me.mnufile = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.mnuAutoUpd = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        CType(Me.dbgCOT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbgSymbols, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dbgCOT
        '
        Me.dbgCOT.AllowColMove = False
        Me.dbgCOT.AllowRowSelect = False
        Me.dbgCOT.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.dbgCOT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dbgCOT.ExtendRightColumn = True
        Me.dbgCOT.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
        Me.dbgCOT.GroupByCaption = "Drag a column header here to group by that column"
        Me.dbgCOT.Images.Add(CType(resources.GetObject("dbgCOT.Images"), System.Drawing.Image))
        Me.dbgCOT.Location = New System.Drawing.Point(256, 8)
        Me.dbgCOT.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.dbgCOT.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.dbgCOT.Name = "dbgCOT"
        Me.dbgCOT.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.dbgCOT.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.dbgCOT.PreviewInfo.ZoomFactor = 75
        Me.dbgCOT.PrintInfo.PageSettings = CType(resources.GetObject("dbgCOT.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.dbgCOT.Size = New System.Drawing.Size(320, 320)
        Me.dbgCOT.TabIndex = 2
        Me.dbgCOT.PropBag = resources.GetString("dbgCOT.PropBag")
        '
        'dbgSymbols
        '
        Me.dbgSymbols.AllowColMove = False
        Me.dbgSymbols.AllowRowSelect = False
        Me.dbgSymbols.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.dbgSymbols.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dbgSymbols.ExtendRightColumn = True
        Me.dbgSymbols.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
        Me.dbgSymbols.GroupByCaption = "Drag a column header here to group by that column"
        Me.dbgSymbols.Images.Add(CType(resources.GetObject("dbgSymbols.Images"), System.Drawing.Image))
        Me.dbgSymbols.Location = New System.Drawing.Point(8, 8)
        Me.dbgSymbols.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.dbgSymbols.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.dbgSymbols.Name = "dbgSymbols"
        Me.dbgSymbols.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.dbgSymbols.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.dbgSymbols.PreviewInfo.ZoomFactor = 75
        Me.dbgSymbols.PrintInfo.PageSettings = CType(resources.GetObject("dbgSymbols.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.dbgSymbols.Size = New System.Drawing.Size(248, 320)
        Me.dbgSymbols.TabIndex = 3
        Me.dbgSymbols.PropBag = resources.GetString("dbgSymbols.PropBag")
        '
        'mnufile
        '
        Me.mnufile.Index = 0
        Me.mnufile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen, Me.mnuAutoUpd, Me.mnuExit})
        Me.mnufile.Text = "&File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 0
        Me.mnuOpen.Text = "&Open Database"
        '
        'mnuAutoUpd
        '
        Me.mnuAutoUpd.Index = 1
        Me.mnuAutoUpd.Text = "&Update Database"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 2
        Me.mnuExit.Text = "&Exit"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 1
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Text = "&About"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnufile, Me.mnuHelp})
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(592, 337)
        Me.Controls.Add(Me.dbgSymbols)
        Me.Controls.Add(Me.dbgCOT)
        Me.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(172, 173)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "COT Database"
        CType(Me.dbgCOT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbgSymbols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
