' Dialog for creating or editing one market filter: a name, symbol, timeframe offset, long/short
' limits and a script formula typed into an embedded code editor. The caller sets MarketFilterEdit
' before showing the form. When it is Nothing the form runs in create mode; otherwise Load copies
' that filter into the controls. OK and Save As both build a fresh CDSSMarketFilter from the
' controls, save its script and compile all market filters together, and only a clean compile lets
' either flow continue. A failed OK leaves mbErrors set, which makes FormClosing cancel the close,
' while Cancel clears the flag and recompiles through the manager.
Imports System.Runtime.InteropServices
Imports Editor
Imports DrasaDex
Imports OTUtility2016

Public Class frmDSSMarketFilter

    ''' <summary>
    ''' Raised by Save As with the current and the new name. A handler must register a filter under
    ''' the new name with CDSSMarketFilterManager, because btnSaveAs_Click looks it up right
    ''' afterwards and throws if it is absent.
    ''' </summary>
    Public Event MarketBalanceSaveAs(ByVal sOldName As String, ByVal sNewName As String)

    ''' <summary>
    ''' Created at runtime in AddEditorControl rather than by the designer, so it is Nothing until
    ''' Load has run.
    ''' </summary>
    Private WithEvents txtVBAFormula As TextEditorControl
    ''' <summary>
    ''' True after the last OK click failed validation or compilation. FormClosing uses it to refuse
    ''' the close, and Cancel resets it.
    ''' </summary>
    Private mbErrors As Boolean

    ''' <summary>
    ''' Nothing means create mode. Otherwise it is the filter being edited, and Save As rebinds it
    ''' to the newly saved copy.
    ''' </summary>
    Public MarketFilterEdit As CDSSMarketFilter

    ''' <summary>
    ''' If a close follows a failed OK, it is vetoed so the user can correct the input. btnOK_Click
    ''' sets the flag before the close is attempted.
    ''' </summary>
    Private Sub frmDSSSignalRank_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sFilter As String = String.Empty

        Try
            e.Cancel = mbErrors

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try

    End Sub

    Private Sub frmDSSMarketFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sFilter As String = String.Empty

        Try
            ' Order matters: the editor control must exist and the timeframe combo must be filled
            ' before FillUIFromMarketFilter writes the formula and searches the combo items.
            Call AddEditorControl()
            Call FillTimeframeCombo()

            If Not MarketFilterEdit Is Nothing Then
                Me.Text = TL("Edit " & MarketFilterEdit.Name)

                Call FillUIFromMarketFilter(MarketFilterEdit)

                ' In edit mode the name cannot be changed here. The name group is hidden, and the
                ' formula group moves up into its place and grows by its height.
                grpName.Visible = False
                btnSaveAs.Visible = True

                grpVBAFormula.Top = grpName.Top
                grpVBAFormula.Height += grpName.Height

            Else
                grpName.Visible = True
                btnSaveAs.Visible = False

                ' New filters default to the full 0 to 100 long percentage range.
                txtMinLongPerc.Text = "0"
                txtMaxLongPerc.Text = "100"
            End If


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

    Private Sub frmDSSMarketFilter_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim sFilter As String = String.Empty

        Try
            ' Focus goes to the formula in edit mode, because the name box is hidden there.
            If Not MarketFilterEdit Is Nothing Then
                txtVBAFormula.Focus()
            Else
                txtName.Focus()
            End If


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

    Private Sub frmDSSMarketFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim sFilter As String = String.Empty

        Try
            'Modify behavior of the TAB key so it switches controls
            'instead of inserting a TAB.  TabRunFromFirstPageToLastPage
            'does not seem to work on net v2.0, so we do this manually here
            If e.KeyData = Keys.Tab And Me.ActiveControl IsNot txtVBAFormula Then
                Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
            End If


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sFilter As String = String.Empty

        Try
            ' Only records the outcome; whether the dialog actually stays open is decided in
            ' FormClosing.
            mbErrors = Not ValidateUserInput()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Dim sFilter As String = String.Empty
        Dim sNewName As String
        Dim sOldName As String
        Dim sErr As String = Nothing

        Try
            ' The old name is captured before anything else so the error message can still name it
            ' after MarketFilterEdit is rebound below.
            sOldName = MarketFilterEdit.Name

            ' The current edits are saved under the existing name and must compile before a copy
            ' is made, so a broken script is never duplicated.
            Call GetMarketFilterFromUI().SaveScript()

            If Not OTVBA2016.CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileDSSMarketFilters, "", False, False, False, False, Date.Now, sErr) Then
                MsgBox("Compile error: " & vbNewLine & sErr, MsgBoxStyle.Exclamation, "Market Filter Compile Errors")
                Exit Sub
            End If

            sNewName = InputBox(TL("Enter the name for the market balance:"), "Save Market Balance As")

            ' InputBox returns an empty string when the user cancels, so cancel and a blank entry
            ' both abort quietly.
            If sNewName = "" Then Exit Sub

            If CDSSMarketFilterManager.Instance.ContainsMarketFilter(sNewName) Then
                MsgBox(TL("Market balance %1 already exists.", sNewName), MsgBoxStyle.Exclamation, TL("Existing Market Balance"))
                Exit Sub
            End If

            If Not IsValidMarketFilterName(sNewName) Then Exit Sub

            ' The subscriber performs the actual copy; this form only validates the new name and
            ' then verifies the result.
            RaiseEvent MarketBalanceSaveAs(MarketFilterEdit.Name, sNewName)

            ' TryGetMarketFilter writes the found filter into MarketFilterEdit by reference, so on
            ' success the form now points at the new copy.
            If Not CDSSMarketFilterManager.Instance.TryGetMarketFilter(sNewName, MarketFilterEdit) Then
                Throw New ApplicationException(TL("Failed to save market balance %1 as %2", sOldName, sNewName))
            Else
                ' Closing with Cancel keeps the caller from treating Save As like an OK on the
                ' original filter.
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
            End If


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim sFilter As String = String.Empty

        Try
            ' A failed OK may already have saved a script that does not compile. Recompiling all
            ' filters through the manager runs only in that case, and the flag is cleared first so
            ' FormClosing no longer blocks the close.
            If mbErrors Then
                mbErrors = False

                Call CDSSMarketFilterManager.Instance.Compile()
            End If


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try

    End Sub

    ''' <summary>
    ''' Shared so other code can check a name without a form instance. The checks run in order and
    ''' stop at the first failure, which shows its own message and returns False. A name must be
    ''' new, usable as a file name, a valid .NET identifier once spaces are removed, and not an
    ''' editor keyword.
    ''' </summary>
    Friend Shared Function IsValidMarketFilterName(ByVal sName As String) As Boolean

        If CDSSMarketFilterManager.Instance.ContainsMarketFilter(sName) Then
            MsgBox(TL("Market balance %1 already exists.", sName), MsgBoxStyle.Exclamation, TL("Existing Market Balance"))
            Return False
        End If

        If Not ValidFileName(sName, "", Nothing) Then
            MsgBox(TL("Invalid market balance name.%Market balance names cannot contain the following characters: \/:?*""<>|", vbNewLine), MsgBoxStyle.Exclamation, TL("Invalid Market Filter Name"))
            Return False
        End If

        ' Spaces are stripped first, so "My Filter" is checked as "MyFilter" and passes, while a
        ' name starting with a digit fails.
        If Not OTVBA2016.CIDE.IsValidNETName(sName.Replace(" ", "")) Then
            MsgBox(TL("Invalid market balance name."), MsgBoxStyle.Information, TL("Invalid Market Balance Name"))
            Return False
        End If

        If TextEditorControl.IsValidKeyWord(sName) Then
            MsgBox(TL("This name is a reserved keyword."), MsgBoxStyle.Information, TL("Reserved Name"))
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks the fields in screen order and stops at the first problem with a message. Then it
    ''' saves the script and compiles every market filter, returning True only when the compile
    ''' succeeds.
    ''' </summary>
    Private Function ValidateUserInput() As Boolean
        Dim fAmount As Single
        Dim oDSSMarketFilter As CDSSMarketFilter
        Dim sErr As String = Nothing

        ' Trim makes a name made only of spaces count as empty.
        If txtName.Text.Trim.Length = 0 Then
            MsgBox(TL("Please enter a market filter name"), MsgBoxStyle.Exclamation, "Market Filter Input Errors")
            Return False
        End If

        If txtSymbol.Text.Trim.Length = 0 Then
            MsgBox(TL("Please enter a symbol"), MsgBoxStyle.Exclamation, "Market Filter Input Errors")
            Return False
        End If

        ' IsNumeric accepts decimals, so "2.6" passes here and FillMarketFilterFromUI later stores
        ' CInt("2.6") = 3.
        If IsNumeric(txtMaxLongs.Text) = False Then
            MsgBox(TL("Please enter a valid number for maximumum number of longs"), MsgBoxStyle.Exclamation, "Market Filter Input Errors")
            Return False
        End If

        If IsNumeric(txtMaxShorts.Text) = False Then
            MsgBox(TL("Please enter a valid number for maximumum number of shorts"), MsgBoxStyle.Exclamation, "Market Filter Input Errors")
            Return False
        End If

        ' The range is inclusive: "0" and "100" pass, "100.5" and "-1" fail. Values are entered as
        ' whole percentages, not fractions.
        If Single.TryParse(txtMinLongPerc.Text, fAmount) = False OrElse Not (fAmount >= 0 And fAmount <= 100) Then
            MsgBox(TL("Please enter a valid number between 0 and 100 for minimum long percentage"), MsgBoxStyle.Exclamation, "Market Filter Input Errors")
            Return False
        End If

        If Single.TryParse(txtMaxLongPerc.Text, fAmount) = False OrElse Not (fAmount >= 0 And fAmount <= 100) Then
            MsgBox(TL("Please enter a valid number between 0 and 100 for maximum long percentage"), MsgBoxStyle.Exclamation, "Market Filter Input Errors")
            Return False
        End If

        'dont compile here or need to reset type after compile
        oDSSMarketFilter = GetMarketFilterFromUI()
        oDSSMarketFilter.SaveScript()

        'for now we are compiling all market filters together cause thats how they are run
        If Not OTVBA2016.CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileDSSMarketFilters, "", False, False, False, False, Date.Now, sErr) Then
            MsgBox("Compile error: " & vbNewLine & sErr, MsgBoxStyle.Exclamation, "Market Filter Compile Errors")
            Return False
        End If

        Return True
    End Function

    Private Sub AddEditorControl()
        ' The control is added to the panel before it is sized to the panel, and all-side
        ' anchoring in InitializeEditorControl then keeps it filling the panel on resize.
        txtVBAFormula = New TextEditorControl(True, AppPath, msLanguageDll, True, True)
        Me.pnlVBAFormula.Controls.Add(txtVBAFormula)
        Call InitializeEditorControl(txtVBAFormula, pnlVBAFormula.Size)
    End Sub

    Private Sub FillTimeframeCombo()
        Call cmbTimeframe.Items.Clear()
        ' The items run from +5 down to -5, 11 in all, with the ListItem data holding the numeric
        ' offset. That puts "Current" (0) at index 5, the default.
        Call cmbTimeframe.Items.Add(New ListItem(5, "Current+5"))
        Call cmbTimeframe.Items.Add(New ListItem(4, "Current+4"))
        Call cmbTimeframe.Items.Add(New ListItem(3, "Current+3"))
        Call cmbTimeframe.Items.Add(New ListItem(2, "Current+2"))
        Call cmbTimeframe.Items.Add(New ListItem(1, "Current+1"))
        Call cmbTimeframe.Items.Add(New ListItem(0, "Current"))
        Call cmbTimeframe.Items.Add(New ListItem(-1, "Current-1"))
        Call cmbTimeframe.Items.Add(New ListItem(-2, "Current-2"))
        Call cmbTimeframe.Items.Add(New ListItem(-3, "Current-3"))
        Call cmbTimeframe.Items.Add(New ListItem(-4, "Current-4"))
        Call cmbTimeframe.Items.Add(New ListItem(-5, "Current-5"))

        cmbTimeframe.SelectedIndex = 5
    End Sub

    ''' <summary>
    ''' Selects the item whose data equals nTimframe, falling back to index 5 ("Current") when none
    ''' matches. For example, -2 selects index 7, while 7 matches nothing and ends on "Current".
    ''' </summary>
    Private Sub SelectTimframeItem(ByVal cmbTimframe As ComboBox, ByVal nTimframe As Integer)
        Dim i As Integer
        ' Reset first so a previous selection cannot survive a failed search and suppress the
        ' fallback.
        cmbTimframe.SelectedIndex = -1

        For i = 0 To cmbTimframe.Items.Count - 1
            If CInt(CType(cmbTimframe.Items(i), ListItem).oData) = nTimframe Then
                cmbTimframe.SelectedIndex = i
                Exit For
            End If
        Next

        If cmbTimframe.SelectedIndex = -1 Then
            cmbTimframe.SelectedIndex = 5
        End If

    End Sub

    Public Sub InitializeEditorControl(ByRef txtIDEControl As TextEditorControl, ByVal size As System.Drawing.Size)
        Dim sFilter As String = String.Empty

        Try
            With txtIDEControl
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                .AllowDrop = True
                .IsIconBarVisible = False
                txtIDEControl.Size = size
                txtIDEControl.BorderStyle = BorderStyle.Fixed3D
                .TabStop = False
                .ShowHRuler = False
                .ShowVRuler = False
                .Intellisense()
                .ShowLineNumbers = False
                .AutoScrollMargin = New System.Drawing.Size(0, 0)
                ' The margin is half the control's size. For example, a 400 by 200 editor gets a
                ' margin of 200 by 100, using integer division.
                Call .SetAutoScrollMargin(.Width \ 2, .Height \ 2)
            End With

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the position and size of a label used as a layout guide onto the editor.
    ''' </summary>
    Private Sub ResizeEditorControl(ByRef txtIDEControl As TextEditorControl, ByRef lblSizeGuide As Label)
        txtIDEControl.Location = lblSizeGuide.Location
        txtIDEControl.Size = lblSizeGuide.Size
    End Sub

    Public Function GetMarketFilterFromUI() As CDSSMarketFilter
        Dim sFilter As String = String.Empty

        Try
            ' The filter is named from txtName, which in edit mode still holds the original name.
            ' If a filtered exception is caught, the function returns Nothing instead.
            Dim oMarketFilter As New CDSSMarketFilter(txtName.Text)
            FillMarketFilterFromUI(oMarketFilter)

            Return oMarketFilter
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, False)
        End Try

        Return Nothing
    End Function

    Public Sub FillMarketFilterFromUI(ByVal oMarketFilter As CDSSMarketFilter)
        Dim sFilter As String = String.Empty

        Try
            ' Reset clears the filter first, so any field not written below does not keep an
            ' earlier value.
            oMarketFilter.Reset()

            oMarketFilter.Symbol = txtSymbol.Text

            oMarketFilter.Formula = txtVBAFormula.Text
            ' Reads the offset stored in the selected ListItem. Load always leaves an item
            ' selected, through the default index or SelectTimframeItem's fallback.
            oMarketFilter.Timeframe = CInt(CType(cmbTimeframe.SelectedItem, ListItem).oData)

            ' CInt and CSng throw on non-numeric text. On the OK path, ValidateUserInput has
            ' checked these fields before this runs.
            oMarketFilter.MaxLongs = CInt(txtMaxLongs.Text)
            oMarketFilter.MaxShorts = CInt(txtMaxShorts.Text)
            ' Percent text is stored as a fraction: "75" becomes 0.75. FillUIFromMarketFilter
            ' reverses this, so 0.75 shows as "75".
            oMarketFilter.MaxLongsPerc = CSng(txtMaxLongPerc.Text) / 100.0F
            oMarketFilter.MinLongsPerc = CSng(txtMinLongPerc.Text) / 100.0F


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, False)
        End Try

    End Sub

    Private Sub FillUIFromMarketFilter(ByVal oMarketFilter As CDSSMarketFilter)
        txtName.Text = oMarketFilter.Name
        txtSymbol.Text = oMarketFilter.Symbol
        txtVBAFormula.Text = oMarketFilter.Formula

        ' The combo must already be filled, which Load guarantees by calling FillTimeframeCombo
        ' first.
        SelectTimframeItem(cmbTimeframe, oMarketFilter.Timeframe)

        txtMaxLongs.Text = oMarketFilter.MaxLongs.ToString()
        txtMaxShorts.Text = oMarketFilter.MaxShorts.ToString()
        txtMaxLongPerc.Text = (oMarketFilter.MaxLongsPerc * 100.0F).ToString()
        txtMinLongPerc.Text = (oMarketFilter.MinLongsPerc * 100.0F).ToString()

    End Sub

#Region " Formula Builder Control Functions "

    Private Sub btnEditFormula_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditFormula.Click
        Dim sFilter As String = String.Empty

        Try
            ' The builder is shown modally. The formula reaches txtVBAFormula only through the OK
            ' handler attached in InitializeFormulaBuilder.
            Dim formulaBuilder As New OTVBA2016.frmFormulaBuilder

            Call InitializeFormulaBuilder(formulaBuilder, True)
            formulaBuilder.ShowDialog()
            formulaBuilder = Nothing


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

    Private Sub InitializeFormulaBuilder(ByVal oFrm As OTVBA2016.frmFormulaBuilder, ByVal bLong As Boolean)
        ' Only OK and Cancel remain visible; the apply, library and symbol buttons are hidden. The
        ' builder starts with the editor's current text.
        Call oFrm.Initialize(TL("Edit Market Balance Formula"), Editor.Enums.UserType.OptionTool)
        oFrm.ShowSaveToLibraryButton = False
        oFrm.SetApplyButton = False
        oFrm.ShowApplyButton = False
        oFrm.ShowSymbolButton = False
        oFrm.FormulaText = txtVBAFormula.Text
        oFrm.StartPosition = FormStartPosition.CenterParent

        AddHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        AddHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        AddHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked
    End Sub

    ''' <summary>
    ''' Handlers are removed before closing so the builder instance no longer holds references back
    ''' to this form.
    ''' </summary>
    Private Sub TerminateFormulaBuilder(ByVal oFrm As OTVBA2016.frmFormulaBuilder)
        RemoveHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        RemoveHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        RemoveHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked
        oFrm.Close()
    End Sub

    Public Sub frmFormulaBuilder_ApplyButtonClicked(ByVal sender As Object, ByVal e As OTVBA2016.FormulaBuilderEventArgs)
        Dim sFilter As String = String.Empty

        Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

    Public Sub frmFormulaBuilder_CancelButtonClicked(ByVal sender As Object, ByVal e As OTVBA2016.FormulaBuilderEventArgs)
        Dim sFilter As String = String.Empty

        Try
            TerminateFormulaBuilder(CType(sender, OTVBA2016.frmFormulaBuilder))
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

    Public Sub frmFormulaBuilder_OKButtonClicked(ByVal sender As Object, ByVal e As OTVBA2016.FormulaBuilderEventArgs)
        Dim sFilter As String = String.Empty

        Try
            ' The builder's text replaces the whole editor content. Cancel leaves the editor
            ' unchanged.
            txtVBAFormula.Text = e.FormulaText

            Call TerminateFormulaBuilder(CType(sender, OTVBA2016.frmFormulaBuilder))
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFilter)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilter, True)
        End Try
    End Sub

#End Region

End Class
