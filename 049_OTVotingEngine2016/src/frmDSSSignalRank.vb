' A Windows Forms dialog that edits one signal rank: a longs formula and a shorts formula, each
' with an ascending or descending sort option, plus a name field used only when a new rank is
' being created. On load, a set SignalRankEdit fills the UI and hides the name group; Nothing
' leaves the name to be typed. OK saves the UI's scripts through a new CDSSSignalRank and compiles
' the signal-rank project; a failed compile sets mbErrors, and FormClosing then refuses to close.
' Save As runs the same compile, asks for and checks a new name, and raises SignalRankSaveAs for
' the host to make the copy. Formula builder dialogs edit either formula and write the text back
' on OK.
Imports DrasaDex
Imports OTUtility2016
Imports OTVBA2016
Imports System.Runtime.InteropServices

Public Class frmDSSSignalRank
    ''' <summary>
    ''' Rank being edited, or Nothing when creating a new one. It must be set before the form loads,
    ''' because Load and Activated branch on it; Save As replaces it with the rank found under the
    ''' new name.
    ''' </summary>
    Public SignalRankEdit As CDSSSignalRank
    ''' <summary>
    ''' Raised by Save As with the current and new names. The handler must make the rank retrievable
    ''' under the new name, or btnSaveAs_Click throws afterwards.
    ''' </summary>
    Public Event SignalRankSaveAs(ByVal sOldName As String, ByVal sNewName As String)

    ''' <summary>
    ''' Both editors are created at run time in AddEditorControls and placed in their panels, so
    ''' they are Nothing until Load has run.
    ''' </summary>
    Private WithEvents txtVBALongsFormula As Editor.TextEditorControl
    Private WithEvents txtVBAShortsFormula As Editor.TextEditorControl

    ''' <summary>
    ''' Set by btnOK_Click when the compile fails; FormClosing reads it to keep the form open, and
    ''' btnCancel_Click clears it so the form can close again.
    ''' </summary>
    Private mbErrors As Boolean

    Private Sub frmDSSSignalRank_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sNativeInfo As String = String.Empty

        Try
            ' A pending compile failure cancels the close, leaving the user in the dialog to
            ' correct the formula.
            e.Cancel = mbErrors

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub frmDSSSignalRank_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim sNativeInfo As String = String.Empty

        Try
            ' The editors must exist before FillUIFromSignalRank writes their Text.
            Call AddEditorControls()
            If SignalRankEdit Is Nothing = False Then
                Me.Text = TL("Edit " & SignalRankEdit.Name)

                Call FillUIFromSignalRank(SignalRankEdit)

                grpName.Visible = False
                btnSaveAs.Visible = True

                ' With the name group hidden, the longs group moves up into its place and the
                ' freed height is split between the two groups. For a name group 40 high, the
                ' longs group grows by 20, and the shorts group moves up 20 and grows 20. Integer
                ' division drops a pixel for odd heights.
                grpLongsFormula.Top = grpName.Top
                grpLongsFormula.Height += grpName.Height \ 2
                grpShortsFormula.Top -= grpName.Height \ 2
                grpShortsFormula.Height += grpName.Height \ 2
            Else
                grpName.Visible = True
                btnSaveAs.Visible = False
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub frmDSSSignalRank_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        Dim sNativeInfo As String = String.Empty

        Try
            ' A new rank starts with the name field focused; an existing rank starts in the longs
            ' formula.
            If SignalRankEdit Is Nothing Then
                txtName.Focus()
            Else
                txtVBALongsFormula.Focus()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Public Function GetSignalRankFromUI() As CDSSSignalRank
        Dim sNativeInfo As String = String.Empty

        Try
            ' The name comes from txtName, which in edit mode holds the existing name copied in by
            ' FillUIFromSignalRank. If an exception is caught and logged, the function ends
            ' without a Return and yields Nothing.
            Dim oSignalRank As New CDSSSignalRank(txtName.Text)

            FillSignalRankFromUI(oSignalRank)

            Return oSignalRank

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Sub FillSignalRankFromUI(oSignalRank As CDSSSignalRank)
        Dim sNativeInfo As String = String.Empty

        Try
            ' The four values below are assigned after Reset, so the values taken from the UI are
            ' the ones kept.
            oSignalRank.Reset()

            oSignalRank.LongsFormula = txtVBALongsFormula.Text
            ' Only the ascending option is read; descending is stored as False.
            oSignalRank.SortingOrderLongsAscending = optSortLongsAscending.Checked

            oSignalRank.ShortsFormula = txtVBAShortsFormula.Text
            oSignalRank.SortingOrderShortsAscending = optSortShortsAscending.Checked

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Private Sub FillUIFromSignalRank(oSignalRank As CDSSSignalRank)
        txtName.Text = oSignalRank.Name

        txtVBALongsFormula.Text = oSignalRank.LongsFormula
        ' Both radio buttons are set from the one flag, so exactly one of each pair ends up
        ' checked.
        optSortLongsAscending.Checked = oSignalRank.SortingOrderLongsAscending
        optSortLongsDescending.Checked = Not oSignalRank.SortingOrderLongsAscending

        txtVBAShortsFormula.Text = oSignalRank.ShortsFormula
        optSortShortsAscending.Checked = oSignalRank.SortingOrderShortsAscending
        optSortShortsDescending.Checked = Not oSignalRank.SortingOrderShortsAscending
    End Sub

    Private Sub AddEditorControls()
        'Long - Formula
        txtVBALongsFormula = New Editor.TextEditorControl(True, AppPath, msLanguageDll, True, True)
        ' Each editor is added to its panel before InitializeEditorControl sizes it to that panel.
        pnlVBALongsFormula.Controls.Add(txtVBALongsFormula)
        Call InitializeEditorControl(txtVBALongsFormula, pnlVBALongsFormula.Size)

        'Short - Formula
        txtVBAShortsFormula = New Editor.TextEditorControl(False, AppPath, msLanguageDll, False, False)
        pnlVBAShortsFormula.Controls.Add(txtVBAShortsFormula)
        Call InitializeEditorControl(txtVBAShortsFormula, pnlVBAShortsFormula.Size)
    End Sub

    Public Sub InitializeEditorControl(ByRef txtIDEControl As Editor.TextEditorControl, size As System.Drawing.Size)
        Dim sNativeInfo As String = String.Empty

        Try
            With txtIDEControl
                ' Anchored on all four sides, the editor stretches with its panel when the form
                ' resizes, including after the layout change in Load.
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
                .AllowDrop = True
                .IsIconBarVisible = False
                txtIDEControl.Size = size

                txtIDEControl.BorderStyle = BorderStyle.Fixed3D
                txtIDEControl.TabStop = False
                .ShowHRuler = False
                .ShowVRuler = False
                Call .Intellisense()
                .ShowLineNumbers = False
                .AutoScrollMargin = New System.Drawing.Size(0, 0)
                ' The auto-scroll margin is half the control's size, for example 200 by 100 for a
                ' 400 by 200 editor. The Double results of the division are converted to Integer
                ' when passed.
                .SetAutoScrollMargin(.Width / 2, .Height / 2)
            End With

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the item whose ListItem.oData equals nComparison, or the first item when none
    ''' matches. Every item must be a ListItem, or DirectCast throws. An empty combo box throws when
    ''' index 0 is assigned.
    ''' </summary>
    Private Sub SelectComparisonItem(ByVal cmbComparison As ComboBox, ByVal nComparison As Integer)
        Dim nIndex As Integer

        cmbComparison.SelectedIndex = -1
        For nIndex = 0 To cmbComparison.Items.Count - 1
            If CInt(DirectCast(cmbComparison.Items(nIndex), ListItem).oData) = nComparison Then
                cmbComparison.SelectedIndex = nIndex
                Exit For
            End If
        Next

        If cmbComparison.SelectedIndex = -1 Then
            cmbComparison.SelectedIndex = 0
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sNativeInfo As String = String.Empty

        Try
            ' True means the compile failed, which makes FormClosing cancel the close.
            mbErrors = ValidateUserInput() = False

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim sNativeInfo As String = String.Empty

        Try
            ' Only acts after a failed OK attempt. The flag is cleared first, so the close is no
            ' longer blocked, and then the manager's Compile runs.
            If mbErrors = True Then
                mbErrors = False
                Call CDSSSignalRankManager.Instance.Compile()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Function ValidateUserInput() As Boolean
        ' The UI's scripts are saved through a freshly built rank object, and then the whole
        ' signal-rank project is compiled. On failure, the compile errors are shown and False is
        ' returned.
        GetSignalRankFromUI.SaveScripts()

        Dim sCompileErrors As String

        If CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileDSSSignalRanks, "", False, False, False, False, Date.Now, sCompileErrors) = False Then
            MsgBox("Compile error: " & vbNewLine & sCompileErrors, MsgBoxStyle.Exclamation, "Signal Ranks Compile Errors")
            Return False
        End If

        Return True

    End Function

    Private Sub btnSaveAs_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveAs.Click
        Dim sNativeInfo As String = String.Empty
        Dim sCompileErrors As String

        Try
            Dim sNewName As String
            ' The old name is captured before SignalRankEdit is passed to TryGetSignalRank below,
            ' which may replace it. Save As is only visible in edit mode, so SignalRankEdit is set
            ' here.
            Dim sOldName As String = SignalRankEdit.Name

            GetSignalRankFromUI.SaveScripts()

            ' This is the same compile gate as OK, but a failure only exits and leaves mbErrors
            ' untouched.
            If CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileDSSSignalRanks, "", False, False, False, False, Date.Now, sCompileErrors) = False Then
                MsgBox("Compile error: " & vbNewLine & sCompileErrors, MsgBoxStyle.Exclamation, "Signal Ranks Compile Errors")
                Exit Sub
            End If

            sNewName = InputBox(TL("Enter the name for the signal rank:"),
                                "Save Signal Rank As", "")

            ' An empty entry, including cancelling the input box, abandons Save As.
            If sNewName = "" Then
                Exit Sub
            End If

            If CDSSSignalRankManager.Instance.ContainsSignalRank(sNewName) Then
                MsgBox(TL("Signal rank %1 already exists.", sNewName),
                      MsgBoxStyle.Exclamation,
                      TL("Existing Signal Rank"))
                Exit Sub
            ElseIf IsValidSignalRankName(sNewName) = False Then
                Exit Sub
            End If

            ' The host's handler performs the copy; this form only supplies the two names.
            RaiseEvent SignalRankSaveAs(SignalRankEdit.Name, sNewName)

            If CDSSSignalRankManager.Instance.TryGetSignalRank(sNewName, SignalRankEdit) = False Then
                Throw New ApplicationException(TL("Failed to save signal rank %1 as %2", sOldName, sNewName))
            End If

            ' The dialog closes with Cancel after a successful Save As.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order: an existing name, file-name characters, .NET identifier rules and
    ''' reserved keywords. The first failure shows a message and returns False. Spaces are removed
    ''' only for the identifier check, so "My Rank" is tested as "MyRank" and passes it. The method
    ''' is Shared, so callers need no form instance.
    ''' </summary>
    Friend Shared Function IsValidSignalRankName(sName As String) As Boolean
        If CDSSSignalRankManager.Instance.ContainsSignalRank(sName) Then
            MsgBox(TL("Setup %1 already exists.", sName),
                   MsgBoxStyle.Exclamation,
                   TL("Existing Signal Rank"))
            Return False

        ElseIf modAppUtils.ValidFileName(sName, "", Nothing) = False Then
            MsgBox(TL("Invalid signal rank name.%1Signal rank names cannot contain the following characters: \/:?*""<>|", vbNewLine),
                   MsgBoxStyle.Exclamation,
                   TL("Invalid Signal Rank Name"))
            Return False

        ElseIf CIDE.IsValidNETName(sName.Replace(" ", "")) = False Then
            MsgBox(TL("Invalid signal rank name."),
                MsgBoxStyle.Information,
                TL("Invalid Signal Rank Name"))
            Return False
        ElseIf Editor.TextEditorControl.IsValidKeyWord(sName) = True Then

            MsgBox(TL("This name is a reserved keyword."),
                MsgBoxStyle.Information,
                TL("Reserved Name"))
            Return False
        Else
            Return True

        End If
    End Function

    ''' <summary>
    ''' One handler serves both edit buttons, and the sender decides whether the longs or shorts
    ''' formula is edited.
    ''' </summary>
    Private Sub btnEditFormula_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditFalseRankingFormula.Click, btnEditTrueRankingFormula.Click
        Dim sNativeInfo As String = String.Empty

        Try
            Dim oFrm As New frmFormulaBuilder
            Call InitializeFormulaBuilder(oFrm, sender Is btnEditTrueRankingFormula)

            ' The dialog is modal. Its OK and Cancel handlers call TerminateFormulaBuilder, which
            ' unhooks the events and closes it, and then the form is disposed here.
            oFrm.ShowDialog()
            oFrm.Dispose()
            oFrm = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub InitializeFormulaBuilder(ByVal oFrm As frmFormulaBuilder, ByVal bLong As Boolean)

        oFrm.Initialize(TL("Edit Market Balance Formula"), Editor.Enums.UserType.TERMFILTER)
        oFrm.ShowSaveToLibraryButton = False
        oFrm.SetApplyButton = False
        oFrm.ShowApplyButton = False
        oFrm.ShowSymbolButton = False
        oFrm.StartPosition = FormStartPosition.CenterParent

        If bLong Then
            oFrm.FormulaText = txtVBALongsFormula.Text
            ' LongCondition records which editor opened the builder; the OK handler reads it back
            ' to choose where the text goes.
            oFrm.LongCondition = True
        Else
            oFrm.FormulaText = txtVBAShortsFormula.Text
            oFrm.LongCondition = False
        End If

        AddHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        AddHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        AddHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked

    End Sub

    Private Sub TerminateFormulaBuilder(ByVal oFrm As frmFormulaBuilder)

        ' The handlers are removed before closing, so the builder keeps no references back to this
        ' form.
        RemoveHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        RemoveHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        RemoveHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked
        oFrm.Close()

    End Sub

    Public Sub frmFormulaBuilder_ApplyButtonClicked(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Public Sub frmFormulaBuilder_CancelButtonClicked(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
        Dim sNativeInfo As String = String.Empty

        Try
            ' Cancel closes the builder and leaves both editors unchanged.
            Call TerminateFormulaBuilder(CType(sender, frmFormulaBuilder))

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Public Sub frmFormulaBuilder_OKButtonClicked(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
        Dim sNativeInfo As String = String.Empty

        Try
            ' The target editor is chosen from the builder's LongCondition, and its text is
            ' replaced entirely by the builder's formula.
            If CType(sender, frmFormulaBuilder).LongCondition Then
                txtVBALongsFormula.Text = e.FormulaText
            Else
                txtVBAShortsFormula.Text = e.FormulaText
            End If

            Call TerminateFormulaBuilder(CType(sender, frmFormulaBuilder))

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

End Class
