Option Explicit On

Imports System.Drawing
Imports DrasaDex

' The options of a chart template (CTesting's chart-option tests open it over a template): general settings, the
' colours of a scheme, the statistics' pattern power, the template's indicators and systems (each on or off),
' TradeScope and scale. Init loads the controls from the template; closing the form writes them back and saves it.
Public Class frmChartOptions
    Inherits frmBase

    ''' <summary>
    ''' The tab control fills the form, and the constructor adds the seven pages to it. Each page
    ''' holds only the controls listed after it.
    ''' </summary>
    Friend ReadOnly tabsMain As New TabControl With {.Name = "tabsMain", .Dock = DockStyle.Fill}
    Private ReadOnly tabGeneral As New TabPage With {.Name = "tabGeneral"}
    Private ReadOnly tabColors As New TabPage With {.Name = "tabColors"}
    Private ReadOnly tabStatistics As New TabPage With {.Name = "tabStatistics"}
    Private ReadOnly tabIndicators As New TabPage With {.Name = "tabIndicators"}
    Private ReadOnly tabSystems As New TabPage With {.Name = "tabSystems"}
    Private ReadOnly tabTradeScope As New TabPage With {.Name = "tabTradeScope"}
    Private ReadOnly tabScale As New TabPage With {.Name = "tabScale"}
    Private ReadOnly chkShowStops As New CheckBox With {.Name = "chkShowStops", .Left = 12, .Top = 12, .Width = 300}
    Private ReadOnly chkPlotVotedSignals As New CheckBox With {.Name = "chkPlotVotedSignals", .Left = 12, .Top = 40, .Width = 300}
    ''' <summary>
    ''' The three colour labels below act as swatches: their BackColor is the colour being edited,
    ''' set from the template or scheme, and a click on one opens a ColorDialog.
    ''' </summary>
    Private ReadOnly lblColorScheme As New Label With {.Name = "lblColorScheme", .Left = 12, .Top = 15, .Width = 100}
    Friend ReadOnly cmbColorScheme As New ComboBox With {.Name = "cmbColorScheme", .Left = 120, .Top = 12, .Width = 180, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly lblBackground As New Label With {.Name = "lblBackground", .Left = 12, .Top = 47, .Width = 100}
    Private ReadOnly lblColorBackground As New Label With {.Name = "lblColorBackground", .Left = 120, .Top = 44, .Width = 40, .BorderStyle = BorderStyle.FixedSingle}
    Private ReadOnly lblGrid As New Label With {.Name = "lblGrid", .Left = 12, .Top = 75, .Width = 100}
    Private ReadOnly lblColorGrid As New Label With {.Name = "lblColorGrid", .Left = 120, .Top = 72, .Width = 40, .BorderStyle = BorderStyle.FixedSingle}
    Private ReadOnly lblDivider As New Label With {.Name = "lblDivider", .Left = 12, .Top = 103, .Width = 100}
    Private ReadOnly lblColorDivider As New Label With {.Name = "lblColorDivider", .Left = 120, .Top = 100, .Width = 40, .BorderStyle = BorderStyle.FixedSingle}
    Private ReadOnly lblPatternPower As New Label With {.Name = "lblPatternPower", .Left = 12, .Top = 15, .Width = 100}
    Private ReadOnly cmbPatternPower As New ComboBox With {.Name = "cmbPatternPower", .Left = 120, .Top = 12, .Width = 180, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' Both grids are bound to DataTables that PlotsTable builds, and edits made in them are read
    ''' back from those tables.
    ''' </summary>
    Friend ReadOnly tdbIndicators As New C1.Win.C1TrueDBGrid.C1TrueDBGrid With {.Name = "tdbIndicators", .Dock = DockStyle.Fill}
    Friend ReadOnly tdbSystems As New C1.Win.C1TrueDBGrid.C1TrueDBGrid With {.Name = "tdbSystems", .Dock = DockStyle.Fill}
    Private ReadOnly chkSymbolTradeScope As New CheckBox With {.Name = "chkSymbolTradeScope", .Left = 12, .Top = 12, .Width = 300}
    Private ReadOnly chkTradeScopePlotHistorical As New CheckBox With {.Name = "chkTradeScopePlotHistorical", .Left = 12, .Top = 40, .Width = 300}
    Private ReadOnly chkAdjustVerticalScale As New CheckBox With {.Name = "chkAdjustVerticalScale", .Left = 12, .Top = 12, .Width = 300}

    Private moTemplateMgr As CChartTemplateMgr
    Private moTemplate As CChartTemplate
    Private mnMode As enuMode
    ''' <summary>
    ''' While set, cmbColorScheme_SelectedIndexChanged does nothing, so code can move the scheme
    ''' combo without the swatches being repainted from a scheme.
    ''' </summary>
    Private mbLoading As Boolean

    Public Sub New()
        tabGeneral.Controls.AddRange(New Control() {chkShowStops, chkPlotVotedSignals})
        tabColors.Controls.AddRange(New Control() {lblColorScheme, cmbColorScheme, lblBackground, lblColorBackground, lblGrid, lblColorGrid, lblDivider, lblColorDivider})
        tabStatistics.Controls.AddRange(New Control() {lblPatternPower, cmbPatternPower})
        tabIndicators.Controls.Add(tdbIndicators)
        tabSystems.Controls.Add(tdbSystems)
        tabTradeScope.Controls.AddRange(New Control() {chkSymbolTradeScope, chkTradeScopePlotHistorical})
        tabScale.Controls.Add(chkAdjustVerticalScale)
        tabsMain.TabPages.AddRange(New TabPage() {tabGeneral, tabColors, tabStatistics, tabIndicators, tabSystems, tabTradeScope, tabScale})
        Controls.Add(tabsMain)
        Size = New Size(480, 400)
        ' Items go in enum order starting at the custom scheme, so a combo index equals the scheme
        ' minus enuChartColorSchemeCustom. Init and SelectedScheme depend on that offset, and
        ' index 0 is always Custom.
        For nScheme As enuChartColorScheme = enuChartColorScheme.enuChartColorSchemeCustom To enuChartColorScheme.enuChartColorLast
            cmbColorScheme.Items.Add(enuChartColorSchemeToString(nScheme))
        Next
        ' Items are offset by enuPatternPowerToolbarDefined in the same way. Entries other than
        ' Toolbar and Off show their enum number, as in "Power 3".
        For nPower As enuPatternPower = enuPatternPower.enuPatternPowerToolbarDefined To enuPatternPower.enuPatternPower5
            cmbPatternPower.Items.Add(TL(If(nPower = enuPatternPower.enuPatternPowerToolbarDefined, "Toolbar", If(nPower = enuPatternPower.enuPatternPowerOff, "Off", "Power " & CInt(nPower)))))
        Next
        AddHandler cmbColorScheme.SelectedIndexChanged, AddressOf cmbColorScheme_SelectedIndexChanged
        AddHandler lblColorBackground.Click, AddressOf lblColor_Click
        AddHandler lblColorGrid.Click, AddressOf lblColor_Click
        AddHandler lblColorDivider.Click, AddressOf lblColor_Click
    End Sub

    Protected Overrides Sub TranslateForm()
        ' The caption depends on mnMode, so Init calls this only after it has stored the mode.
        Text = TL(If(mnMode = enuMode.Add, "Add Chart Template", "Chart Options"))
        tabGeneral.Text = TL("General") : tabColors.Text = TL("Colors") : tabStatistics.Text = TL("Statistics")
        tabIndicators.Text = TL("Indicators") : tabSystems.Text = TL("Systems") : tabTradeScope.Text = TL("TradeScope") : tabScale.Text = TL("Scale")
        chkShowStops.Text = TL("Show stops") : chkPlotVotedSignals.Text = TL("Plot voted signals")
        lblColorScheme.Text = TL("Color scheme") : lblBackground.Text = TL("Background") : lblGrid.Text = TL("Grid") : lblDivider.Text = TL("Divider")
        lblPatternPower.Text = TL("Pattern power")
        chkSymbolTradeScope.Text = TL("TradeScope of the symbol") : chkTradeScopePlotHistorical.Text = TL("Plot historical TradeScope")
        chkAdjustVerticalScale.Text = TL("Adjust the vertical scale")
    End Sub

    ' Edits oTemplate; sFile and nCategory tell where a template of that category is kept, nMode whether it is being added.
    Public Sub Init(oTemplateMgr As CChartTemplateMgr, oTemplate As CChartTemplate, sFile As String, nCategory As CChartTemplateMgr.enuTemplateCategory, nMode As enuMode)
        moTemplateMgr = oTemplateMgr : moTemplate = oTemplate : mnMode = nMode
        ' Loading is flagged so that selecting the template's scheme does not replace its stored
        ' colours, which may be custom, with the scheme's defaults.
        mbLoading = True
        chkShowStops.Checked = moTemplate.ShowStops
        chkPlotVotedSignals.Checked = moTemplate.PlotVotedSignals
        ' A stored scheme below Custom is clamped to index 0, which is Custom.
        cmbColorScheme.SelectedIndex = Math.Max(0, moTemplate.ChartColorScheme - enuChartColorScheme.enuChartColorSchemeCustom)
        lblColorBackground.BackColor = ColorTranslator.FromOle(moTemplate.ColorBackground)
        lblColorGrid.BackColor = ColorTranslator.FromOle(moTemplate.ColorGrid)
        lblColorDivider.BackColor = ColorTranslator.FromOle(moTemplate.ColorDivider)
        ' The template's pattern power must lie between ToolbarDefined and Power5. An index
        ' outside the combo's items makes the ComboBox throw.
        cmbPatternPower.SelectedIndex = moTemplate.PatternPowerToolbar - enuPatternPower.enuPatternPowerToolbarDefined
        chkSymbolTradeScope.Checked = moTemplate.SymbolTradeScope
        chkTradeScopePlotHistorical.Checked = moTemplate.TradeScopePlotHistorical
        chkAdjustVerticalScale.Checked = moTemplate.AdjustVerticalScale
        tdbIndicators.DataSource = PlotsTable(enuPlotType.enuPlotTypeIndicator, "Indicator")
        tdbSystems.DataSource = PlotsTable(enuPlotType.enuPlotTypeSystem, "System")
        mbLoading = False
        TranslateForm()
    End Sub

    ' The template's plots of one type: name, ProgID, on or off, and their place in the template's plot list.
    Private Function PlotsTable(nType As enuPlotType, sColumn As String) As DataTable
        ' Plot holds each row's position in the template's plot list as read here. SaveTemplate
        ' and TestDuplicateIndicator look plots up by that position, so the template's plot order
        ' must not change while the table is in use.
        Dim oDT As New DataTable
        oDT.Columns.Add(sColumn, GetType(String)) : oDT.Columns.Add("ProgID", GetType(String))
        oDT.Columns.Add("Enabled", GetType(Boolean)) : oDT.Columns.Add("Plot", GetType(Integer))
        Dim oList As New CPlotTemplateCollectionCore
        moTemplate.GetPlots(oList)
        For nPlot As Integer = 0 To oList.Count - 1
            Dim oPlottable As CPlottableBase = TryCast(oList.Item(nPlot).Plottable, CPlottableBase)
            ' Plots of other types, and plottables that are not CPlottableBase, get no row.
            If oList.Item(nPlot).Type = nType AndAlso oPlottable IsNot Nothing Then oDT.Rows.Add(oPlottable.Name, oList.Item(nPlot).ProgID, oPlottable.Enabled, nPlot)
        Next
        ' The table keeps only copied values, so the collection can be disposed once it is read.
        oList.Dispose()
        Return oDT
    End Function

    Public Function enuChartColorSchemeToString(nScheme As enuChartColorScheme) As String
        Select Case nScheme
            Case enuChartColorScheme.enuChartColorSchemeCustom : Return TL("Custom")
            Case enuChartColorScheme.enuChartColorSchemeGrey : Return TL("Grey")
            Case enuChartColorScheme.enuChartColorSchemeReversed : Return TL("Reversed")
            Case enuChartColorScheme.enuChartColorSchemeClasssicOT : Return TL("Classic")
            Case enuChartColorScheme.enuChartColorSchemeBlackWhite : Return TL("Black and White")
            ' Every scheme not named above, the normal one included, shows as Normal.
            Case Else : Return TL("Normal")
        End Select
    End Function

    ' A scheme chosen shows its colours.
    Private Sub cmbColorScheme_SelectedIndexChanged(sender As Object, e As EventArgs)
        If mbLoading OrElse moTemplate Is Nothing Then Exit Sub
        ' A clone takes the scheme, so the template's own colours stay unchanged until
        ' SaveTemplate runs.
        Dim oScheme As CChartTemplate = moTemplate.Clone
        oScheme.SetColorScheme(SelectedScheme)
        lblColorBackground.BackColor = ColorTranslator.FromOle(oScheme.ColorBackground)
        lblColorGrid.BackColor = ColorTranslator.FromOle(oScheme.ColorGrid)
        lblColorDivider.BackColor = ColorTranslator.FromOle(oScheme.ColorDivider)
    End Sub

    Private Function SelectedScheme() As enuChartColorScheme
        Return CType(cmbColorScheme.SelectedIndex + enuChartColorScheme.enuChartColorSchemeCustom, enuChartColorScheme)
    End Function

    Private Sub lblColor_Click(sender As Object, e As EventArgs)
        ' The dialog opens on the swatch's current colour. Only on OK is the swatch changed and
        ' the scheme checked again.
        Using oDlg As New ColorDialog With {.Color = CType(sender, Label).BackColor}
            If oDlg.ShowDialog(Me) = DialogResult.OK Then CType(sender, Label).BackColor = oDlg.Color : UpdateColorsTab()
        End Using
    End Sub

    ' Colours that differ from the chosen scheme's make the scheme a custom one.
    Public Sub UpdateColorsTab()
        Dim oScheme As CChartTemplate = moTemplate.Clone
        oScheme.SetColorScheme(SelectedScheme)
        ' Colours are compared by ToArgb because Color equality also compares names, so a named
        ' colour and an identical ARGB value would count as different.
        If lblColorBackground.BackColor.ToArgb <> ColorTranslator.FromOle(oScheme.ColorBackground).ToArgb OrElse lblColorGrid.BackColor.ToArgb <> ColorTranslator.FromOle(oScheme.ColorGrid).ToArgb OrElse lblColorDivider.BackColor.ToArgb <> ColorTranslator.FromOle(oScheme.ColorDivider).ToArgb Then
            ' The combo moves to Custom (index 0) under the loading flag, so the handler does not
            ' overwrite the edited swatches with the custom scheme's colours.
            mbLoading = True
            cmbColorScheme.SelectedIndex = 0
            mbLoading = False
        End If
    End Sub

    ' An edit in the grid goes to its table.
    Public Sub UpdateIndicatorsTab()
        ' Commits a pending cell edit into the bound DataTable, so Enabled is current before
        ' anything reads it.
        tdbIndicators.UpdateData()
    End Sub

    Public Sub UpdateSystemsTab()
        tdbSystems.UpdateData()
    End Sub

    ' Adds a copy of the selected indicator (the first when none is selected) to the template.
    Public Sub TestDuplicateIndicator()
        Dim oDT As DataTable = CType(tdbIndicators.DataSource, DataTable)
        ' An empty table leaves the template as it is. Otherwise the grid's selected row number is
        ' used directly as a row of the table.
        If oDT.Rows.Count = 0 Then Exit Sub
        Dim nRow As Integer = If(tdbIndicators.SelectedRows.Count > 0, tdbIndicators.SelectedRows(0), 0)
        Dim oList As New CPlotTemplateCollectionCore
        moTemplate.GetPlots(oList)
        ' The row's Plot value selects the plot in a fresh copy of the template's list, in the
        ' same order PlotsTable saw.
        Dim oPlot As CPlotTemplate = oList.Item(CInt(oDT.Rows(nRow)("Plot")))
        ' The copy goes to the end of the list with the same area, type and ProgID and a cloned
        ' plottable, so the two plots do not share settings.
        oList.Add(oPlot.PlotArea, oPlot.Type, CChartTemplate.ClonePlottable(CType(oPlot.Plottable, CPlottableBase), oPlot.ProgID), oPlot.ProgID)
        moTemplate.SetPlots(oList)
        oList.Dispose()
        ' The table is rebuilt so the new plot gets a row and every Plot index matches the
        ' enlarged list.
        tdbIndicators.DataSource = PlotsTable(enuPlotType.enuPlotTypeIndicator, "Indicator")
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' Closing writes every control back into the template and saves it.
        SaveTemplate()
        MyBase.OnFormClosed(e)
    End Sub

    ' A form that was never shown closes without FormClosed: it saves when disposed.
    Protected Overrides Sub Dispose(bDisposing As Boolean)
        ' Because SaveTemplate clears moTemplate, a form that is closed and then disposed saves
        ' only once.
        If bDisposing Then SaveTemplate()
        MyBase.Dispose(bDisposing)
    End Sub

    Private Sub SaveTemplate()
        If moTemplate IsNot Nothing Then
            ' Pending grid edits are committed first; otherwise a checkbox still being edited
            ' would be lost.
            tdbIndicators.UpdateData() : tdbSystems.UpdateData()
            moTemplate.ShowStops = chkShowStops.Checked
            moTemplate.PlotVotedSignals = chkPlotVotedSignals.Checked
            ' The scheme is applied before the colours are set, so the swatch colours override the
            ' scheme's own and custom edits survive.
            moTemplate.SetColorScheme(SelectedScheme)
            moTemplate.ColorBackground = ColorTranslator.ToOle(lblColorBackground.BackColor)
            moTemplate.ColorGrid = ColorTranslator.ToOle(lblColorGrid.BackColor)
            moTemplate.ColorDivider = ColorTranslator.ToOle(lblColorDivider.BackColor)
            ' This reverses the offset used for the combo items, turning the index back into a
            ' pattern power.
            moTemplate.PatternPowerToolbar = CType(cmbPatternPower.SelectedIndex + enuPatternPower.enuPatternPowerToolbarDefined, enuPatternPower)
            moTemplate.SymbolTradeScope = chkSymbolTradeScope.Checked
            moTemplate.TradeScopePlotHistorical = chkTradeScopePlotHistorical.Checked
            moTemplate.AdjustVerticalScale = chkAdjustVerticalScale.Checked
            Dim oList As New CPlotTemplateCollectionCore
            moTemplate.GetPlots(oList)
            ' Rows of both grids point into the same freshly read plot list, so one pass sets
            ' Enabled on indicators and systems alike before the list is written back.
            For Each oDT As DataTable In New DataTable() {CType(tdbIndicators.DataSource, DataTable), CType(tdbSystems.DataSource, DataTable)}
                For Each oRow As DataRow In oDT.Rows
                    CType(oList.Item(CInt(oRow("Plot"))).Plottable, CPlottableBase).Enabled = CBool(oRow("Enabled"))
                Next
            Next
            moTemplate.SetPlots(oList)
            oList.Dispose()
            moTemplate.Save()
            ' Clearing the template makes later calls, from OnFormClosed or Dispose, skip the
            ' save.
            moTemplate = Nothing
        End If
    End Sub

End Class
