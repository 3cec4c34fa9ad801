' Shows a modal dialog that creates a new quick indicator or edits an existing one from a name and
' a single formula expression. AddIndicator and EditIndicator set mbEditMode before calling
' ShowDialog, and that flag then steers focus in Load, the duplicate-name check in FormClosing,
' and the rollback in Compile. Pressing OK runs the FormClosing checks, and Compile then wraps the
' formula in a fixed script, saves it and compiles every quick indicator. A failed check or
' compile cancels the close. A formula builder child dialog can replace the editor text through
' event handlers that are attached when it opens and removed when it closes.
Imports System.Windows.Forms
Imports System.IO
Imports DrasaDex
Imports OTUtility2016
''' <summary>
''' Exposes the class to COM under the given class and interface GUIDs.
''' </summary>
<ComClass("FC55BD62-B44E-4F0A-BF34-DC30868E4C3B", "954BFF93-721F-4880-929C-6845B8954C82")> _
Public Class frmAddQuickIndicator
    ''' <summary>
    ''' Built in the constructor rather than by the designer, and placed over lblEditorSize by
    ''' InitializeEditorControl.
    ''' </summary>
    Private moTextEditorControl As Editor.TextEditorControl
    ''' <summary>
    ''' Script name used for saving. In edit mode it comes from EditIndicator; in add mode Compile
    ''' copies it from txtName, and AddIndicator hands it back to the caller.
    ''' </summary>
    Private msIndicatorName As String
    Private mbEditMode As Boolean
    ''' <summary>
    ''' Full script text read from disk in EditIndicator, written back by Compile when an edited
    ''' script fails to compile.
    ''' </summary>
    Private msOrigScript As String

    Public Sub New()
        InitializeComponent()
        ' The editor must exist before InitializeEditorControl, which sizes this field to the
        ' guide label.
        moTextEditorControl = New Editor.TextEditorControl(True, AppPath, msLanguageDll, False, False)
        InitializeEditorControl(moTextEditorControl, lblEditorSize)
    End Sub

    Private Sub frmAddQuickIndicator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Const sPROCEDURE As String = "frmAddQuickIndicator_Load"
        Dim sNative As String = String.Empty

        Try
            ' Load runs inside ShowDialog, after the entry method has set mbEditMode; in edit mode
            ' the name box is disabled, so focus goes to the formula.
            If mbEditMode Then
                Me.ActiveControl = moTextEditorControl
            Else
                Me.ActiveControl = txtName
            End If
        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try
    End Sub

    Private Sub frmAddQuickIndicator_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Const sPROCEDURE As String = "frmAddQuickIndicator_FormClosing"
        Dim sNative As String = String.Empty

        Try
            ' Only an OK close is validated; any other DialogResult closes without checks.
            If Me.DialogResult = DialogResult.OK Then
                ' Setting e.Cancel keeps the dialog open, so ShowDialog has not yet returned and
                ' the user can correct the input. Compile comes last because it writes to disk.
                If txtName.Text.Trim = "" Then
                    MsgBox(TL("Please enter a valid indicator name."), vbExclamation, TL("Invalid Indicator Name"))
                    e.Cancel = True
                    Exit Sub
                End If

                ' Skipped in edit mode because the name is the existing indicator's own and cannot
                ' be changed.
                If Not mbEditMode AndAlso goVotingEngineLib.ContainsIndicator(txtName.Text.Trim) Then
                    MsgBox(TL("An indicator with the same name already exists."), vbExclamation, TL("Duplicate Indicator"))
                    e.Cancel = True
                    Exit Sub
                End If

                If moTextEditorControl.Text.Trim = "" Then
                    MsgBox(TL("Please enter a valid, non-empty formula."), vbExclamation, TL("Invalid Formula"))
                    e.Cancel = True
                    Exit Sub
                End If

                'Compile Quick Indicator
                If Not Compile() Then
                    ' Compile has already shown the errors and restored or deleted the script, so
                    ' only the close needs cancelling.
                    e.Cancel = True
                End If
            End If

        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try
    End Sub

    ''' <summary>
    ''' The ByRef name is set only on OK. If an exception is caught, the function falls through and
    ''' returns the default False.
    ''' </summary>
    Public Function AddIndicator(ByRef sIndicatorName As String) As Boolean
        Const sPROCEDURE As String = "AddIndicator"
        Dim sNative As String = String.Empty

        Try
            ' Reset so a reused instance does not keep edit mode from an earlier EditIndicator
            ' call.
            mbEditMode = False

            Me.ActiveControl = txtName

            If Me.ShowDialog = DialogResult.OK Then
                sIndicatorName = msIndicatorName
                Return True
            Else
                Return False
            End If

        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try

    End Function

    Public Function EditIndicator(ByVal sIndicatorName As String) As Boolean
        Const sPROCEDURE As String = "EditIndicator"
        Dim sNative As String = String.Empty

        Try
            'pull up the indicator
            Dim orig As String
            Dim startpos As Integer
            Dim length As Integer
            Dim sIndicator As String

            Me.Text = TL("Edit Quick Indicator")
            Me.cmdAdd.Text = TL("Save")
            msIndicatorName = sIndicatorName
            txtName.Text = sIndicatorName
            txtName.Enabled = False
            mbEditMode = True

            ' Reads the saved script from the quick indicator directory under AppPath, named after
            ' the indicator with a .txt extension.
            Using oReader As New StreamReader(AppPath() & "\VBA" & OTVBA2016.CIDE.GetScriptDirectory(DrasaDex.enumVBAScriptType.enuQuickIndicator, String.Empty) & "\" & sIndicatorName & ".txt")
                orig = oReader.ReadToEnd
            End Using
            msOrigScript = orig

            ' The first match is the assignment line Compile writes, since the declaration reads
            ' "fValue As". Example: with "fValue = " at index 40, startpos is 49.
            startpos = orig.IndexOf("fValue = ") + "fValue = ".Length
            ' Holds the index of the line break, not a length. For formula "a+b" at 49–51 the
            ' break is at 52.
            length = orig.IndexOf(vbNewLine, startpos)
            ' Takes 52−49+1 = 4 characters, "a+b" plus the line break's first character; Compile
            ' trims it when saving.
            sIndicator = orig.Substring(startpos, length - startpos + 1)
            moTextEditorControl.Text = sIndicator

            If Me.ShowDialog = DialogResult.OK Then
                Return True
            Else
                Return False
            End If

        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the compiler reports no error text. On failure it shows the messages,
    ''' rolls the file back and returns False.
    ''' </summary>
    Private Function Compile() As Boolean
        ' In edit mode the name stays as passed to EditIndicator.
        If Not mbEditMode Then msIndicatorName = txtName.Text

        ' Example: formula "Close - Open" with optCreateNewPane checked gives "fValue = Close -
        ' Open" followed by Plot("Value", fValue); otherwise PlotPrice is used.
        Dim sQuickIndicator As String = "#Indicator" & vbNewLine & vbNewLine & _
            "Dim fValue As Single" & vbNewLine & vbNewLine & _
            "fValue = " & moTextEditorControl.Text.Trim & vbNewLine & _
            If(optCreateNewPane.Checked, "Plot", "PlotPrice") & "(""Value"", fValue)" & vbNewLine & vbNewLine & _
            "Return fValue"

        OTVBA2016.CIDE.SaveScript(DrasaDex.enumVBAScriptType.enuQuickIndicator, String.Empty, _
            msIndicatorName, sQuickIndicator, True)

        Dim sErrorString As String = String.Empty
        ' Compiles the whole quick indicator project, so errors may also come from other scripts
        ' in the folder.
        OTVBA2016.CIDE.GetInstance.Compile(DrasaDex.enuVBACompileProject.enuCompileQuickIndicators, _
            String.Empty, False, False, False, True, Nothing, sErrorString)

        ' Failure is detected only through a non-blank error string.
        If sErrorString IsNot Nothing AndAlso sErrorString.Trim.Length > 0 Then
            'get the VBA Error Messages
            Dim oVBAErrorMsgs() As OTVBA2016.CIDE.VBAErrorMsg
            Dim sErrMsg As String
            ' If parsing the error text throws, the raw text is logged and a generic message
            ' naming this script is shown instead.
            Try
                oVBAErrorMsgs = OTVBA2016.CIDE.GetFailedFileVBAErrorMsg(sErrorString)
                'Display Error Messages
                sErrMsg = OTVBA2016.CIDE.ConvertErrorMsgIntoString(oVBAErrorMsgs, False, True, "Quick Indicator")
            Catch ex As Exception
                Log("ErrorLog:" & vbNewLine & sErrorString)
                LogException(ex, False)
                sErrMsg = msIndicatorName & ".txt" & vbNewLine & "Unknown error."
            End Try

            MsgBox(TL("The following files have compiling errors: " & vbNewLine & sErrMsg), MsgBoxStyle.Exclamation, TL("Compile errors"))

            ' A script that fails to compile is not left in the indicator folder: a new one is
            ' deleted, an edited one gets its saved text back.
            If mbEditMode Then
                OTVBA2016.CIDE.SaveScript(DrasaDex.enumVBAScriptType.enuQuickIndicator, String.Empty, msIndicatorName, msOrigScript, True)
            Else
                OTVBA2016.modGlobals.goIDE.DeleteScript(msIndicatorName, DrasaDex.enumVBAScriptType.enuQuickIndicator, String.Empty, True)
            End If
            Return False
        End If
        Return True ' seems everything worked out

    End Function

    ''' <summary>
    ''' Opens the builder modally, seeded with the current editor text; it returns once
    ''' TerminateFormulaBuilder closes it.
    ''' </summary>
    Private Sub cmdEditFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditFormula.Click
        Const sPROCEDURE As String = "cmdEditFormula_Click"
        Dim sNative As String = String.Empty

        Try
            Dim frmInstance As New OTVBA2016.frmFormulaBuilder
            InitializeFormulaBuilder(frmInstance)
            frmInstance.ShowDialog()
            frmInstance = Nothing

        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the formula without closing the builder, although InitializeFormulaBuilder hides the
    ''' Apply button.
    ''' </summary>
    Public Sub frmFormulaBuilder_ApplyButtonClicked(ByVal sender As System.Object, ByVal e As OTVBA2016.FormulaBuilderEventArgs) 'ApplyButtonClicked
        Const sPROCEDURE As String = "frmFormulaBuilder_ApplyButtonClicked"
        Dim sNative As String = String.Empty

        Try
            moTextEditorControl.Text = e.FormulaText
        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the builder and leaves the editor text unchanged; sender is the builder form raising
    ''' the event.
    ''' </summary>
    Public Sub frmFormulaBuilder_CancelButtonClicked(ByVal sender As System.Object, ByVal e As OTVBA2016.FormulaBuilderEventArgs) 'CancelButtonClicked
        Const sPROCEDURE As String = "frmFormulaBuilder_CancelButtonClicked"
        Dim sNative As String = String.Empty

        Try
            TerminateFormulaBuilder(sender)
        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try
    End Sub

    ''' <summary>
    ''' The text is copied before the builder closes and its handlers are removed.
    ''' </summary>
    Public Sub frmFormulaBuilder_OKButtonClicked(ByVal sender As System.Object, ByVal e As OTVBA2016.FormulaBuilderEventArgs) 'OKButtonClicked
        Const sPROCEDURE As String = "frmFormulaBuilder_OKButtonClicked"
        Dim sNative As String = String.Empty

        Try
            moTextEditorControl.Text = e.FormulaText
            TerminateFormulaBuilder(sender)
        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, True)
        End Try
    End Sub

    Private Sub InitializeFormulaBuilder(ByVal oFrm As OTVBA2016.frmFormulaBuilder)
        oFrm.Initialize(TL("Edit"), Editor.Enums.UserType.Indicator)
        oFrm.ShowSaveToLibraryButton = False
        oFrm.ShowApplyButton = False
        oFrm.ShowSymbolButton = False
        oFrm.FormulaText = moTextEditorControl.Text
        oFrm.StartPosition = FormStartPosition.CenterScreen

        ' Handlers are attached per builder instance, and each is removed in
        ' TerminateFormulaBuilder.
        AddHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        AddHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        AddHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked
    End Sub

    ''' <summary>
    ''' Detaching first stops the closing builder from calling back into this form. Closing it ends
    ''' ShowDialog in cmdEditFormula_Click, and Refresh repaints the editor with the new text.
    ''' </summary>
    Private Sub TerminateFormulaBuilder(ByVal oFrm As OTVBA2016.frmFormulaBuilder)
        RemoveHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        RemoveHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        RemoveHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked
        oFrm.Close()
        moTextEditorControl.Refresh()
    End Sub

    ''' <summary>
    ''' Sizing acts on the moTextEditorControl field, not on the parameter; from the constructor
    ''' both refer to the same control.
    ''' </summary>
    Public Sub InitializeEditorControl(ByRef txtIDEControl As Editor.TextEditorControl, ByRef lblSizeGuide As Label)
        Const sPROCEDURE As String = "InitializeEditorControl"
        Dim sNative As String = String.Empty

        Try
            With txtIDEControl
                ctlBase.SetControlSize(moTextEditorControl, lblSizeGuide)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                .AllowDrop = True
                .BorderStyle = BorderStyle.FixedSingle
                .IsIconBarVisible = False
                .HorizontalScroll.Visible = False
                .ShowVRuler = False
                .TabStop = True
                .TabIndex = 3
                .TextEditorProperties.VerticalRulerRow = 599
                .ShowHRuler = False
                ' The later ShowVRuler setting takes effect, so the vertical ruler is shown.
                .ShowVRuler = True
                .Intellisense()
                .ShowLineNumbers = False
                .AutoScrollMargin = New System.Drawing.Size(0, 0)
                ' Uses the size already copied from the guide label. Example: a 400×200 label
                ' gives margins of 200×100; an odd width such as 401 gives 200.5, which rounds to
                ' 200.
                .SetAutoScrollMargin(.Width / 2, .Height / 2)
                .Visible = True
            End With
        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the editor over the guide label and gives it the label's size. It does nothing if the
    ''' editor has not been created.
    ''' </summary>
    Public Sub ResizeEditorControl(ByRef txtIDEControl As Editor.TextEditorControl, ByRef lblSizeGuide As Label)
        Const sPROCEDURE As String = "ResizeEditorControl"
        Dim sNative As String = String.Empty

        Try
            If txtIDEControl Is Nothing Then Exit Sub
            txtIDEControl.Location = lblSizeGuide.Location
            txtIDEControl.Size = lblSizeGuide.Size

        Catch oEx As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNative)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try
    End Sub

    ''' <summary>Uses scripts inside QuickIndicator directory to pick up a unique name</summary>
    ''' <returns>A unique name to be used for Quick Indicator</returns>
    ''' <remarks></remarks>
    Private Function GetQuickIndicatorUniqueName() As String
        Dim sScriptFiles() As String = OTVBA2016.CIDE.GetScriptFiles(DrasaDex.enumVBAScriptType.enuQuickIndicator)
        Dim nameHash As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        'put all existing file names into a hash table for fast look-up
        Dim sFile As String
        For Each sFile In sScriptFiles
            ' Case-insensitive, so "qi0002.txt" also reserves QI0002. A duplicate Add returns
            ' False and does not throw.
            nameHash.Add(IO.Path.GetFileNameWithoutExtension(sFile))
        Next

        'loop upward from QI0001 to find a script name that is not taken
        Dim ret As String
        Dim i As Integer
        For i = 1 To Integer.MaxValue
            ' The "0000" format pads to four digits, and larger numbers simply grow, e.g. 12345
            ' gives QI12345. If QI0001 and QI0002 exist, the result is QI0003.
            ret = "QI" & Format(i, "0000")
            If Not nameHash.Contains(ret) Then Return ret
        Next

        Throw New Exception("Can't find an unique name for the Quick Indicator")
    End Function

End Class
