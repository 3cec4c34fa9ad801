Imports DrasaDex
Imports DrasaDex.modLocalize
Imports OTUtility2016

' The portfolio simulation's settings: where its trades come from and over which dates, the account, the trade
' sizing limits and the constraints. Initialize shows a CEquityParameters, OK keeps only valid entries and
' GetParameters writes them back.
Friend Class frmPortfolioSimulationSettings
    Inherits DrasaDex.frmBase

    Friend WithEvents tabsMain As New TabControl With {.Dock = DockStyle.Top, .Height = 300, .Name = "tabsMain"}
    ''' <summary>
    ''' With no DialogResult, a click does not close the dialog. cmdOK_Click sets OK only after
    ''' InvalidField finds nothing wrong.
    ''' </summary>
    Friend WithEvents cmdOK As New Button With {.Name = "cmdOK", .DialogResult = DialogResult.None}
    Friend WithEvents cmdCancel As New Button With {.Name = "cmdCancel", .DialogResult = DialogResult.Cancel}
    Private ReadOnly optPortfolio As New RadioButton With {.Name = "optPortfolio"}, optList As New RadioButton With {.Name = "optList"}, optSymbol As New RadioButton With {.Name = "optSymbol"}
    Private ReadOnly cmbSymbol As New ComboBox With {.Name = "cmbSymbol", .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cmbList As New ComboBox With {.Name = "cmbList", .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cmbStrategy As New ComboBox With {.Name = "cmbStrategy", .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cmbAccount As New ComboBox With {.Name = "cmbAccount", .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cmbPeriod As New ComboBox With {.Name = "cmbPeriod", .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly cmbTestPeriod As New ComboBox With {.Name = "cmbTestPeriod", .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly txtStartDate As New TextBox With {.Name = "txtStartDate"}, txtEndDate As New TextBox With {.Name = "txtEndDate"}, txtFTEndDate As New TextBox With {.Name = "txtFTEndDate"}
    Private ReadOnly txtStartingBalance As New TextBox With {.Name = "txtStartingBalance"}, txtLeverage As New TextBox With {.Name = "txtLeverage"}
    Private ReadOnly cmbAllocationMode As New ComboBox With {.Name = "cmbAllocationMode", .DropDownStyle = ComboBoxStyle.DropDownList}
    ' The optional limits: a check box and its value each, by the CEquityParameters field names (b..., and f/n/dbl...).
    Private ReadOnly masLimits() As String = {"MinPercent", "MaxPercent", "MinShares", "MaxShares", "MinAmount", "MaxAmount", "TradeinIncrementsOf", "AdvisorFilter", "WorstDrawdown", "WorstTrade", "ProfitFactor", "ReturnDrawdownRatio"}
    ''' <summary>
    ''' Keyed by the limit names in masLimits, and filled once in the constructor.
    ''' </summary>
    Private ReadOnly mcolLimitChecks As New Dictionary(Of String, CheckBox)
    Private ReadOnly mcolLimitValues As New Dictionary(Of String, TextBox)
    Private maoPeriods() As CPeriod
    Private matSymbols() As tSymbol

    Public Sub New()
        Dim oGeneral As New TabPage With {.Name = "tabGeneral"}, oAccount As New TabPage With {.Name = "tabAccount"}, oLimits As New TabPage With {.Name = "tabTrading"}, oConstraints As New TabPage With {.Name = "tabConstraints"}
        ' optPortfolio is paired with Nothing, so its row holds only the radio button, and AddRows
        ' adds a hidden label in place of the field.
        AddRows(oGeneral, optPortfolio, Nothing, optList, cmbList, optSymbol, cmbSymbol, New Label With {.Name = "lblStrategy"}, cmbStrategy, New Label With {.Name = "lblPeriod"}, cmbPeriod,
                New Label With {.Name = "lblTestPeriod"}, cmbTestPeriod, New Label With {.Name = "lblStartDate"}, txtStartDate, New Label With {.Name = "lblEndDate"}, txtEndDate, New Label With {.Name = "lblFTEndDate"}, txtFTEndDate)
        AddRows(oAccount, New Label With {.Name = "lblAccount"}, cmbAccount, New Label With {.Name = "lblStartingBalance"}, txtStartingBalance, New Label With {.Name = "lblLeverage"}, txtLeverage, New Label With {.Name = "lblAllocationMode"}, cmbAllocationMode)
        For Each sLimit As String In masLimits
            mcolLimitChecks(sLimit) = New CheckBox With {.Name = "chk" & sLimit}
            mcolLimitValues(sLimit) = New TextBox With {.Name = "txt" & sLimit}
            ' With IndexOf, WorstDrawdown, WorstTrade, ProfitFactor and ReturnDrawdownRatio
            ' (indexes 8 to 11) go to Constraints. AdvisorFilter (index 7) goes below the four
            ' account rows, and indexes 0 to 6 go to Trading.
            AddRows(If(Array.IndexOf(masLimits, sLimit) >= 8, oConstraints, If(sLimit = "AdvisorFilter", oAccount, oLimits)), mcolLimitChecks(sLimit), mcolLimitValues(sLimit))
        Next
        ' TranslateForm titles the pages by index, so this order of four pages must stay.
        tabsMain.TabPages.AddRange({oGeneral, oAccount, oLimits, oConstraints})
        cmdOK.SetBounds(230, 308, 80, 25) : cmdCancel.SetBounds(316, 308, 80, 25)
        Controls.AddRange({tabsMain, cmdOK, cmdCancel})
        ClientSize = New Size(404, 340)
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False : StartPosition = FormStartPosition.CenterParent
        AcceptButton = cmdOK : CancelButton = cmdCancel
        ' The item index is cast to and from enuSimulationPeriod, so these four items must keep
        ' the enum's order.
        cmbTestPeriod.Items.AddRange({TL("Back Test"), TL("Forward Test"), TL("Back and Forward Test"), TL("Date Range")})
        ' Index 1 stands for enuDefineBuyingPower and index 0 for single symbol allocation, in
        ' both Initialize and GetParameters.
        cmbAllocationMode.Items.AddRange({TL("Per Trade Allocation"), TL("Total Allocation")})
    End Sub

    ' Controls in rows of two (caption or check box, then its field) down the page.
    Private Shared Sub AddRows(ByVal oPage As TabPage, ByVal ParamArray aoControls() As Control)
        ' Every row adds exactly two controls, so half the count is the number of rows already on
        ' the page. On the Account page, after its four rows (8 controls), AdvisorFilter lands on
        ' row 4, at 8 + 4 * 26 = 112.
        Dim nRow As Integer = oPage.Controls.Count \ 2
        For i As Integer = 0 To aoControls.Length - 1 Step 2
            Dim nY As Integer = 8 + (nRow + i \ 2) * 26
            aoControls(i).SetBounds(8, nY, 150, 22)
            oPage.Controls.Add(aoControls(i))
            ' A missing field is replaced by an invisible label, which keeps the control count
            ' even for the next call's row count.
            If aoControls(i + 1) IsNot Nothing Then aoControls(i + 1).SetBounds(162, nY, 220, 22) : oPage.Controls.Add(aoControls(i + 1)) Else oPage.Controls.Add(New Label With {.Visible = False})
        Next
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Portfolio Simulation Settings")
        tabsMain.TabPages(0).Text = TL("General") : tabsMain.TabPages(1).Text = TL("Account") : tabsMain.TabPages(2).Text = TL("Trading") : tabsMain.TabPages(3).Text = TL("Constraints")
        optPortfolio.Text = TL("All symbols") : optList.Text = TL("Symbol list:") : optSymbol.Text = TL("Symbol:")
        For Each oControl As Control In tabsMain.TabPages.Cast(Of TabPage).SelectMany(Function(p) p.Controls.Cast(Of Control))
            ' A name is turned into a caption by dropping its three-letter prefix and putting a
            ' space before each inner capital: "lblStartDate" becomes "Start Date:" and
            ' "chkMinPercent" becomes "Min Percent:". Unnamed placeholder labels are skipped, and
            ' radio buttons are not CheckBoxes, so they keep their texts.
            If TypeOf oControl Is Label AndAlso oControl.Name.StartsWith("lbl") Then oControl.Text = TL(System.Text.RegularExpressions.Regex.Replace(oControl.Name.Substring(3), "(\B[A-Z])", " $1") & ":")
            If TypeOf oControl Is CheckBox Then oControl.Text = TL(System.Text.RegularExpressions.Regex.Replace(oControl.Name.Substring(3), "(\B[A-Z])", " $1") & ":")
        Next
        cmdOK.Text = TL("OK") : cmdCancel.Text = TL("Cancel")
    End Sub

    Private Shared Sub Fill(ByVal cmb As ComboBox, ByVal asItems As IEnumerable(Of String), ByVal sSelected As String)
        cmb.Items.Clear()
        If asItems IsNot Nothing Then cmb.Items.AddRange(asItems.Cast(Of Object).ToArray)
        ' An empty name selects nothing, and a name not in the list gives -1. Either way, the next
        ' line falls back to the first item: a saved strategy that is no longer listed shows the
        ' first strategy.
        cmb.SelectedIndex = If(String.IsNullOrEmpty(sSelected), -1, cmb.FindStringExact(sSelected))
        If cmb.SelectedIndex < 0 AndAlso cmb.Items.Count > 0 Then cmb.SelectedIndex = 0
    End Sub

    Friend Sub Initialize(ByVal oParameters As CEquityParameters, ByVal nMode As Integer, ByVal atSymbols() As tSymbol, ByVal asAccounts() As String, ByVal asStrategies() As String, ByVal asLists() As String, ByVal aoPeriods() As CPeriod)
        ' Null arrays become empty ones, so the Select and FindIndex calls below always have an
        ' array to work on.
        maoPeriods = If(aoPeriods, New CPeriod() {})
        matSymbols = If(atSymbols, New tSymbol() {})
        With oParameters
            Fill(cmbSymbol, matSymbols.Select(Function(t) t.sSymbol), .sSymbol)
            Fill(cmbList, asLists, .sList)
            Fill(cmbStrategy, asStrategies, .sStrategy)
            Fill(cmbAccount, asAccounts, .sAccount)
            ' Fill selects item 0 here, and the next line replaces that with the saved period.
            Fill(cmbPeriod, maoPeriods.Select(Function(p) p.Description), Nothing)
            cmbPeriod.SelectedIndex = Array.FindIndex(maoPeriods, Function(p) p.Periodicity = .nPeriodicity AndAlso p.Compression = .nCompression)
            ' A portfolio with no period of the profile's (a new one) starts at the profile's main data period
            If cmbPeriod.SelectedIndex < 0 Then cmbPeriod.SelectedIndex = Array.FindIndex(maoPeriods, Function(p) p.Periodicity = goGlobals.MainPeriodicity AndAlso p.Compression = goGlobals.MainCompression)
            optPortfolio.Checked = .nTradeSource = enuSymbolSource.enuPortfolio
            optList.Checked = .nTradeSource = enuSymbolSource.enuSymbolList
            optSymbol.Checked = .nTradeSource = enuSymbolSource.enuSymbol
            cmbTestPeriod.SelectedIndex = CInt(.nTestPeriod)
            ' Date.MinValue means no date and is shown as an empty box. GetParameters turns an
            ' empty box back into MinValue.
            txtStartDate.Text = If(.dBTStartDate = Date.MinValue, "", .dBTStartDate.ToShortDateString)
            txtEndDate.Text = If(.dBTEndDate = Date.MinValue, "", .dBTEndDate.ToShortDateString)
            txtFTEndDate.Text = If(.dFTEndDate = Date.MinValue, "", .dFTEndDate.ToShortDateString)
            txtStartingBalance.Text = .dblStartingBalance.ToString
            ' A stored leverage below 1 is shown as 1.
            txtLeverage.Text = Math.Max(1, .nLeverage).ToString
            cmbAllocationMode.SelectedIndex = If(.nAllocationMode = enuAllocationMode.enuDefineBuyingPower, 1, 0)
        End With
        For Each sLimit As String In masLimits
            ' The fields are read by reflection, through names made from the limit: "b" plus
            ' MinPercent reads bMinPercent.
            mcolLimitChecks(sLimit).Checked = CBool(Field("b" & sLimit).GetValue(oParameters))
            mcolLimitValues(sLimit).Text = CStr(ValueField(sLimit).GetValue(oParameters))
        Next
    End Sub

    Private Shared Function Field(ByVal sName As String) As Reflection.FieldInfo
        Return GetType(CEquityParameters).GetField(sName)
    End Function

    ' The value of limit sLimit: fMinPercent, nMinShares, dblMinAmount ...
    Private Shared Function ValueField(ByVal sLimit As String) As Reflection.FieldInfo
        ' If returns its first argument that is not Nothing, so the f field wins, then n, then
        ' dbl. MinShares has no fMinShares, so nMinShares is used.
        Return If(Field("f" & sLimit), If(Field("n" & sLimit), Field("dbl" & sLimit)))
    End Function

    ' The first entry that is not valid (a number or a date where one is wanted), with what it should be; Nothing when all are.
    Private Function InvalidField(ByRef sWhat As String) As Control
        ' The checks run in a fixed order (dates, balance, leverage, checked limits, period, list,
        ' symbol), and only the first failure is reported.
        Dim d As Date, f As Double, n As Integer
        For Each txt As TextBox In {txtStartDate, txtEndDate, txtFTEndDate}
            ' An empty date box is allowed, since it means no date.
            If txt.Text.Trim.Length > 0 AndAlso Not Date.TryParse(txt.Text, d) Then sWhat = TL("a date") : Return txt
        Next
        ' "0" fails and "1000" passes.
        If Not Double.TryParse(txtStartingBalance.Text, f) OrElse f <= 0 Then sWhat = TL("an amount above 0") : Return txtStartingBalance
        ' "1.5" fails Integer.TryParse, so only whole numbers pass.
        If Not Integer.TryParse(txtLeverage.Text, n) OrElse n < 1 Then sWhat = TL("a whole number of 1 or more") : Return txtLeverage
        For Each sLimit As String In masLimits
            ' The value of an unchecked limit is not checked. If it does not parse, GetParameters
            ' keeps the stored value.
            If mcolLimitChecks(sLimit).Checked AndAlso Not Double.TryParse(mcolLimitValues(sLimit).Text, f) Then sWhat = TL("a number") : Return mcolLimitValues(sLimit)
        Next
        If cmbPeriod.SelectedIndex < 0 Then sWhat = TL("a period") : Return cmbPeriod
        If optList.Checked AndAlso cmbList.SelectedIndex < 0 Then sWhat = TL("a symbol list") : Return cmbList
        If optSymbol.Checked AndAlso cmbSymbol.SelectedIndex < 0 Then sWhat = TL("a symbol") : Return cmbSymbol
        Return Nothing
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim sWhat As String = Nothing
        Dim oBad As Control = InvalidField(sWhat)
        If oBad IsNot Nothing Then
            ' AddRows places every field directly on its page, so Parent is its TabPage. The tab
            ' is switched first so that Focus can reach the field.
            tabsMain.SelectedTab = CType(oBad.Parent, TabPage)
            oBad.Focus()
            MsgBox(TL("Please enter %1.", sWhat), MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        DialogResult = DialogResult.OK
    End Sub

    Friend Sub GetParameters(ByRef oParameters As CEquityParameters, ByVal nMode As Integer)
        Dim d As Date, f As Double
        With oParameters
            .nTradeSource = If(optSymbol.Checked, enuSymbolSource.enuSymbol, If(optList.Checked, enuSymbolSource.enuSymbolList, enuSymbolSource.enuPortfolio))
            ' A list with nothing selected leaves the stored value unchanged.
            If cmbSymbol.SelectedIndex >= 0 Then .sSymbol = CStr(cmbSymbol.SelectedItem)
            If cmbList.SelectedIndex >= 0 Then .sList = CStr(cmbList.SelectedItem)
            If cmbStrategy.SelectedIndex >= 0 Then .sStrategy = CStr(cmbStrategy.SelectedItem)
            If cmbAccount.SelectedIndex >= 0 Then .sAccount = CStr(cmbAccount.SelectedItem)
            If cmbPeriod.SelectedIndex >= 0 Then .nPeriodicity = maoPeriods(cmbPeriod.SelectedIndex).Periodicity : .nCompression = maoPeriods(cmbPeriod.SelectedIndex).Compression
            If cmbTestPeriod.SelectedIndex >= 0 Then .nTestPeriod = CType(cmbTestPeriod.SelectedIndex, enuSimulationPeriod)
            ' An empty or unreadable date is stored as Date.MinValue, meaning no date.
            .dBTStartDate = If(Date.TryParse(txtStartDate.Text, d), d, Date.MinValue)
            .dBTEndDate = If(Date.TryParse(txtEndDate.Text, d), d, Date.MinValue)
            .dFTEndDate = If(Date.TryParse(txtFTEndDate.Text, d), d, Date.MinValue)
            If Double.TryParse(txtStartingBalance.Text, f) Then .dblStartingBalance = f
            If Double.TryParse(txtLeverage.Text, f) Then .nLeverage = CInt(f)
            ' Any index other than 1, including -1, gives single symbol allocation.
            .nAllocationMode = If(cmbAllocationMode.SelectedIndex = 1, enuAllocationMode.enuDefineBuyingPower, enuAllocationMode.enuDefineSingleSymbolAllocation)
        End With
        For Each sLimit As String In masLimits
            ' The check is always written. The value is written only when it parses, converted to
            ' the field's own type: "2.6" into an Integer field such as nMinShares becomes 3.
            Field("b" & sLimit).SetValue(oParameters, mcolLimitChecks(sLimit).Checked)
            If Double.TryParse(mcolLimitValues(sLimit).Text, f) Then ValueField(sLimit).SetValue(oParameters, Convert.ChangeType(f, ValueField(sLimit).FieldType))
        Next
    End Sub

End Class
