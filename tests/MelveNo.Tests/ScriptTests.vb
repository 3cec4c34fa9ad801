Imports System.Drawing
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' The formula language's scripts in the running program (on the program StartTests starts): a quick indicator typed
' in the chart's Add Quick Indicator dialog, and Edit > OmniLanguage, the script window.
Public Class ScriptTests

    ''' <summary>
    ''' Starts the program once, shared with StartTests, so the chart and IDE globals exist.
    ''' </summary>
    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ''' <summary>
    ''' Builds seven daily bars for ABC, dated from 1/5/2015 one day apart, with closes 10, 12, 14,
    ''' 12, 10, 12, 14, volume 1000, and highs and lows one above and one below each close. That
    ''' makes (High + Low) / 2 equal to the close on every bar.
    ''' </summary>
    Private Shared Function Bars() As COTDPBase
        Dim afC() As Single = {10, 12, 14, 12, 10, 12, 14}
        Dim oDP As New COTDPBase
        oDP.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing, Nothing)
        oDP.SetPriceArr(7, afC, afC.Select(Function(f) f + 1).ToArray(), afC.Select(Function(f) f - 1).ToArray(), afC, Enumerable.Repeat(1000.0F, 7).ToArray(), Enumerable.Range(0, 7).Select(Function(i) #1/5/2015#.AddDays(i)).ToArray(), Nothing)
        Return oDP
    End Function

    ' Chart right-click > Add Quick Indicator: "(High + Low) / 2 + Close" over the prices is saved as a script,
    ' compiled by the IDE and plotted over the prices, one value a bar.
    <Fact>
    Public Sub QuickIndicatorTypedInTheDialogIsPlottedOverThePrices()
        ' The chart control is not placed on any form; it gets a fixed size, the default template
        ' and the Bars series.
        Dim oCtl As New ctlChart With {.Size = New Size(600, 400)}
        oCtl.Chart.Template = New CChartTemplateMgr().DefaultTemplateObj
        oCtl.Chart.SetData(Bars())
        ' The dialog is filled in from a Windows Forms timer, whose ticks run on the UI thread
        ' while the menu call below is still in progress.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As frmAddQuickIndicator = Application.OpenForms.OfType(Of frmAddQuickIndicator).FirstOrDefault()
                                 ' The tick does nothing until the dialog is shown. Stopping the
                                 ' timer first keeps a later tick from filling it in and clicking
                                 ' Add a second time.
                                 If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                                 tmr.Stop()
                                 frm.Controls.Find("txtName", True)(0).Text = "MidPlusClose"
                                 ' The formula editor is found by its type name among
                                 ' grpIndicatorFormula's child controls.
                                 frm.Controls.Find("grpIndicatorFormula", True)(0).Controls.Cast(Of Control).First(Function(c) c.GetType().Name = "TextEditorControl").Text = "(High + Low) / 2 + Close"
                                 CType(frm.Controls.Find("optPlotInPricePane", True)(0), RadioButton).Checked = True
                                 CType(frm.Controls.Find("cmdAdd", True)(0), Button).PerformClick()
                             End Sub
        tmr.Start()
        ' Adding the indicator saves the script under AppPath\VBA\QuickIndicator, named after the
        ' text typed in txtName.
        Dim sFile As String = OTUtility2016.AppPath() & "\VBA\QuickIndicator\MidPlusClose.txt"
        Try
            oCtl.Chart.ChartMenuClick("", "mnuAddQuickIndicator")
            Assert.True(IO.File.Exists(sFile))
        Finally
            tmr.Dispose()
            IO.File.Delete(sFile)
        End Try
        Dim oPlot As IOTSystemPlotEx = oCtl.Chart.Plots.Single()
        Assert.Equal(enuPCDChartZone.enuChartZonePricePlot, CType(oPlot.PlotArea, enuPCDChartZone))
        Dim oItem As CSystemPlotBase.CPlotItem = CType(oPlot, CSystemPlotBase).Items.Single()
        Assert.Equal(CSystemPlotBase.enuPlotItemKind.PriceIndicator, oItem.nKind)
        ' On the first bar the high is 11 and the low is 9, so (11 + 9) / 2 + 10 = 20. Each bar
        ' gives twice its close.
        Assert.Equal({20.0F, 24, 28, 24, 20, 24, 28}, oItem.afValues)
    End Sub

    ' A quick indicator opened again for editing: a formula that does not compile is refused (its errors shown), and
    ' the indicator keeps the script it had.
    <Fact>
    Public Sub EditedQuickIndicatorThatDoesNotCompileKeepsItsScript()
        ' SaveScript writes a quick indicator that compiles. Its return value is what the file is
        ' expected to still hold at the end.
        Dim sScript As String = OTVBA2016.CIDE.SaveScript(enumVBAScriptType.enuQuickIndicator, String.Empty, "KeptOnError", "#Indicator" & vbNewLine & vbNewLine & "Dim fValue As Single" & vbNewLine & vbNewLine & "fValue = Close * 2" & vbNewLine & "Plot(""Value"", fValue)" & vbNewLine & vbNewLine & "Return fValue", True)
        ' bSaved starts True, so a False afterwards can only come from EditIndicator.
        Dim sFile As String = OTUtility2016.AppPath() & "\VBA\QuickIndicator\KeptOnError.txt", bSaved As Boolean = True
        Dim colAnswers As New Dictionary(Of String, Action(Of Form))
        colAnswers("Edit Quick Indicator") = Sub(f)
                                                 f.Controls.Find("grpIndicatorFormula", True)(0).Controls.Cast(Of Control).First(Function(c) c.GetType().Name = "TextEditorControl").Text = "Close *"
                                                 ' The Add click is queued with BeginInvoke so that
                                                 ' this answer returns before the click, and the
                                                 ' compile that follows it, runs.
                                                 f.BeginInvoke(New MethodInvoker(AddressOf CType(f.Controls.Find("cmdAdd", True)(0), Button).PerformClick))
                                             End Sub
        ' After OK on the errors, the edit dialog's entry is replaced with Cancel. When that
        ' dialog is answered again it is cancelled, rather than given the broken formula once
        ' more.
        colAnswers("Compile errors") = Sub(f)
                                           f.DialogResult = DialogResult.OK
                                           colAnswers("Edit Quick Indicator") = Sub(g) g.DialogResult = DialogResult.Cancel
                                       End Sub
        Try
            EditMenuTests.Answering(colAnswers, Sub() bSaved = New frmAddQuickIndicator().EditIndicator("KeptOnError"))
            Assert.False(bSaved)
            Assert.Equal(sScript, IO.File.ReadAllText(sFile))
        Finally
            IO.File.Delete(sFile)
        End Try
    End Sub

    ' Edit > OmniLanguage opens the script window; without the PRO edition its scripts cannot be saved or compiled.
    <Fact>
    Public Sub EditOmniLanguageOpensTheScriptWindowReadOnlyWithoutPro()
        ' The menu item is read by reflection from the running main window, whether or not it is
        ' public.
        Dim oItem As ToolStripMenuItem = CType(GetType(mdiMain).GetProperty("mnuEditOmniLanguage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(StartTests.moMain), ToolStripMenuItem)
        Assert.False(oItem.Enabled)
        ' It starts disabled, so it is enabled here only to open the window and check its Compile
        ' button.
        oItem.Enabled = True
        oItem.PerformClick()
        Dim frm As OTVBA2016.frmIDE = Application.OpenForms.OfType(Of OTVBA2016.frmIDE).Single()
        Assert.True(frm.Visible)
        ' Single fails the test if the FlowLayoutPanel or the Compile control is missing or found
        ' more than once.
        Assert.False(frm.Controls.OfType(Of FlowLayoutPanel).Single().Controls.Cast(Of Control).Single(Function(c) c.Text = "Compile").Enabled)
        ' Closing the window keeps later tests' searches of Application.OpenForms from finding it.
        frm.Close()
    End Sub

End Class
