<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDynamicTrendProperties
    Inherits DrasaDex.frmBase

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraTradeScopeDisplay = New System.Windows.Forms.GroupBox()
        Me.lblSegmentsToSortOn = New System.Windows.Forms.Label()
        Me.txtSegmentsToSortOn = New System.Windows.Forms.TextBox()
        Me.chkDisplayNumericValues = New System.Windows.Forms.CheckBox()
        Me.lblSegmentsToDisplay = New System.Windows.Forms.Label()
        Me.txtSegmentsToDisplay = New System.Windows.Forms.TextBox()
        Me.cmdChangeMiddleColor = New System.Windows.Forms.Button()
        Me.lblPickedMiddleColor = New System.Windows.Forms.Label()
        Me.lblMiddleColor = New System.Windows.Forms.Label()
        Me.cmdChangeHighColor = New System.Windows.Forms.Button()
        Me.cmdChangeLowColor = New System.Windows.Forms.Button()
        Me.lblPickedLowColor = New System.Windows.Forms.Label()
        Me.lblPickedHighColor = New System.Windows.Forms.Label()
        Me.lblHighColor = New System.Windows.Forms.Label()
        Me.lblLowColor = New System.Windows.Forms.Label()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.fraCalculation = New System.Windows.Forms.GroupBox()
        Me.panMethod = New System.Windows.Forms.Panel()
        Me.optRecent = New System.Windows.Forms.RadioButton()
        Me.optChange = New System.Windows.Forms.RadioButton()
        Me.optAverage = New System.Windows.Forms.RadioButton()
        Me.optMedian = New System.Windows.Forms.RadioButton()
        Me.txtMaximum = New System.Windows.Forms.TextBox()
        Me.lblAnd = New System.Windows.Forms.Label()
        Me.lblBars = New System.Windows.Forms.Label()
        Me.txtAutomaticBars = New System.Windows.Forms.TextBox()
        Me.txtMinimum = New System.Windows.Forms.TextBox()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me.optRange = New System.Windows.Forms.RadioButton()
        Me.cmbPeriod = New System.Windows.Forms.ComboBox()
        Me.cmbSegmentPeriod = New System.Windows.Forms.ComboBox()
        Me.optAutomaticRescaling = New System.Windows.Forms.RadioButton()
        Me.lblRescale = New System.Windows.Forms.Label()
        Me.chkUseSymbol = New System.Windows.Forms.CheckBox()
        Me.txtSymbol = New System.Windows.Forms.TextBox()
        Me.lblMethod = New System.Windows.Forms.Label()
        Me.lblPeriodsPerSegment = New System.Windows.Forms.Label()
        Me.txtPeriodsPerSegment = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFormula = New System.Windows.Forms.TextBox()
        Me.lblFormula = New System.Windows.Forms.Label()
        Me.cmdFormula = New System.Windows.Forms.Button()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.fraTradeScopeDisplay.SuspendLayout()
        Me.fraCalculation.SuspendLayout()
        Me.panMethod.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(382, 338)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(69, 26)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "Save"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(234, 338)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(69, 26)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraTradeScopeDisplay
        '
        Me.fraTradeScopeDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblSegmentsToSortOn)
        Me.fraTradeScopeDisplay.Controls.Add(Me.txtSegmentsToSortOn)
        Me.fraTradeScopeDisplay.Controls.Add(Me.chkDisplayNumericValues)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblSegmentsToDisplay)
        Me.fraTradeScopeDisplay.Controls.Add(Me.txtSegmentsToDisplay)
        Me.fraTradeScopeDisplay.Controls.Add(Me.cmdChangeMiddleColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblPickedMiddleColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblMiddleColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.cmdChangeHighColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.cmdChangeLowColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblPickedLowColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblPickedHighColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblHighColor)
        Me.fraTradeScopeDisplay.Controls.Add(Me.lblLowColor)
        Me.fraTradeScopeDisplay.Location = New System.Drawing.Point(1, 164)
        Me.fraTradeScopeDisplay.Name = "fraTradeScopeDisplay"
        Me.fraTradeScopeDisplay.Size = New System.Drawing.Size(450, 168)
        Me.fraTradeScopeDisplay.TabIndex = 40
        Me.fraTradeScopeDisplay.TabStop = False
        Me.fraTradeScopeDisplay.Text = "Display Settings"
        '
        'lblSegmentsToSortOn
        '
        Me.lblSegmentsToSortOn.Location = New System.Drawing.Point(200, 108)
        Me.lblSegmentsToSortOn.Name = "lblSegmentsToSortOn"
        Me.lblSegmentsToSortOn.Size = New System.Drawing.Size(112, 16)
        Me.lblSegmentsToSortOn.TabIndex = 125
        Me.lblSegmentsToSortOn.Text = "Segments to Sort on:"
        '
        'txtSegmentsToSortOn
        '
        Me.txtSegmentsToSortOn.Location = New System.Drawing.Point(316, 106)
        Me.txtSegmentsToSortOn.Name = "txtSegmentsToSortOn"
        Me.txtSegmentsToSortOn.Size = New System.Drawing.Size(50, 20)
        Me.txtSegmentsToSortOn.TabIndex = 126
        Me.txtSegmentsToSortOn.Tag = ""
        Me.txtSegmentsToSortOn.Text = "5"
        '
        'chkDisplayNumericValues
        '
        Me.chkDisplayNumericValues.AutoSize = True
        Me.chkDisplayNumericValues.Location = New System.Drawing.Point(11, 142)
        Me.chkDisplayNumericValues.Name = "chkDisplayNumericValues"
        Me.chkDisplayNumericValues.Size = New System.Drawing.Size(137, 17)
        Me.chkDisplayNumericValues.TabIndex = 124
        Me.chkDisplayNumericValues.Text = "Display Numeric Values"
        Me.chkDisplayNumericValues.UseVisualStyleBackColor = True
        '
        'lblSegmentsToDisplay
        '
        Me.lblSegmentsToDisplay.Location = New System.Drawing.Point(9, 108)
        Me.lblSegmentsToDisplay.Name = "lblSegmentsToDisplay"
        Me.lblSegmentsToDisplay.Size = New System.Drawing.Size(112, 16)
        Me.lblSegmentsToDisplay.TabIndex = 0
        Me.lblSegmentsToDisplay.Text = "Segments to Display:"
        '
        'txtSegmentsToDisplay
        '
        Me.txtSegmentsToDisplay.Location = New System.Drawing.Point(128, 106)
        Me.txtSegmentsToDisplay.Name = "txtSegmentsToDisplay"
        Me.txtSegmentsToDisplay.Size = New System.Drawing.Size(50, 20)
        Me.txtSegmentsToDisplay.TabIndex = 1
        Me.txtSegmentsToDisplay.Tag = ""
        Me.txtSegmentsToDisplay.Text = "10"
        '
        'cmdChangeMiddleColor
        '
        Me.cmdChangeMiddleColor.Location = New System.Drawing.Point(213, 46)
        Me.cmdChangeMiddleColor.Name = "cmdChangeMiddleColor"
        Me.cmdChangeMiddleColor.Size = New System.Drawing.Size(24, 24)
        Me.cmdChangeMiddleColor.TabIndex = 114
        Me.cmdChangeMiddleColor.Text = "..."
        '
        'lblPickedMiddleColor
        '
        Me.lblPickedMiddleColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPickedMiddleColor.Location = New System.Drawing.Point(128, 46)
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
        Me.cmdChangeHighColor.Location = New System.Drawing.Point(213, 16)
        Me.cmdChangeHighColor.Name = "cmdChangeHighColor"
        Me.cmdChangeHighColor.Size = New System.Drawing.Size(24, 24)
        Me.cmdChangeHighColor.TabIndex = 111
        Me.cmdChangeHighColor.Text = "..."
        '
        'cmdChangeLowColor
        '
        Me.cmdChangeLowColor.Location = New System.Drawing.Point(213, 74)
        Me.cmdChangeLowColor.Name = "cmdChangeLowColor"
        Me.cmdChangeLowColor.Size = New System.Drawing.Size(24, 24)
        Me.cmdChangeLowColor.TabIndex = 108
        Me.cmdChangeLowColor.Text = "..."
        '
        'lblPickedLowColor
        '
        Me.lblPickedLowColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPickedLowColor.Location = New System.Drawing.Point(128, 74)
        Me.lblPickedLowColor.Name = "lblPickedLowColor"
        Me.lblPickedLowColor.Size = New System.Drawing.Size(80, 24)
        Me.lblPickedLowColor.TabIndex = 107
        '
        'lblPickedHighColor
        '
        Me.lblPickedHighColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPickedHighColor.Location = New System.Drawing.Point(128, 16)
        Me.lblPickedHighColor.Name = "lblPickedHighColor"
        Me.lblPickedHighColor.Size = New System.Drawing.Size(80, 24)
        Me.lblPickedHighColor.TabIndex = 110
        '
        'lblHighColor
        '
        Me.lblHighColor.Location = New System.Drawing.Point(12, 20)
        Me.lblHighColor.Name = "lblHighColor"
        Me.lblHighColor.Size = New System.Drawing.Size(90, 16)
        Me.lblHighColor.TabIndex = 109
        Me.lblHighColor.Text = "High Color:"
        '
        'lblLowColor
        '
        Me.lblLowColor.Location = New System.Drawing.Point(12, 78)
        Me.lblLowColor.Name = "lblLowColor"
        Me.lblLowColor.Size = New System.Drawing.Size(58, 16)
        Me.lblLowColor.TabIndex = 106
        Me.lblLowColor.Text = "Low Color:"
        '
        'fraCalculation
        '
        Me.fraCalculation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCalculation.Controls.Add(Me.panMethod)
        Me.fraCalculation.Controls.Add(Me.txtMaximum)
        Me.fraCalculation.Controls.Add(Me.lblAnd)
        Me.fraCalculation.Controls.Add(Me.lblBars)
        Me.fraCalculation.Controls.Add(Me.txtAutomaticBars)
        Me.fraCalculation.Controls.Add(Me.txtMinimum)
        Me.fraCalculation.Controls.Add(Me.lblPeriod)
        Me.fraCalculation.Controls.Add(Me.optRange)
        Me.fraCalculation.Controls.Add(Me.cmbPeriod)
        Me.fraCalculation.Controls.Add(Me.cmbSegmentPeriod)
        Me.fraCalculation.Controls.Add(Me.optAutomaticRescaling)
        Me.fraCalculation.Controls.Add(Me.lblRescale)
        Me.fraCalculation.Controls.Add(Me.chkUseSymbol)
        Me.fraCalculation.Controls.Add(Me.txtSymbol)
        Me.fraCalculation.Controls.Add(Me.lblMethod)
        Me.fraCalculation.Controls.Add(Me.lblPeriodsPerSegment)
        Me.fraCalculation.Controls.Add(Me.txtPeriodsPerSegment)
        Me.fraCalculation.Controls.Add(Me.Label4)
        Me.fraCalculation.Controls.Add(Me.txtFormula)
        Me.fraCalculation.Controls.Add(Me.lblFormula)
        Me.fraCalculation.Controls.Add(Me.cmdFormula)
        Me.fraCalculation.Location = New System.Drawing.Point(0, -1)
        Me.fraCalculation.Name = "fraCalculation"
        Me.fraCalculation.Size = New System.Drawing.Size(452, 163)
        Me.fraCalculation.TabIndex = 42
        Me.fraCalculation.TabStop = False
        Me.fraCalculation.Text = "Calculation Settings"
        '
        'panMethod
        '
        Me.panMethod.Controls.Add(Me.optRecent)
        Me.panMethod.Controls.Add(Me.optChange)
        Me.panMethod.Controls.Add(Me.optAverage)
        Me.panMethod.Controls.Add(Me.optMedian)
        Me.panMethod.Location = New System.Drawing.Point(57, 110)
        Me.panMethod.Name = "panMethod"
        Me.panMethod.Size = New System.Drawing.Size(386, 20)
        Me.panMethod.TabIndex = 139
        '
        'optRecent
        '
        Me.optRecent.AutoSize = True
        Me.optRecent.Checked = True
        Me.optRecent.Location = New System.Drawing.Point(3, 4)
        Me.optRecent.Name = "optRecent"
        Me.optRecent.Size = New System.Drawing.Size(90, 17)
        Me.optRecent.TabIndex = 127
        Me.optRecent.TabStop = True
        Me.optRecent.Text = "Recent Value"
        Me.optRecent.UseVisualStyleBackColor = True
        '
        'optChange
        '
        Me.optChange.AutoSize = True
        Me.optChange.Location = New System.Drawing.Point(103, 4)
        Me.optChange.Name = "optChange"
        Me.optChange.Size = New System.Drawing.Size(62, 17)
        Me.optChange.TabIndex = 128
        Me.optChange.Text = "Change"
        Me.optChange.UseVisualStyleBackColor = True
        '
        'optAverage
        '
        Me.optAverage.AutoSize = True
        Me.optAverage.Location = New System.Drawing.Point(191, 4)
        Me.optAverage.Name = "optAverage"
        Me.optAverage.Size = New System.Drawing.Size(95, 17)
        Me.optAverage.TabIndex = 130
        Me.optAverage.Text = "Average Value"
        Me.optAverage.UseVisualStyleBackColor = True
        '
        'optMedian
        '
        Me.optMedian.AutoSize = True
        Me.optMedian.Location = New System.Drawing.Point(294, 4)
        Me.optMedian.Name = "optMedian"
        Me.optMedian.Size = New System.Drawing.Size(90, 17)
        Me.optMedian.TabIndex = 131
        Me.optMedian.Text = "Median Value"
        Me.optMedian.UseVisualStyleBackColor = True
        '
        'txtMaximum
        '
        Me.txtMaximum.Location = New System.Drawing.Point(390, 139)
        Me.txtMaximum.Name = "txtMaximum"
        Me.txtMaximum.Size = New System.Drawing.Size(50, 20)
        Me.txtMaximum.TabIndex = 131
        Me.txtMaximum.Tag = ""
        Me.txtMaximum.Text = "100"
        '
        'lblAnd
        '
        Me.lblAnd.Location = New System.Drawing.Point(366, 142)
        Me.lblAnd.Name = "lblAnd"
        Me.lblAnd.Size = New System.Drawing.Size(28, 16)
        Me.lblAnd.TabIndex = 132
        Me.lblAnd.Text = "and"
        '
        'lblBars
        '
        Me.lblBars.AutoSize = True
        Me.lblBars.Location = New System.Drawing.Point(220, 141)
        Me.lblBars.Name = "lblBars"
        Me.lblBars.Size = New System.Drawing.Size(27, 13)
        Me.lblBars.TabIndex = 138
        Me.lblBars.Text = "bars"
        '
        'txtAutomaticBars
        '
        Me.txtAutomaticBars.Location = New System.Drawing.Point(169, 140)
        Me.txtAutomaticBars.Name = "txtAutomaticBars"
        Me.txtAutomaticBars.Size = New System.Drawing.Size(50, 20)
        Me.txtAutomaticBars.TabIndex = 137
        Me.txtAutomaticBars.Tag = ""
        Me.txtAutomaticBars.Text = "1000"
        '
        'txtMinimum
        '
        Me.txtMinimum.Location = New System.Drawing.Point(315, 140)
        Me.txtMinimum.Name = "txtMinimum"
        Me.txtMinimum.Size = New System.Drawing.Size(50, 20)
        Me.txtMinimum.TabIndex = 130
        Me.txtMinimum.Tag = ""
        Me.txtMinimum.Text = "0"
        '
        'lblPeriod
        '
        Me.lblPeriod.Location = New System.Drawing.Point(9, 55)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(88, 16)
        Me.lblPeriod.TabIndex = 136
        Me.lblPeriod.Text = "Indicator Period:"
        '
        'optRange
        '
        Me.optRange.AutoSize = True
        Me.optRange.Location = New System.Drawing.Point(248, 141)
        Me.optRange.Name = "optRange"
        Me.optRange.Size = New System.Drawing.Size(70, 17)
        Me.optRange.TabIndex = 128
        Me.optRange.Text = "Between:"
        Me.optRange.UseVisualStyleBackColor = True
        '
        'cmbPeriod
        '
        Me.cmbPeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriod.Location = New System.Drawing.Point(107, 53)
        Me.cmbPeriod.Name = "cmbPeriod"
        Me.cmbPeriod.Size = New System.Drawing.Size(153, 21)
        Me.cmbPeriod.TabIndex = 135
        '
        'cmbSegmentPeriod
        '
        Me.cmbSegmentPeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSegmentPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSegmentPeriod.Location = New System.Drawing.Point(107, 81)
        Me.cmbSegmentPeriod.Name = "cmbSegmentPeriod"
        Me.cmbSegmentPeriod.Size = New System.Drawing.Size(153, 21)
        Me.cmbSegmentPeriod.TabIndex = 134
        '
        'optAutomaticRescaling
        '
        Me.optAutomaticRescaling.AutoSize = True
        Me.optAutomaticRescaling.Checked = True
        Me.optAutomaticRescaling.Location = New System.Drawing.Point(60, 140)
        Me.optAutomaticRescaling.Name = "optAutomaticRescaling"
        Me.optAutomaticRescaling.Size = New System.Drawing.Size(111, 17)
        Me.optAutomaticRescaling.TabIndex = 127
        Me.optAutomaticRescaling.TabStop = True
        Me.optAutomaticRescaling.Text = "Automatically over"
        Me.optAutomaticRescaling.UseVisualStyleBackColor = True
        '
        'lblRescale
        '
        Me.lblRescale.Location = New System.Drawing.Point(10, 141)
        Me.lblRescale.Name = "lblRescale"
        Me.lblRescale.Size = New System.Drawing.Size(50, 16)
        Me.lblRescale.TabIndex = 129
        Me.lblRescale.Text = "Rescale:"
        '
        'chkUseSymbol
        '
        Me.chkUseSymbol.AutoSize = True
        Me.chkUseSymbol.Location = New System.Drawing.Point(276, 55)
        Me.chkUseSymbol.Name = "chkUseSymbol"
        Me.chkUseSymbol.Size = New System.Drawing.Size(82, 17)
        Me.chkUseSymbol.TabIndex = 133
        Me.chkUseSymbol.Text = "Use Symbol"
        Me.chkUseSymbol.UseVisualStyleBackColor = True
        '
        'txtSymbol
        '
        Me.txtSymbol.Location = New System.Drawing.Point(389, 52)
        Me.txtSymbol.Name = "txtSymbol"
        Me.txtSymbol.Size = New System.Drawing.Size(50, 20)
        Me.txtSymbol.TabIndex = 132
        '
        'lblMethod
        '
        Me.lblMethod.Location = New System.Drawing.Point(9, 116)
        Me.lblMethod.Name = "lblMethod"
        Me.lblMethod.Size = New System.Drawing.Size(50, 16)
        Me.lblMethod.TabIndex = 129
        Me.lblMethod.Text = "Method:"
        '
        'lblPeriodsPerSegment
        '
        Me.lblPeriodsPerSegment.AutoSize = True
        Me.lblPeriodsPerSegment.Location = New System.Drawing.Point(273, 83)
        Me.lblPeriodsPerSegment.Name = "lblPeriodsPerSegment"
        Me.lblPeriodsPerSegment.Size = New System.Drawing.Size(108, 13)
        Me.lblPeriodsPerSegment.TabIndex = 125
        Me.lblPeriodsPerSegment.Text = "Periods per Segment:"
        '
        'txtPeriodsPerSegment
        '
        Me.txtPeriodsPerSegment.Location = New System.Drawing.Point(389, 81)
        Me.txtPeriodsPerSegment.Name = "txtPeriodsPerSegment"
        Me.txtPeriodsPerSegment.Size = New System.Drawing.Size(50, 20)
        Me.txtPeriodsPerSegment.TabIndex = 126
        Me.txtPeriodsPerSegment.Tag = ""
        Me.txtPeriodsPerSegment.Text = "4"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Segment Period:"
        '
        'txtFormula
        '
        Me.txtFormula.Location = New System.Drawing.Point(107, 20)
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.Size = New System.Drawing.Size(251, 20)
        Me.txtFormula.TabIndex = 118
        Me.txtFormula.Text = "RSI(14)"
        '
        'lblFormula
        '
        Me.lblFormula.Location = New System.Drawing.Point(12, 22)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(62, 16)
        Me.lblFormula.TabIndex = 115
        Me.lblFormula.Text = "Indicator:"
        '
        'cmdFormula
        '
        Me.cmdFormula.Location = New System.Drawing.Point(370, 16)
        Me.cmdFormula.Name = "cmdFormula"
        Me.cmdFormula.Size = New System.Drawing.Size(69, 24)
        Me.cmdFormula.TabIndex = 108
        Me.cmdFormula.Text = "Formula"
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.Location = New System.Drawing.Point(307, 338)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(69, 26)
        Me.cmdSaveAs.TabIndex = 43
        Me.cmdSaveAs.Text = "Save As..."
        Me.cmdSaveAs.UseVisualStyleBackColor = True
        '
        'frmDynamicTrendProperties
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(456, 370)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.fraCalculation)
        Me.Controls.Add(Me.fraTradeScopeDisplay)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(100, 100)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(462, 395)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(462, 395)
        Me.Name = "frmDynamicTrendProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Edit ProfitView"
        Me.fraTradeScopeDisplay.ResumeLayout(False)
        Me.fraTradeScopeDisplay.PerformLayout()
        Me.fraCalculation.ResumeLayout(False)
        Me.fraCalculation.PerformLayout()
        Me.panMethod.ResumeLayout(False)
        Me.panMethod.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents fraTradeScopeDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents chkDisplayNumericValues As System.Windows.Forms.CheckBox
    Friend WithEvents lblSegmentsToDisplay As System.Windows.Forms.Label
    Friend WithEvents txtSegmentsToDisplay As System.Windows.Forms.TextBox
    Friend WithEvents cmdChangeMiddleColor As System.Windows.Forms.Button
    Friend WithEvents lblPickedMiddleColor As System.Windows.Forms.Label
    Friend WithEvents lblMiddleColor As System.Windows.Forms.Label
    Friend WithEvents cmdChangeHighColor As System.Windows.Forms.Button
    Friend WithEvents cmdChangeLowColor As System.Windows.Forms.Button
    Friend WithEvents lblPickedLowColor As System.Windows.Forms.Label
    Friend WithEvents lblPickedHighColor As System.Windows.Forms.Label
    Friend WithEvents lblHighColor As System.Windows.Forms.Label
    Friend WithEvents lblLowColor As System.Windows.Forms.Label
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents lblSegmentsToSortOn As System.Windows.Forms.Label
    Friend WithEvents txtSegmentsToSortOn As System.Windows.Forms.TextBox
    Friend WithEvents fraCalculation As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaximum As System.Windows.Forms.TextBox
    Friend WithEvents lblAnd As System.Windows.Forms.Label
    Friend WithEvents lblBars As System.Windows.Forms.Label
    Friend WithEvents txtAutomaticBars As System.Windows.Forms.TextBox
    Friend WithEvents txtMinimum As System.Windows.Forms.TextBox
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents optRange As System.Windows.Forms.RadioButton
    Friend WithEvents cmbPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSegmentPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents optAutomaticRescaling As System.Windows.Forms.RadioButton
    Friend WithEvents lblRescale As System.Windows.Forms.Label
    Friend WithEvents chkUseSymbol As System.Windows.Forms.CheckBox
    Friend WithEvents txtSymbol As System.Windows.Forms.TextBox
    Friend WithEvents optMedian As System.Windows.Forms.RadioButton
    Friend WithEvents optAverage As System.Windows.Forms.RadioButton
    Friend WithEvents lblMethod As System.Windows.Forms.Label
    Friend WithEvents optRecent As System.Windows.Forms.RadioButton
    Friend WithEvents optChange As System.Windows.Forms.RadioButton
    Friend WithEvents lblPeriodsPerSegment As System.Windows.Forms.Label
    Friend WithEvents txtPeriodsPerSegment As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents lblFormula As System.Windows.Forms.Label
    Friend WithEvents cmdFormula As System.Windows.Forms.Button
    Friend WithEvents panMethod As System.Windows.Forms.Panel
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
End Class
