' Builds the portfolio simulation form's display and lookup logic: it fills the owner-drawn
' parameter list from the current equity parameters, checks optimization ranges before a run, and
' maps the selected tab to a simulation method index. The per-method arrays of charts, statistics,
' picture boxes and enable checkboxes share one index, where the summary tab is tab 0 and tab k
' shows method k-1. Query helpers such as DisplayOpenTrades read result tables from the equity
' dataset and exit early until an analysis has filled it.
Imports DrasaDex.CConversion
Imports OTUtility2016
Imports DrasaDex
Imports DrasaDex.CPlottableBase
Imports DrasaDex.modLocalize
Imports DrasaDex.IOTListBoxOwnerDrawn
Imports OTUtility2016.ICollectionString
Imports OTUtility2016.modDBUtils
Imports OTUtility2016.COptimzation
Imports OTReportingEngine2016

Partial Friend Class frmPortfolioSimulation
    Inherits DrasaDex.frmBase
    Implements DrasaDex.INSChartMenuEvents

    Friend WithEvents cmdViewTrades As System.Windows.Forms.Button
    Friend WithEvents cmdViewStatistics As System.Windows.Forms.Button
    Friend WithEvents cmdRunAnalysis As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblStatistics As System.Windows.Forms.Label
    Friend WithEvents lblParameterTitle As System.Windows.Forms.Label
    Friend WithEvents lblStatisticsTitle As System.Windows.Forms.Label
    Friend WithEvents cmdEditSettings As System.Windows.Forms.Button
    Friend WithEvents lblParameters As System.Windows.Forms.Label
    Friend WithEvents tabsMain As System.Windows.Forms.TabControl
    Friend WithEvents tabSummary As System.Windows.Forms.TabPage
    Friend WithEvents tdbSummary As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cmdUploadtoEliteAccount As System.Windows.Forms.Button
    Friend WithEvents ctlParameters As OTUtility2016.ctlListBoxOwnerDrawn

    ''' <summary>
    ''' Per-method arrays sharing one index; RepaintAllCharts walks them from 0 through
    ''' SimulationMethods.Count inclusive, so each holds one entry beyond the individual methods.
    ''' </summary>
    Private maoChart() As IOTGraph
    Private maoStats() As CEquityStatistics
    Private mapicPictureBox() As PictureBox
    Private machkEnabled() As CheckBox

    Private moEquity As CEquity
    Private moParameters As CEquityParameters

    ''' <summary>
    ''' Optimization ranges for every method, filtered by its Name column in
    ''' ValidateOptimizationParameters.
    ''' </summary>
    Private mdtSimulationParameters As DataTable

    ''' <summary>
    ''' Stays Nothing until results exist; holds one closed-trade table per method name plus a table
    ''' named with the "_OpenPositions" suffix.
    ''' </summary>
    Private mdsEquityData As DataSet

