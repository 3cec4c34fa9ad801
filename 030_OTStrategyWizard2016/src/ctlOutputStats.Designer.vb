<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlOutputStats
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.fraOutputStatistics = New System.Windows.Forms.GroupBox()
        Me.optPortfolioSimulation = New System.Windows.Forms.RadioButton()
        Me.optPerformanceStats = New System.Windows.Forms.RadioButton()
        Me.cmbPortfolioSimulation = New System.Windows.Forms.ComboBox()
        Me.fraOutputStatistics.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraOutputStatistics
        '
        Me.fraOutputStatistics.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraOutputStatistics.Controls.Add(Me.optPortfolioSimulation)
        Me.fraOutputStatistics.Controls.Add(Me.optPerformanceStats)
        Me.fraOutputStatistics.Controls.Add(Me.cmbPortfolioSimulation)
        Me.fraOutputStatistics.Location = New System.Drawing.Point(3, 0)
        Me.fraOutputStatistics.Name = "fraOutputStatistics"
        Me.fraOutputStatistics.Size = New System.Drawing.Size(358, 75)
        Me.fraOutputStatistics.TabIndex = 45
        Me.fraOutputStatistics.TabStop = False
        Me.fraOutputStatistics.Text = "Output Statistics"
        '
        'optPortfolioSimulation
        '
        Me.optPortfolioSimulation.AutoSize = True
        Me.optPortfolioSimulation.Location = New System.Drawing.Point(7, 41)
        Me.optPortfolioSimulation.Name = "optPortfolioSimulation"
        Me.optPortfolioSimulation.Size = New System.Drawing.Size(114, 17)
        Me.optPortfolioSimulation.TabIndex = 38
        Me.optPortfolioSimulation.TabStop = True
        Me.optPortfolioSimulation.Text = "Portfolio Simulation"
        Me.optPortfolioSimulation.UseVisualStyleBackColor = True
        '
        'optPerformanceStats
        '
        Me.optPerformanceStats.AutoSize = True
        Me.optPerformanceStats.Location = New System.Drawing.Point(7, 19)
        Me.optPerformanceStats.Name = "optPerformanceStats"
        Me.optPerformanceStats.Size = New System.Drawing.Size(120, 17)
        Me.optPerformanceStats.TabIndex = 37
        Me.optPerformanceStats.Text = "Performance Report"
        Me.optPerformanceStats.UseVisualStyleBackColor = True
        '
        'cmbPortfolioSimulation
        '
        Me.cmbPortfolioSimulation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPortfolioSimulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPortfolioSimulation.Location = New System.Drawing.Point(144, 41)
        Me.cmbPortfolioSimulation.Name = "cmbPortfolioSimulation"
        Me.cmbPortfolioSimulation.Size = New System.Drawing.Size(208, 21)
        Me.cmbPortfolioSimulation.TabIndex = 36
        '
        'ctlOutputStats
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fraOutputStatistics)
        Me.Name = "ctlOutputStats"
        Me.Size = New System.Drawing.Size(364, 77)
        Me.fraOutputStatistics.ResumeLayout(False)
        Me.fraOutputStatistics.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraOutputStatistics As GroupBox
    Friend WithEvents optPortfolioSimulation As RadioButton
    Friend WithEvents optPerformanceStats As RadioButton
    Friend WithEvents cmbPortfolioSimulation As ComboBox
End Class
