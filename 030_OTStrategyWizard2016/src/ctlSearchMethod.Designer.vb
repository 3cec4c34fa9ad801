<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSearchMethod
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
        Me.fraSearch = New System.Windows.Forms.GroupBox()
        Me.cmdEditSettings = New System.Windows.Forms.Button()
        Me.optGA = New System.Windows.Forms.RadioButton()
        Me.optExhaustive = New System.Windows.Forms.RadioButton()
        Me.fraSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraSearch
        '
        Me.fraSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fraSearch.Controls.Add(Me.cmdEditSettings)
        Me.fraSearch.Controls.Add(Me.optGA)
        Me.fraSearch.Controls.Add(Me.optExhaustive)
        Me.fraSearch.Location = New System.Drawing.Point(2, 0)
        Me.fraSearch.Name = "fraSearch"
        Me.fraSearch.Size = New System.Drawing.Size(266, 75)
        Me.fraSearch.TabIndex = 43
        Me.fraSearch.TabStop = False
        Me.fraSearch.Text = "Search Method"
        '
        'cmdEditSettings
        '
        Me.cmdEditSettings.Location = New System.Drawing.Point(144, 41)
        Me.cmdEditSettings.Name = "cmdEditSettings"
        Me.cmdEditSettings.Size = New System.Drawing.Size(79, 24)
        Me.cmdEditSettings.TabIndex = 21
        Me.cmdEditSettings.Text = "Settings"
        Me.cmdEditSettings.UseVisualStyleBackColor = True
        '
        'optGA
        '
        Me.optGA.Location = New System.Drawing.Point(7, 41)
        Me.optGA.Name = "optGA"
        Me.optGA.Size = New System.Drawing.Size(132, 22)
        Me.optGA.TabIndex = 1
        Me.optGA.Text = "Fast Search"
        '
        'optExhaustive
        '
        Me.optExhaustive.Location = New System.Drawing.Point(7, 18)
        Me.optExhaustive.Name = "optExhaustive"
        Me.optExhaustive.Size = New System.Drawing.Size(132, 21)
        Me.optExhaustive.TabIndex = 0
        Me.optExhaustive.Text = "Exhaustive Search"
        '
        'ctlSearchMethod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fraSearch)
        Me.Name = "ctlSearchMethod"
        Me.Size = New System.Drawing.Size(269, 76)
        Me.fraSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraSearch As System.Windows.Forms.GroupBox
    Public WithEvents cmdEditSettings As System.Windows.Forms.Button
    Friend WithEvents optGA As System.Windows.Forms.RadioButton
    Friend WithEvents optExhaustive As System.Windows.Forms.RadioButton

End Class