#Region "Display portfolio parameters"

    ''' <summary>
    ''' Each section writes a title-style row, switches the list back to normal style, and then adds
    ''' label/value rows, so the three calls keep this order.
    ''' </summary>
    Private Sub DisplayParametersConstraints()

        ctlParameters.Add(enuOwnerDrawn.enmStyleTitle)
        ctlParameters.Add(TL("Constraints"), "", FontStyle.Bold, Color.DarkBlue)
        ctlParameters.Add(enuOwnerDrawn.enuStyleNormal)
        ' Stored as a percent number: dividing by 100 and formatting with "%" shows it again as a
        ' percent, e.g. 12.5 becomes 0.125 and displays as "12.5%".
        If moParameters.bWorstDrawdown Then ctlParameters.Add(TL("Worst Drawdown:"), Format(moParameters.fWorstDrawdown / 100, "0.####%"))
        If moParameters.bWorstTrade Then ctlParameters.Add(TL("Worst Trade:"), Format(moParameters.fWorstTrade / 100, "0.####%"))
        If moParameters.bProfitFactor Then ctlParameters.Add(TL("Profit Factor:"), Format(moParameters.fProfitFactor, "0.#"))
        If moParameters.bReturnDrawdownRatio Then ctlParameters.Add(TL("Return:Drawdown:"), Format(moParameters.fReturnDrawdownRatio, "0.#"))

        ' A placeholder row marks an empty section when none of the four constraints is enabled.
        If Not (moParameters.bWorstDrawdown Or moParameters.bWorstTrade Or moParameters.bProfitFactor Or moParameters.bReturnDrawdownRatio) Then
            ctlParameters.Add("(none)", "")
        End If

    End Sub

    Private Sub DisplayAccountSettings()

        ' The symbol comes from the current culture, not from the account, and is prefixed to the
        ' amount, e.g. 10000 with "0.##" shows as "$10000" under a US culture.
        Dim sCurrencySymbol As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

        ctlParameters.Add(enuOwnerDrawn.enmStyleTitle)
        ctlParameters.Add(TL("Account Settings"), "", FontStyle.Bold, Color.DarkBlue)
        ctlParameters.Add(enuOwnerDrawn.enuStyleNormal)
        ctlParameters.Add(TL("Starting Balance:"), sCurrencySymbol & Format(moParameters.dblStartingBalance, "0.##"))
        ctlParameters.Add(TL("Leverage:"), moParameters.nLeverage.ToString & "x")
        If moParameters.bAdvisorFilter Then ctlParameters.Add(TL("Advisor Rating Cutoff:"), moParameters.fAdvisorFilter.ToString)

    End Sub

    Private Sub DisplayParametersTradingParameters()

        Dim sCurrencySymbol As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

        ctlParameters.Add(enuOwnerDrawn.enmStyleTitle)
        ctlParameters.Add(TL("Trading Parameters"), "", FontStyle.Bold, Color.DarkBlue)
        ctlParameters.Add(enuOwnerDrawn.enuStyleNormal)
        ' Same scaling as the constraints: a stored 5 shows as "5%".
        If moParameters.bMinPercent Then ctlParameters.Add(TL("Min Allocation %:"), Format(moParameters.fMinPercent / 100, "0.####%"))
        If moParameters.bMaxPercent Then ctlParameters.Add(TL("Max Allocation %:"), Format(moParameters.fMaxPercent / 100, "0.####%"))
        If moParameters.bMinShares Then ctlParameters.Add(TL("Min Shares:"), moParameters.nMinShares.ToString)
        If moParameters.bMaxShares Then ctlParameters.Add(TL("Max Shares:"), moParameters.nMaxShares.ToString)
        If moParameters.bMinAmount Then ctlParameters.Add(TL("Min Amount:"), sCurrencySymbol & Format(moParameters.dblMinAmount, "0.##"))
        If moParameters.bMaxAmount Then ctlParameters.Add(TL("Max Amount:"), sCurrencySymbol & Format(moParameters.dblMaxAmount, "0.##"))
        If moParameters.bTradeinIncrementsOf Then ctlParameters.Add(TL("Trade in Increments of:"), moParameters.nTradeinIncrementsOf.ToString)

        ' An allocation mode outside these two cases adds no row.
        Select Case moParameters.nAllocationMode
            Case enuAllocationMode.enuDefineBuyingPower : ctlParameters.Add(TL("Allocation Mode:"), TL("Total Allocation"))
            Case enuAllocationMode.enuDefineSingleSymbolAllocation : ctlParameters.Add(TL("Allocation Mode:"), TL("Per Trade Allocation"))
        End Select


    End Sub

    Private Sub DisplayParametersCommissions()

        Dim sCurrencySymbol As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

        ctlParameters.Add(enuOwnerDrawn.enmStyleTitle)
        ctlParameters.Add(TL("Commissions"), "", FontStyle.Bold, Color.DarkBlue)
        ctlParameters.Add(enuOwnerDrawn.enuStyleNormal)
        ' Each nested Select adds a row only for a matching method/reference pair; any other
        ' combination silently adds nothing for stocks.
        Select Case moParameters.oCommissions.CommissionTypeStocks
            Case enuCalculationMethod.enuCalculationMethodNet
                Select Case moParameters.oCommissions.CommissionReferenceStocks
                    Case enuCommissionReference.enuShareContract
                        ctlParameters.Add(TL("Stocks:"), TL("%1 per Share", sCurrencySymbol & Format(moParameters.oCommissions.CommissionStocks, "0.00##")))
                    Case enuCommissionReference.enuTrade
                        ctlParameters.Add(TL("Stocks:"), TL("%1 per Trade", sCurrencySymbol & Format(moParameters.oCommissions.CommissionStocks, "0.00##")))
                    Case Else
                End Select
            Case enuCalculationMethod.enuCalculationMethodPercent
                Select Case moParameters.oCommissions.CommissionReferenceStocks
                    Case enuCommissionReference.enuShareContract
                        ' Percent values are not divided by 100 here; the literal "%" in the
                        ' template follows the number, so 0.25 displays as "0.25% per Share".
                        ctlParameters.Add(TL("Stocks:"), TL("%1% per Share", Format(moParameters.oCommissions.CommissionStocks, "0.####")))
                    Case enuCommissionReference.enuTrade
                        ctlParameters.Add(TL("Stocks:"), TL("%1% per Trade", Format(moParameters.oCommissions.CommissionStocks, "0.####")))
                    Case Else
                End Select
            Case Else
        End Select

        If moParameters.oCommissions.IncrementalCommissionEnabled Then
            Select Case moParameters.oCommissions.IncrementalCommissionType
                Case enuCalculationMethod.enuCalculationMethodNet
                    ctlParameters.Add(TL("Stocks additional:"), TL("%1 per Share", sCurrencySymbol & Format(moParameters.oCommissions.IncrementalCommission, "0.00##")))
                Case enuCalculationMethod.enuCalculationMethodPercent
                    ctlParameters.Add(TL("Stocks additional:"), TL("%1% per Share", Format(moParameters.oCommissions.IncrementalCommission, "0.####")))
                Case Else
            End Select

            ' The limit row appears only together with the incremental commission, never alone.
            ctlParameters.Add(TL("Stocks addl limit:"), moParameters.oCommissions.IncrementalCommissionLimit.ToString)
        End If

        If moParameters.oCommissions.MinCommissionEnabled Then ctlParameters.Add(TL("Stocks Min:"), TL("%1 per Trade", sCurrencySymbol & Format(moParameters.oCommissions.MinCommission, "0.00##")))
        If moParameters.oCommissions.MaxCommissionEnabled Then
            Select Case moParameters.oCommissions.MaxCommissionType
                Case enuCalculationMethod.enuCalculationMethodNet
                    ctlParameters.Add(TL("Stocks Max:"), TL("%1 per Trade", sCurrencySymbol & Format(moParameters.oCommissions.MaxCommission, "0.00##")))
                Case enuCalculationMethod.enuCalculationMethodPercent
                    ctlParameters.Add(TL("Stocks Max:"), TL("%1% per Trade", Format(moParameters.oCommissions.MaxCommission, "0.####")))
                Case Else
            End Select
        End If


        Select Case moParameters.oCommissions.CommissionTypeFunds
            Case enuCalculationMethod.enuCalculationMethodNet
                ctlParameters.Add(TL("Funds:"), TL("%1 per Trade", sCurrencySymbol & Format(moParameters.oCommissions.CommissionFunds, "0.00##")))
            Case enuCalculationMethod.enuCalculationMethodPercent
                ctlParameters.Add(TL("Funds:"), TL("%1% per Trade", Format(moParameters.oCommissions.CommissionFunds, "0.####")))
            Case Else
        End Select

        Select Case moParameters.oCommissions.CommissionTypeFutures
            Case enuCalculationMethod.enuCalculationMethodNet
                Select Case moParameters.oCommissions.CommissionReferenceFutures
                    Case enuCommissionReference.enuShareContract
                        ctlParameters.Add(TL("Futures:"), TL("%1 per Contract", sCurrencySymbol & Format(moParameters.oCommissions.CommissionFutures, "0.00##")))
                    Case enuCommissionReference.enuTrade
                        ctlParameters.Add(TL("Futures:"), TL("%1 per Trade", sCurrencySymbol & Format(moParameters.oCommissions.CommissionFutures, "0.00##")))
                    Case Else
                End Select
            Case enuCalculationMethod.enuCalculationMethodPercent
                Select Case moParameters.oCommissions.CommissionReferenceFutures
                    Case enuCommissionReference.enuShareContract
                        ctlParameters.Add(TL("Futures:"), TL("%1% per Contract", Format(moParameters.oCommissions.CommissionFutures, "0.####")))
                    Case enuCommissionReference.enuTrade
                        ctlParameters.Add(TL("Futures:"), TL("%1% per Trade", Format(moParameters.oCommissions.CommissionFutures, "0.####")))
                    Case Else
                End Select
            Case Else
        End Select

        ' Options always get a row, whatever the settings, showing the per-trade and per-contract
        ' amounts side by side.
        ctlParameters.Add(TL("Options:"), TL("%1 per Trade  + %2 per Contract", Format(moParameters.oCommissions.CommissionOptionsPerTrade, "#0.##"), Format(moParameters.oCommissions.CommissionOptionsPerContract, "0.####")))

    End Sub
