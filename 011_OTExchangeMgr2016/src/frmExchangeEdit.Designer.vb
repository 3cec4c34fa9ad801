<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExchangeEdit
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
	Public WithEvents cmdEditSymbolsDBCountry As System.Windows.Forms.Button
	Public WithEvents cmdSetExchange As System.Windows.Forms.Button
	Public WithEvents lblCountryDB As System.Windows.Forms.Label
	Public WithEvents lblSymbolsDBCountry As System.Windows.Forms.Label
	Public WithEvents lblCountry As System.Windows.Forms.Label
	Public WithEvents lblExchangeName As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents frmCountryExchange As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents tdbExchanges As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExchangeEdit))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdSetExchange = New System.Windows.Forms.Button()
        Me.frmCountryExchange = New System.Windows.Forms.GroupBox()
        Me.cmdEditSymbolsDBCountry = New System.Windows.Forms.Button()
        Me.lblCountryDB = New System.Windows.Forms.Label()
        Me.lblSymbolsDBCountry = New System.Windows.Forms.Label()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.lblExchangeName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.tdbExchanges = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.frmCountryExchange.SuspendLayout()
        CType(Me.tdbExchanges, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSetExchange
        '
        Me.cmdSetExchange.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSetExchange.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSetExchange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetExchange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSetExchange.Location = New System.Drawing.Point(520, 16)
        Me.cmdSetExchange.Name = "cmdSetExchange"
        Me.cmdSetExchange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSetExchange.Size = New System.Drawing.Size(73, 25)
        Me.cmdSetExchange.TabIndex = 1
        Me.cmdSetExchange.Text = "&Set"
        Me.ToolTip1.SetToolTip(Me.cmdSetExchange, "Set the default exchange to use, in time calculations in case no symbol specific " &
        "information is available.")
        Me.cmdSetExchange.UseVisualStyleBackColor = False
        '
        'frmCountryExchange
        '
        Me.frmCountryExchange.BackColor = System.Drawing.SystemColors.Control
        Me.frmCountryExchange.Controls.Add(Me.cmdEditSymbolsDBCountry)
        Me.frmCountryExchange.Controls.Add(Me.cmdSetExchange)
        Me.frmCountryExchange.Controls.Add(Me.lblCountryDB)
        Me.frmCountryExchange.Controls.Add(Me.lblSymbolsDBCountry)
        Me.frmCountryExchange.Controls.Add(Me.lblCountry)
        Me.frmCountryExchange.Controls.Add(Me.lblExchangeName)
        Me.frmCountryExchange.Controls.Add(Me.Label1)
        Me.frmCountryExchange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmCountryExchange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmCountryExchange.Location = New System.Drawing.Point(8, 8)
        Me.frmCountryExchange.Name = "frmCountryExchange"
        Me.frmCountryExchange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmCountryExchange.Size = New System.Drawing.Size(601, 81)
        Me.frmCountryExchange.TabIndex = 7
        Me.frmCountryExchange.TabStop = False
        Me.frmCountryExchange.Text = "Default Country/Exchange"
        '
        'cmdEditSymbolsDBCountry
        '
        Me.cmdEditSymbolsDBCountry.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditSymbolsDBCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditSymbolsDBCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditSymbolsDBCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditSymbolsDBCountry.Location = New System.Drawing.Point(520, 48)
        Me.cmdEditSymbolsDBCountry.Name = "cmdEditSymbolsDBCountry"
        Me.cmdEditSymbolsDBCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditSymbolsDBCountry.Size = New System.Drawing.Size(73, 25)
        Me.cmdEditSymbolsDBCountry.TabIndex = 2
        Me.cmdEditSymbolsDBCountry.Text = "Set"
        Me.cmdEditSymbolsDBCountry.UseVisualStyleBackColor = False
        '
        'lblCountryDB
        '
        Me.lblCountryDB.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountryDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountryDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountryDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountryDB.Location = New System.Drawing.Point(344, 56)
        Me.lblCountryDB.Name = "lblCountryDB"
        Me.lblCountryDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountryDB.Size = New System.Drawing.Size(49, 17)
        Me.lblCountryDB.TabIndex = 12
        Me.lblCountryDB.Text = "Country"
        '
        'lblSymbolsDBCountry
        '
        Me.lblSymbolsDBCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblSymbolsDBCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSymbolsDBCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSymbolsDBCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSymbolsDBCountry.Location = New System.Drawing.Point(8, 56)
        Me.lblSymbolsDBCountry.Name = "lblSymbolsDBCountry"
        Me.lblSymbolsDBCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSymbolsDBCountry.Size = New System.Drawing.Size(305, 17)
        Me.lblSymbolsDBCountry.TabIndex = 11
        Me.lblSymbolsDBCountry.Text = "Country specific symbols database to use: "
        '
        'lblCountry
        '
        Me.lblCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountry.Location = New System.Drawing.Point(344, 24)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountry.Size = New System.Drawing.Size(49, 17)
        Me.lblCountry.TabIndex = 10
        Me.lblCountry.Text = "Country"
        '
        'lblExchangeName
        '
        Me.lblExchangeName.BackColor = System.Drawing.SystemColors.Control
        Me.lblExchangeName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExchangeName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExchangeName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExchangeName.Location = New System.Drawing.Point(400, 24)
        Me.lblExchangeName.Name = "lblExchangeName"
        Me.lblExchangeName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExchangeName.Size = New System.Drawing.Size(129, 17)
        Me.lblExchangeName.TabIndex = 9
        Me.lblExchangeName.Text = "Exchange Name"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(312, 17)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Default country and exchange to use, if missing:"
        '
        'cmdEdit
        '
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.Enabled = False
        Me.cmdEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(280, 336)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(73, 25)
        Me.cmdEdit.TabIndex = 5
        Me.cmdEdit.Text = "&Edit"
        Me.cmdEdit.UseVisualStyleBackColor = False
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(360, 336)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(73, 25)
        Me.cmdDelete.TabIndex = 6
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(200, 336)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(73, 25)
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.Text = "&Add"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(528, 336)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(73, 25)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'tdbExchanges
        '
        Me.tdbExchanges.AllowColMove = False
        Me.tdbExchanges.AllowColSelect = False
        Me.tdbExchanges.AllowFilter = False
        Me.tdbExchanges.AllowRowSelect = False
        Me.tdbExchanges.AllowUpdate = False
        Me.tdbExchanges.AllowUpdateOnBlur = False
        Me.tdbExchanges.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tdbExchanges.ExtendRightColumn = True
        Me.tdbExchanges.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbExchanges.Images.Add(CType(resources.GetObject("tdbExchanges.Images"), System.Drawing.Image))
        Me.tdbExchanges.Location = New System.Drawing.Point(8, 96)
        Me.tdbExchanges.Name = "tdbExchanges"
        Me.tdbExchanges.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbExchanges.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbExchanges.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbExchanges.PrintInfo.PageSettings = CType(resources.GetObject("tdbExchanges.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbExchanges.RecordSelectors = False
        Me.tdbExchanges.Size = New System.Drawing.Size(600, 232)
        Me.tdbExchanges.TabIndex = 8
        Me.tdbExchanges.Text = "Pending Alerts"
        Me.tdbExchanges.PropBag = resources.GetString("tdbExchanges.PropBag")
        '
        'frmExchangeEdit
        '
        Me.AcceptButton = Me.cmdAdd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(618, 369)
        Me.Controls.Add(Me.tdbExchanges)
        Me.Controls.Add(Me.frmCountryExchange)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdClose)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExchangeEdit"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Exchange Information"
        Me.frmCountryExchange.ResumeLayout(False)
        CType(Me.tdbExchanges, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
