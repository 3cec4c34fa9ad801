' The designer's half of frmStrategyFinder: its components and the controls InitializeComponent creates
' (those not declared in the other pieces).
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmStrategyFinder
    Inherits DrasaDex.frmBase

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdPause As System.Windows.Forms.Button
    Friend WithEvents tabSettings As System.Windows.Forms.TabPage
    Friend WithEvents lblctlOutputSettings As System.Windows.Forms.Label
    Friend WithEvents lblctlOutputStats As System.Windows.Forms.Label
    Friend WithEvents lblctlSearchMethod As System.Windows.Forms.Label
    Friend WithEvents fraExperiment As System.Windows.Forms.GroupBox
    Friend WithEvents lblTimeframe As System.Windows.Forms.Label
    Friend WithEvents cmdOptimizeTimeframes As System.Windows.Forms.Button
    Friend WithEvents cmdEditParam As System.Windows.Forms.Button
    Friend WithEvents cmbTimeFrame As System.Windows.Forms.ComboBox
    Friend WithEvents cmdDeleteParam As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdAddParam As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tabOutput As System.Windows.Forms.TabPage
    Friend WithEvents cmdConfigureGrid As System.Windows.Forms.Button
    Friend WithEvents cmdCreateStrategy As System.Windows.Forms.Button
    Friend WithEvents chkDisplayAvg As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbShape As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOutput As System.Windows.Forms.ComboBox
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents cmbParam1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblParam1 As System.Windows.Forms.Label
    Friend WithEvents cmd3DColor2 As System.Windows.Forms.Button
    Friend WithEvents cmd3DColor1 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button

End Class
