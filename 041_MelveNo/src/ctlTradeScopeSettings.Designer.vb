Partial Class ctlTradeScopeSettings
    Inherits DrasaDex.ctlBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraTradeScopeDisplay = New System.Windows.Forms.GroupBox()
        Me.chkAdjustVerticalScale = New System.Windows.Forms.CheckBox()
        Me.lblHighColorValue = New System.Windows.Forms.Label()
        Me.lblHorizontal = New System.Windows.Forms.Label()
        Me.lblMiddleColorValue = New System.Windows.Forms.Label()
        Me.txtHorizontalProjection = New System.Windows.Forms.TextBox()
        Me.lblLowPercent = New System.Windows.Forms.Label()
        Me.txtHighColorValue = New System.Windows.Forms.TextBox()
        Me.txtMiddleColorValue = New System.Windows.Forms.TextBox()
        Me.txtLowColorValue = New System.Windows.Forms.TextBox()
        Me.lblHighAt = New System.Windows.Forms.Label()
        Me.lblMiddleAt = New System.Windows.Forms.Label()
        Me.C = New System.Windows.Forms.Label()
        Me.cmdChangeMiddleColor = New System.Windows.Forms.Button()
        Me.lblPickedMiddleColor = New System.Windows.Forms.Label()
        Me.lblMiddleColor = New System.Windows.Forms.Label()
        Me.cmdChangeHighColor = New System.Windows.Forms.Button()
        Me.cmdChangeLowColor = New System.Windows.Forms.Button()
        Me.lblPickedLowColor = New System.Windows.Forms.Label()
        Me.lblPickedHighColor = New System.Windows.Forms.Label()
        Me.lblHighColor = New System.Windows.Forms.Label()
        Me.lblLowColor = New System.Windows.Forms.Label()
        Me.fraTradeScope = New System.Windows.Forms.GroupBox()
        Me.lblScopeBase = New System.Windows.Forms.Label()
        Me.optMarket = New System.Windows.Forms.RadioButton()
        Me.optSymbol = New System.Windows.Forms.RadioButton()
        Me.lblTradeScope = New System.Windows.Forms.Label()
        Me.cmbTradeScope = New System.Windows.Forms.ComboBox()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.chkPlotHistorical = New System.Windows.Forms.CheckBox()
        Me.fraTradeScopeDisplay.SuspendLayout()
        Me.fraTradeScope.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraTradeScopeDisplay
        '
        Me.fraTradeScopeDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTradeScopeDisplay.Controls.Add(Me.chkPlotHistorical)
        Me.fraTradeScopeDisplay.Controls.Add(Me.chkAdjustVerticalScale)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblHighColorValue)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblHorizontal)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblMiddleColorValue)
        Me.fraTradeScopeDisplay.Controls.Add(Me.txtHorizontalProjection)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblLowPercent)
        Me.fraTradeScopeDisplay.Controls.Add(Me.txtHighColorValue)
        Me.fraTradeScopeDisplay.Controls.Add(Me.txtMiddleColorValue)
        Me.fraTradeScopeDisplay.Controls.Add(Me.txtLowColorValue)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblHighAt)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblMiddleAt)
        Me.fraTradeScopeDisplay.Controls.Add(Me.C)
        Me.fraTradeScopeDisplay.Controls.Add(Me.cmdChangeMiddleColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblPickedMiddleColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblMiddleColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.cmdChangeHighColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.cmdChangeLowColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblPickedLowColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblPickedHighColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblHighColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblLowColor)
        Me.fraTradeScopeDisplay.Location = New System.Drawing.Point(1, 72)
        Me.fraTradeScopeDisplay.Name = "fraTradeScopeDisplay"
        Me.fraTradeScopeDisplay.Size = New System.Drawing.Size(389, 180)
        Me.fraTradeScopeDisplay.TabIndex = 7
        Me.fraTradeScopeDisplay.TabStop = False
        Me.fraTradeScopeDisplay.Text = "Display Settings"
        '
        'chkAdjustVerticalScale
        '
        Me.chkAdjustVerticalScale.AutoSize = True
        Me.chkAdjustVerticalScale.Location = New System.Drawing.Point(15, 137)
        Me.chkAdjustVerticalScale.Name = "chkAdjustVerticalScale"
        Me.chkAdjustVerticalScale.Size = New System.Drawing.Size(123, 17)
        Me.chkAdjustVerticalScale.TabIndex = 124
        Me.chkAdjustVerticalScale.Text = "Adjust Vertical Scale"
        Me.chkAdjustVerticalScale.UseVisualStyleBackColor = True
        '
        'lblHighColorValue
        '
        Me.lblHighColorValue.Location = New System.Drawing.Point(328, 76)
        Me.lblHighColorValue.Name = "lblHighColorValue"
        Me.lblHighColorValue.Size = New System.Drawing.Size(27, 16)
        Me.lblHighColorValue.TabIndex = 123
        Me.lblHighColorValue.Text = "%"
        '
        'lblHorizontal
        '
        Me.lblHorizontal.Location = New System.Drawing.Point(12, 112)
        Me.lblHorizontal.Name = "lblHorizontal"
        Me.lblHorizontal.Size = New System.Drawing.Size(150, 16)
        Me.lblHorizontal.TabIndex = 0
        Me.lblHorizontal.Text = "Horizontal Margin (bars):"
        '
        'lblMiddleColorValue
        '
        Me.lblMiddleColorValue.Location = New System.Drawing.Point(328, 50)
        Me.lblMiddleColorValue.Name = "lblMiddleColorValue"
        Me.lblMiddleColorValue.Size = New System.Drawing.Size(27, 16)
        Me.lblMiddleColorValue.TabIndex = 122
        Me.lblMiddleColorValue.Text = "%"
        '
        'txtHorizontalProjection
        '
        Me.txtHorizontalProjection.Location = New System.Drawing.Point(168, 109)
        Me.txtHorizontalProjection.Name = "txtHorizontalProjection"
        Me.txtHorizontalProjection.Size = New System.Drawing.Size(50, 20)
        Me.txtHorizontalProjection.TabIndex = 1
        Me.txtHorizontalProjection.Tag = ""
        Me.txtHorizontalProjection.Text = "10"
        '
        'lblLowPercent
        '
        Me.lblLowPercent.Location = New System.Drawing.Point(328, 24)
        Me.lblLowPercent.Name = "lblLowPercent"
        Me.lblLowPercent.Size = New System.Drawing.Size(27, 16)
        Me.lblLowPercent.TabIndex = 121
        Me.lblLowPercent.Text = "%"
        '
        'txtHighColorValue
        '
        Me.txtHighColorValue.Location = New System.Drawing.Point(272, 74)
        Me.txtHighColorValue.Name = "txtHighColorValue"
        Me.txtHighColorValue.Size = New System.Drawing.Size(50, 20)
        Me.txtHighColorValue.TabIndex = 120
        Me.txtHighColorValue.Text = "100"
        '
        'txtMiddleColorValue
        '
        Me.txtMiddleColorValue.Location = New System.Drawing.Point(272, 48)
        Me.txtMiddleColorValue.Name = "txtMiddleColorValue"
        Me.txtMiddleColorValue.Size = New System.Drawing.Size(50, 20)
        Me.txtMiddleColorValue.TabIndex = 119
        Me.txtMiddleColorValue.Text = "70"
        '
        'txtLowColorValue
        '
        Me.txtLowColorValue.Location = New System.Drawing.Point(272, 22)
        Me.txtLowColorValue.Name = "txtLowColorValue"
        Me.txtLowColorValue.Size = New System.Drawing.Size(50, 20)
        Me.txtLowColorValue.TabIndex = 118
        Me.txtLowColorValue.Text = "40"
        '
        'lblHighAt
        '
        Me.lblHighAt.Location = New System.Drawing.Point(240, 76)
        Me.lblHighAt.Name = "lblHighAt"
        Me.lblHighAt.Size = New System.Drawing.Size(27, 16)
        Me.lblHighAt.TabIndex = 117
        Me.lblHighAt.Text = "at"
        '
        'lblMiddleAt
        '
        Me.lblMiddleAt.Location = New System.Drawing.Point(240, 50)
        Me.lblMiddleAt.Name = "lblMiddleAt"
        Me.lblMiddleAt.Size = New System.Drawing.Size(27, 16)
        Me.lblMiddleAt.TabIndex = 116
        Me.lblMiddleAt.Text = "at"
        '
        'C
        '
        Me.C.Location = New System.Drawing.Point(240, 24)
        Me.C.Name = "C"
        Me.C.Size = New System.Drawing.Size(27, 16)
        Me.C.TabIndex = 115
        Me.C.Text = "at"
        '
        'cmdChangeMiddleColor
        '
        Me.cmdChangeMiddleColor.Location = New System.Drawing.Point(193, 46)
        Me.cmdChangeMiddleColor.Name = "cmdChangeMiddleColor"
        Me.cmdChangeMiddleColor.Size = New System.Drawing.Size(24, 24)
        Me.cmdChangeMiddleColor.TabIndex = 114
        Me.cmdChangeMiddleColor.Text = "..."
        '
        'lblPickedMiddleColor
        '
        Me.lblPickedMiddleColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPickedMiddleColor.Location = New System.Drawing.Point(108, 46)
        Me.lblPickedMiddleColor.Name = "lblPickedMiddleColor"
        Me.lblPickedMiddleColor.Size = New System.Drawing.Size(80, 24)
        Me.lblPickedMiddleColor.TabIndex = 113
        '
        'lblMiddleColor
        '
        Me.lblMiddleColor.Location = New System.Drawing.Point(12, 50)
        Me.lblMiddleColor.Name = "lblMiddleColor"
        Me.lblMiddleColor.Size = New System.Drawing.Size(90, 16)
        Me.lblMiddleColor.TabIndex = 112
        Me.lblMiddleColor.Text = "Middle Color:"
        '
        'cmdChangeHighColor
        '
        Me.cmdChangeHighColor.Location = New System.Drawing.Point(193, 72)
        Me.cmdChangeHighColor.Name = "cmdChangeHighColor"
        Me.cmdChangeHighColor.Size = New System.Drawing.Size(24, 24)
        Me.cmdChangeHighColor.TabIndex = 111
        Me.cmdChangeHighColor.Text = "..."
        '
        'cmdChangeLowColor
        '
        Me.cmdChangeLowColor.Location = New System.Drawing.Point(193, 20)
        Me.cmdChangeLowColor.Name = "cmdChangeLowColor"
        Me.cmdChangeLowColor.Size = New System.Drawing.Size(24, 24)
        Me.cmdChangeLowColor.TabIndex = 108
        Me.cmdChangeLowColor.Text = "..."
        '
        'lblPickedLowColor
        '
        Me.lblPickedLowColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPickedLowColor.Location = New System.Drawing.Point(108, 20)
        Me.lblPickedLowColor.Name = "lblPickedLowColor"
        Me.lblPickedLowColor.Size = New System.Drawing.Size(80, 24)
        Me.lblPickedLowColor.TabIndex = 107
        '
        'lblPickedHighColor
        '
        Me.lblPickedHighColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPickedHighColor.Location = New System.Drawing.Point(108, 72)
        Me.lblPickedHighColor.Name = "lblPickedHighColor"
        Me.lblPickedHighColor.Size = New System.Drawing.Size(80, 24)
        Me.lblPickedHighColor.TabIndex = 110
        '
        'lblHighColor
        '
        Me.lblHighColor.Location = New System.Drawing.Point(12, 76)
        Me.lblHighColor.Name = "lblHighColor"
        Me.lblHighColor.Size = New System.Drawing.Size(90, 16)
        Me.lblHighColor.TabIndex = 109
        Me.lblHighColor.Text = "High Color:"
        '
        'lblLowColor
        '
        Me.lblLowColor.Location = New System.Drawing.Point(12, 24)
        Me.lblLowColor.Name = "lblLowColor"
        Me.lblLowColor.Size = New System.Drawing.Size(58, 16)
        Me.lblLowColor.TabIndex = 106
        Me.lblLowColor.Text = "Low Color:"
        '
        'fraTradeScope
        '
        Me.fraTradeScope.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTradeScope.Controls.Add(Me.lblScopeBase)
        Me.fraTradeScope.Controls.Add(Me.optMarket)
        Me.fraTradeScope.Controls.Add(Me.optSymbol)
        Me.fraTradeScope.Controls.Add(Me.lblTradeScope)
        Me.fraTradeScope.Controls.Add(Me.cmbTradeScope)
        Me.fraTradeScope.Location = New System.Drawing.Point(1, 0)
        Me.fraTradeScope.Name = "fraTradeScope"
        Me.fraTradeScope.Size = New System.Drawing.Size(389, 66)
        Me.fraTradeScope.TabIndex = 6
        Me.fraTradeScope.TabStop = False
        Me.fraTradeScope.Text = "TradeScope Settings"
        '
        'lblScopeBase
        '
        Me.lblScopeBase.Location = New System.Drawing.Point(7, 42)
        Me.lblScopeBase.Name = "lblScopeBase"
        Me.lblScopeBase.Size = New System.Drawing.Size(102, 16)
        Me.lblScopeBase.TabIndex = 12
        Me.lblScopeBase.Text = "Based on:"
        '
        'optMarket
        '
        Me.optMarket.AutoSize = True
        Me.optMarket.Location = New System.Drawing.Point(272, 42)
        Me.optMarket.Name = "optMarket"
        Me.optMarket.Size = New System.Drawing.Size(55, 17)
        Me.optMarket.TabIndex = 11
        Me.optMarket.Text = "Global"
        Me.optMarket.UseVisualStyleBackColor = True
        '
        'optSymbol
        '
        Me.optSymbol.AutoSize = True
        Me.optSymbol.Location = New System.Drawing.Point(142, 42)
        Me.optSymbol.Name = "optSymbol"
        Me.optSymbol.Size = New System.Drawing.Size(59, 17)
        Me.optSymbol.TabIndex = 10
        Me.optSymbol.Text = "Symbol"
        Me.optSymbol.UseVisualStyleBackColor = True
        '
        'lblTradeScope
        '
        Me.lblTradeScope.Location = New System.Drawing.Point(5, 18)
        Me.lblTradeScope.Name = "lblTradeScope"
        Me.lblTradeScope.Size = New System.Drawing.Size(102, 16)
        Me.lblTradeScope.TabIndex = 2
        Me.lblTradeScope.Text = "TradeScope:"
        '
        'cmbTradeScope
        '
        Me.cmbTradeScope.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTradeScope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTradeScope.Location = New System.Drawing.Point(142, 15)
        Me.cmbTradeScope.Name = "cmbTradeScope"
        Me.cmbTradeScope.Size = New System.Drawing.Size(242, 21)
        Me.cmbTradeScope.Sorted = True
        Me.cmbTradeScope.TabIndex = 3
        '
        'chkPlotHistorical
        '
        Me.chkPlotHistorical.AutoSize = True
        Me.chkPlotHistorical.Location = New System.Drawing.Point(15, 160)
        Me.chkPlotHistorical.Name = "chkPlotHistorical"
        Me.chkPlotHistorical.Size = New System.Drawing.Size(218, 17)
        Me.chkPlotHistorical.TabIndex = 125
        Me.chkPlotHistorical.Text = "Plot Historical TradeScope on Crosshairs"
        Me.chkPlotHistorical.UseVisualStyleBackColor = True
        '
        'ctlTradeScopeSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Controls.Add(Me.fraTradeScopeDisplay)
        Me.Controls.Add(Me.fraTradeScope)
        Me.Name = "ctlTradeScopeSettings"
        Me.Size = New System.Drawing.Size(391, 257)
        Me.fraTradeScopeDisplay.ResumeLayout(False)
        Me.fraTradeScopeDisplay.PerformLayout()
        Me.fraTradeScope.ResumeLayout(False)
        Me.fraTradeScope.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents fraTradeScopeDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents cmdChangeHighColor As System.Windows.Forms.Button
    Friend WithEvents cmdChangeLowColor As System.Windows.Forms.Button
    Friend WithEvents lblPickedLowColor As System.Windows.Forms.Label
    Friend WithEvents lblPickedHighColor As System.Windows.Forms.Label
    Friend WithEvents lblHighColor As System.Windows.Forms.Label
    Friend WithEvents lblLowColor As System.Windows.Forms.Label
    Friend WithEvents fraTradeScope As System.Windows.Forms.GroupBox
    Friend WithEvents lblScopeBase As System.Windows.Forms.Label
    Friend WithEvents optMarket As System.Windows.Forms.RadioButton
    Friend WithEvents optSymbol As System.Windows.Forms.RadioButton
    Friend WithEvents lblTradeScope As System.Windows.Forms.Label
    Friend WithEvents cmbTradeScope As System.Windows.Forms.ComboBox
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents cmdChangeMiddleColor As System.Windows.Forms.Button
    Friend WithEvents lblPickedMiddleColor As System.Windows.Forms.Label
    Friend WithEvents lblMiddleColor As System.Windows.Forms.Label
    Friend WithEvents lblHighAt As System.Windows.Forms.Label
    Friend WithEvents lblMiddleAt As System.Windows.Forms.Label
    Friend WithEvents C As System.Windows.Forms.Label
    Friend WithEvents txtLowColorValue As System.Windows.Forms.TextBox
    Friend WithEvents txtHighColorValue As System.Windows.Forms.TextBox
    Friend WithEvents txtMiddleColorValue As System.Windows.Forms.TextBox
    Friend WithEvents lblHighColorValue As System.Windows.Forms.Label
    Friend WithEvents lblMiddleColorValue As System.Windows.Forms.Label
    Friend WithEvents lblLowPercent As System.Windows.Forms.Label
    Friend WithEvents lblHorizontal As System.Windows.Forms.Label
    Friend WithEvents txtHorizontalProjection As System.Windows.Forms.TextBox
    Friend WithEvents chkAdjustVerticalScale As System.Windows.Forms.CheckBox
    Friend WithEvents chkPlotHistorical As System.Windows.Forms.CheckBox
End Class
