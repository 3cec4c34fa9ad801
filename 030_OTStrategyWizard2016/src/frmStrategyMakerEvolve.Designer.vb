<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmStrategyMaker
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
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents tdbStatistics As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents tabStrategyMaker As System.Windows.Forms.TabControl
    Friend WithEvents tabOutput As System.Windows.Forms.TabPage
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdCreateStrategy As System.Windows.Forms.Button
    Friend WithEvents sbMainStatus As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents tabSettings As System.Windows.Forms.TabPage
    Friend WithEvents fraTemplate As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTimeFrame As System.Windows.Forms.ComboBox
    Friend WithEvents tabGraph2D As System.Windows.Forms.TabPage
    Friend WithEvents cmbParam1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblParam1 As System.Windows.Forms.Label
    Friend WithEvents cmbOutput As System.Windows.Forms.ComboBox
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents cmdConfigureGrid As System.Windows.Forms.Button
    Friend WithEvents cmbShape As System.Windows.Forms.ComboBox
    Friend WithEvents c1cOutput2D As C1.Win.C1Chart.C1Chart
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbSize As System.Windows.Forms.ComboBox
    Friend WithEvents chkDisplayAvg As System.Windows.Forms.CheckBox
    Friend WithEvents tabGraph3D As System.Windows.Forms.TabPage
    Friend WithEvents cmb3DParam2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmb3DOutput As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmb3DParam1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents vscZAxis As System.Windows.Forms.VScrollBar
    Friend WithEvents hscRotate As System.Windows.Forms.HScrollBar
    Friend WithEvents c1cOutput3D As C1.Win.C1Chart3D.C1Chart3D
    Friend WithEvents cmbStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lbl3dColor2 As System.Windows.Forms.Label
    Friend WithEvents cmd3DColor2 As System.Windows.Forms.Button
    Friend WithEvents lbl3dColor1 As System.Windows.Forms.Label
    Friend WithEvents cmd3DColor1 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbStrategy As System.Windows.Forms.ComboBox
    Friend WithEvents lblctlBaseFlowChart As System.Windows.Forms.Label
    Friend WithEvents fraStrategy As System.Windows.Forms.GroupBox
    Friend WithEvents fraConfiguration As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutomatic As System.Windows.Forms.CheckBox
    Friend WithEvents lblTimeToCompletion As System.Windows.Forms.Label
    Friend WithEvents lblPermutations As System.Windows.Forms.Label
    Friend WithEvents lblctlStrategySelector As System.Windows.Forms.Label
    Friend WithEvents lblctlViewFlowChart As System.Windows.Forms.Label
End Class