#End Region


    'Loop though all simulation methods and check if 
    'those that are todo have valid optimization parameters
    'Cancel if any are invalid
    Private Function ValidateOptimizationParameters() As Boolean

        ' Returns False at the first checked, licensed method whose range is invalid or too large,
        ' after showing a message; methods not covered by the license are skipped entirely.
        Dim nMethod As Integer
        Dim dv As DataView
        Dim nSteps As Integer
        Dim oMethod As CSimulationMethodBase

        With moEquity
            For nMethod = 0 To .SimulationMethods.Count - 1
                If machkEnabled(nMethod).Checked Then
                    oMethod = .SimulationMethods(nMethod)
                    'check if this method is part of the license
                    If goSecurity.AuthorizedSystem(oMethod.LibraryID) Then
                        'do NOT check this if we don't own the method
                        dv = New DataView(mdtSimulationParameters, "Name='" & SQLFixup(oMethod.Name) & "'", "", DataViewRowState.CurrentRows)
                        nSteps = NumIterations(dv)
                        ' Integer.MinValue is the value NumIterations returns for a bad
                        ' min/max/increment combination, so it is tested before the size limit.
                        If nSteps = Integer.MinValue Then
                            'parameters are wrong!
                            MsgBox(TL("The min,max and increment value of method '%1' are incorrect.", oMethod.Name), MsgBoxStyle.Exclamation, TL("Invalid optimization range"))
                            ' The view is disposed on each exit path, both early returns and the
                            ' normal one.
                            dv.Dispose()
                            Return False
                        Else
                            ' 500 iterations is the upper limit allowed per method; 501 or more
                            ' cancels the run.
                            If nSteps > 500 Then
                                MsgBox(TL("Method '%1' has more than 500 iterations. Reduce the number of iterations!", oMethod.Name), MsgBoxStyle.Exclamation, TL("Too many optimization iterations"))
                                dv.Dispose()
                                Return False
                            End If
                        End If
                        dv.Dispose()
                    End If
                End If
            Next
        End With

        Return True

    End Function


    'Returns the method displayed in the current tab
    Friend Function ActiveMethod() As Integer

        ' Tab k maps to method k-1, e.g. SelectedIndex 3 gives method 2. On the summary tab the
        ' result is the last tab's method: with three methods and five tabs this returns 3, which
        ' equals SimulationMethods.Count.
        If tabsMain.SelectedIndex > 0 Then
            Return tabsMain.SelectedIndex - 1
        Else
            'Only the summary is visible, the last tab is 
            'always a method with ALL trades
            Return tabsMain.TabPages.Count - 2
        End If

    End Function

    Friend Sub InvalidatePicBox()

        ' Throws if the picture box array has not been created yet, since it indexes it directly.
        mapicPictureBox(ActiveMethod()).Invalidate()

    End Sub

    Friend Function GetActiveChartTemplate() As CChartTemplate

        ' Charts exist only after they have been built, so callers must handle Nothing.
        If maoChart Is Nothing Then Return Nothing

        Return CType(maoChart(ActiveMethod), INSChart).Template

    End Function

    ''' <summary>
    ''' Lists every symbol held on dDate for the active method and shows them in a message box
    ''' titled with the date; a symbol traded several times can appear more than once.
    ''' </summary>
    Friend Sub DisplayOpenTrades(ByVal dDate As Date)

        Dim dt As DataTable
        Dim i As Integer
        Dim sText As String = ""
        Dim nMethod As Integer

        If mdsEquityData Is Nothing Then
            MsgBox(TL("Please run analysis again"), MsgBoxStyle.Exclamation, TL("No Results"))
            Exit Sub
        End If

        nMethod = ActiveMethod()
        ' The combined all-trades entry has no per-method tables, so the lookup is refused there.
        If nMethod = moEquity.SimulationMethods.Count Then
            MsgBox(TL("Switch to a specific method/tab."), MsgBoxStyle.Exclamation, TL("Select specific method"))
            Exit Sub
        End If

        'check all closed trades
        dt = mdsEquityData.Tables(maoStats(ActiveMethod).sMethodName)
        For i = 0 To dt.Rows.Count - 1
            ' Closed trades count when the date falls within entry and exit inclusive, so a trade
            ' exiting on dDate is still listed.
            If dDate >= CDate(dt.Rows(i)("EntryDate")) AndAlso _
               dDate <= CDate(dt.Rows(i)("ExitDate")) Then
                sText = sText & CStr(dt.Rows(i)("Symbol")) & vbCrLf
            End If
        Next
        dt.Dispose()

        'check all open positions
        dt = mdsEquityData.Tables(maoStats(ActiveMethod).sMethodName & "_OpenPositions")
        For i = 0 To dt.Rows.Count - 1
            ' Open positions have no exit, so only the entry date is compared.
            If dDate >= CDate(dt.Rows(i)("EntryDate")) Then
                sText = sText & CStr(dt.Rows(i)("Symbol")) & vbCrLf
            End If
        Next
        dt.Dispose()

        MsgBox(TL("Symbols in trade:") & vbCrLf & sText, MsgBoxStyle.Information, dDate.ToString)

    End Sub


    Private Sub RepaintAllCharts(ByVal sReason As String)

        Dim nMethod As Integer

        ' The bound is Count, not Count - 1, so the combined all-trades chart is repainted as
        ' well.
        For nMethod = 0 To moEquity.SimulationMethods.Count
            ' Marks the chart as needing a redraw for the given reason, then Invalidate makes the
            ' picture box repaint.
            CType(maoChart(nMethod), INSChart).SetDirty(sReason)
            mapicPictureBox(nMethod).Invalidate()
        Next

    End Sub

    'Return the method in the selected row
    Private Function GetSelectedMethod(ByVal nSelectedRow As Integer) As Integer

        Dim nMethod As Integer
        ' The grid is expected to be bound to a DataView; the row index is read in the view's
        ' current sort order.
        Dim dv As DataView = tdbSummary.DataSource

        ' An empty grid returns method 0 instead of failing on the row lookup.
        If dv.Count <= 0 Then Return 0
        ' MethodID comes from the row itself, so the result stays right even when the grid is
        ' sorted differently from the method order.
        nMethod = dv(nSelectedRow)("MethodID")
        Return nMethod

    End Function

    Protected Overrides Sub TranslateForm()
        Text = TL("Portfolio Simulation")
        tabSummary.Text = TL("Summary")

        cmdEditSettings.Text = TL("&Edit Settings")
        cmdRunAnalysis.Text = TL("&Run Analysis")
        cmdViewStatistics.Text = TL("View &Statistics")
        cmdViewTrades.Text = TL("View &Trades")

        Dim oUtil As New CUtility
        ' The upload button's caption depends on a Boolean flag in an INI file under the common
        ' application data directory, defaulting to False when missing.
        Dim sPath As String = oUtil.GetDirectoryCommonApplicationData()

        If CIni.LoadStringBooleanFromIni(sPath & "\Nirvana.INI", "OmniVest", "Connected", False) Then
            cmdUploadtoEliteAccount.Text = TL("Upload to OmniVest")
        Else
            cmdUploadtoEliteAccount.Text = TL("Upload to Elite")
        End If

        ' Both labels get placeholder text.
        lblParameters.Text = TL("invisible label")
        lblStatistics.Text = TL("invisible label")
        lblParameterTitle.Text = TL("Simulation Parameters")
        lblStatisticsTitle.Text = TL("Simulation Statistics")
        ToolTip1.SetToolTip(cmdEditSettings, TL("Edit portfolio simulaiton settings"))
        ToolTip1.SetToolTip(cmdRunAnalysis, TL("Run the Equity Simulation"))
        ToolTip1.SetToolTip(cmdViewStatistics, TL("View the statistics"))
        ToolTip1.SetToolTip(cmdViewTrades, TL("View the individual trades"))
    End Sub

End Class
