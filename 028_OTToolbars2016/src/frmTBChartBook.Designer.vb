Partial Class frmTBChartBook
    Inherits frmTBBase

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents tabHorizontal As System.Windows.Forms.TabControl
    Friend WithEvents tabVertical As System.Windows.Forms.TabControl
    Friend WithEvents tabHorizMain As System.Windows.Forms.TabPage
    Friend WithEvents tabVerticalMain As System.Windows.Forms.TabPage
    Friend WithEvents tabHorizNew As System.Windows.Forms.TabPage
    Friend WithEvents tabVerticalNew As System.Windows.Forms.TabPage
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLabelTab As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddTab As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsertTab As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveTab As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintChartbook As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReset As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabHorizontal = New System.Windows.Forms.TabControl
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuLabelTab = New System.Windows.Forms.MenuItem
        Me.mnuAddTab = New System.Windows.Forms.MenuItem
        Me.mnuInsertTab = New System.Windows.Forms.MenuItem
        Me.mnuRemoveTab = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuPrintChartbook = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuReset = New System.Windows.Forms.MenuItem
        Me.tabHorizMain = New System.Windows.Forms.TabPage
        Me.tabHorizNew = New System.Windows.Forms.TabPage
        Me.tabVertical = New System.Windows.Forms.TabControl
        Me.tabVerticalMain = New System.Windows.Forms.TabPage
        Me.tabVerticalNew = New System.Windows.Forms.TabPage
        Me.tabHorizontal.SuspendLayout()
        Me.tabVertical.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabHorizontal
        '
        Me.tabHorizontal.ContextMenu = Me.ContextMenu1
        Me.tabHorizontal.Controls.Add(Me.tabHorizMain)
        Me.tabHorizontal.Controls.Add(Me.tabHorizNew)
        Me.tabHorizontal.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabHorizontal.Location = New System.Drawing.Point(8, 48)
        Me.tabHorizontal.Name = "tabHorizontal"
        Me.tabHorizontal.SelectedIndex = 0
        Me.tabHorizontal.Size = New System.Drawing.Size(208, 24)
        Me.tabHorizontal.TabIndex = 0
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLabelTab, Me.mnuAddTab, Me.mnuInsertTab, Me.mnuRemoveTab, Me.MenuItem5, Me.mnuPrintChartbook, Me.MenuItem7, Me.mnuReset})
        '
        'mnuLabelTab
        '
        Me.mnuLabelTab.Index = 0
        Me.mnuLabelTab.Text = "&Label Tab"
        '
        'mnuAddTab
        '
        Me.mnuAddTab.Index = 1
        Me.mnuAddTab.Text = "&Add Tab"
        '
        'mnuInsertTab
        '
        Me.mnuInsertTab.Index = 2
        Me.mnuInsertTab.Text = "&Insert Tab"
        '
        'mnuRemoveTab
        '
        Me.mnuRemoveTab.Index = 3
        Me.mnuRemoveTab.Text = "&Remove Tab"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "-"
        '
        'mnuPrintChartbook
        '
        Me.mnuPrintChartbook.Index = 5
        Me.mnuPrintChartbook.Text = "&Print Chartbook"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 6
        Me.MenuItem7.Text = "-"
        '
        'mnuReset
        '
        Me.mnuReset.Index = 7
        Me.mnuReset.Text = "R&eset"
        '
        'tabHorizMain
        '
        Me.tabHorizMain.Location = New System.Drawing.Point(4, 25)
        Me.tabHorizMain.Name = "tabHorizMain"
        Me.tabHorizMain.Size = New System.Drawing.Size(200, 0)
        Me.tabHorizMain.TabIndex = 0
        Me.tabHorizMain.Text = "Main"
        '
        'tabHorizNew
        '
        Me.tabHorizNew.Location = New System.Drawing.Point(4, 25)
        Me.tabHorizNew.Name = "tabHorizNew"
        Me.tabHorizNew.Size = New System.Drawing.Size(200, 0)
        Me.tabHorizNew.TabIndex = 1
        Me.tabHorizNew.Text = "New"
        '
        'tabVertical
        '
        Me.tabVertical.Alignment = System.Windows.Forms.TabAlignment.Right
        Me.tabVertical.ContextMenu = Me.ContextMenu1
        Me.tabVertical.Controls.Add(Me.tabVerticalMain)
        Me.tabVertical.Controls.Add(Me.tabVerticalNew)
        Me.tabVertical.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabVertical.Location = New System.Drawing.Point(240, 8)
        Me.tabVertical.Multiline = True
        Me.tabVertical.Name = "tabVertical"
        Me.tabVertical.SelectedIndex = 0
        Me.tabVertical.Size = New System.Drawing.Size(48, 120)
        Me.tabVertical.TabIndex = 1
        '
        'tabVerticalMain
        '
        Me.tabVerticalMain.Location = New System.Drawing.Point(4, 4)
        Me.tabVerticalMain.Name = "tabVerticalMain"
        Me.tabVerticalMain.Size = New System.Drawing.Size(20, 112)
        Me.tabVerticalMain.TabIndex = 0
        Me.tabVerticalMain.Text = "Main"
        '
        'tabVerticalNew
        '
        Me.tabVerticalNew.Location = New System.Drawing.Point(4, 4)
        Me.tabVerticalNew.Name = "tabVerticalNew"
        Me.tabVerticalNew.Size = New System.Drawing.Size(20, 112)
        Me.tabVerticalNew.TabIndex = 1
        Me.tabVerticalNew.Text = "New"
        '
        'frmTBChartBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(292, 184)
        Me.Controls.Add(Me.tabVertical)
        Me.Controls.Add(Me.tabHorizontal)
        Me.Name = "frmTBChartBook"
        Me.Text = "frmTBChartBook"
        Me.Controls.SetChildIndex(Me.tabHorizontal, 0)
        Me.Controls.SetChildIndex(Me.tabVertical, 0)
        Me.tabHorizontal.ResumeLayout(False)
        Me.tabVertical.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
