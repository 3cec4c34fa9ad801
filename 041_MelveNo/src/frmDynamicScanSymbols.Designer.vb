<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDynamicScanSymbols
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDynamicScanSymbols))
        Me.cmdClose = New System.Windows.Forms.Button
        Me.tdbSymbols = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmbScanDates = New System.Windows.Forms.ComboBox
        Me.cmdPrevDate = New System.Windows.Forms.Button
        Me.cmdNextDate = New System.Windows.Forms.Button
        CType(Me.tdbSymbols, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(217, 596)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 25)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'tdbSymbols
        '
        Me.tdbSymbols.AllowColMove = False
        Me.tdbSymbols.AllowColSelect = False
        Me.tdbSymbols.AllowRowSelect = False
        Me.tdbSymbols.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.tdbSymbols.AllowSort = False
        Me.tdbSymbols.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbSymbols.ExtendRightColumn = True
        Me.tdbSymbols.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbSymbols.Images.Add(CType(resources.GetObject("tdbSymbols.Images"), System.Drawing.Image))
        Me.tdbSymbols.Location = New System.Drawing.Point(5, 39)
        Me.tdbSymbols.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.tdbSymbols.Name = "tdbSymbols"
        Me.tdbSymbols.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbSymbols.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbSymbols.PreviewInfo.ZoomFactor = 75
        Me.tdbSymbols.PrintInfo.PageSettings = CType(resources.GetObject("tdbSymbols.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbSymbols.Size = New System.Drawing.Size(300, 551)
        Me.tdbSymbols.TabIndex = 4
        Me.tdbSymbols.Text = "C1TrueDBGrid1"
        Me.tdbSymbols.PropBag = resources.GetString("tdbSymbols.PropBag")
        '
        'cmbScanDates
        '
        Me.cmbScanDates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanDates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanDates.FormattingEnabled = True
        Me.cmbScanDates.Location = New System.Drawing.Point(88, 12)
        Me.cmbScanDates.Name = "cmbScanDates"
        Me.cmbScanDates.Size = New System.Drawing.Size(133, 21)
        Me.cmbScanDates.TabIndex = 5
        '
        'cmdPrevDate
        '
        Me.cmdPrevDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrevDate.Location = New System.Drawing.Point(238, 12)
        Me.cmdPrevDate.Name = "cmdPrevDate"
        Me.cmdPrevDate.Size = New System.Drawing.Size(67, 22)
        Me.cmdPrevDate.TabIndex = 6
        Me.cmdPrevDate.Text = ">>"
        Me.cmdPrevDate.UseVisualStyleBackColor = True
        '
        'cmdNextDate
        '
        Me.cmdNextDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNextDate.Location = New System.Drawing.Point(5, 12)
        Me.cmdNextDate.Name = "cmdNextDate"
        Me.cmdNextDate.Size = New System.Drawing.Size(67, 22)
        Me.cmdNextDate.TabIndex = 6
        Me.cmdNextDate.Text = "<<"
        Me.cmdNextDate.UseVisualStyleBackColor = True
        '
        'frmDynamicScanSymbols
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(310, 625)
        Me.Controls.Add(Me.cmdNextDate)
        Me.Controls.Add(Me.cmdPrevDate)
        Me.Controls.Add(Me.cmbScanDates)
        Me.Controls.Add(Me.tdbSymbols)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmDynamicScanSymbols"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dynamic Scan Symbols"
        CType(Me.tdbSymbols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents tdbSymbols As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cmbScanDates As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPrevDate As System.Windows.Forms.Button
    Friend WithEvents cmdNextDate As System.Windows.Forms.Button
End Class
