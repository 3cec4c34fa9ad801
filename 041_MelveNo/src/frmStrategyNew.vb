' Collects a name and a base template for a new strategy through a modal dialog. GetNewStrategy
' clears the two fields, fills the template list and shows the form. CreateStrategy runs from the
' OK button or from Enter in the name box; it checks the name and fills the fields and closes the
' form only when every check passes. Once ShowDialog returns, GetNewStrategy copies the fields
' into its ByRef arguments and reports success when a name was set, so Cancel or closing the
' window gives False and empty strings.
Imports DrasaDex.modLocalize
Imports DrasaDex.modOTError
Imports OTUtility2016.modAppUtils
Imports OTUtility2016.modDBUtils
Imports System.IO

<ComClass("99065E73-9DC3-49E7-A142-15C78B24D711", "B8D5B7FF-9BAA-43F1-851E-7CC1B80F569E")> _
Public Class frmStrategyNew
    Inherits DrasaDex.frmBase

    ''' <summary>
    ''' Both fields stay empty unless CreateStrategy accepts the name, and GetNewStrategy reads an
    ''' empty name as a cancelled dialog.
    ''' </summary>
    Private msTemplatePath As String
    Private msStrategyName As String

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("New Strategy")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
        lblBaseStrategy.Text = TL("Base the strategy on:")
        lblStrategyName.Text = TL("Strategy Name:")
    End Sub

    Public Function GetNewStrategy(ByRef sTemplatePath As String, ByRef sStrategyName As String) As Boolean
        Const sPROC As String = "frmStrategyNew.GetNewStrategy"

        Dim sErrorDescription As String = String.Empty

        Try
            ' Cleared before each showing, so values from an earlier successful run cannot make a
            ' later cancelled run look successful.
            msTemplatePath = ""
            msStrategyName = ""
            txtStrategyName.MaxLength = MAX_STRATEGY_LEN
            InitializeComboBox()

            ' Load and display the dialog
            Me.ShowDialog()
            sTemplatePath = msTemplatePath
            sStrategyName = msStrategyName
            ' True only when CreateStrategy stored a name. If the Catch block runs, the result
            ' stays at the default of False.
            GetNewStrategy = Len(sStrategyName) > 0

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sErrorDescription)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, False)
        End Try

    End Function

    Private Sub InitializeComboBox()
        Const sPROC As String = "InitializeComboBox"

        Dim sPath As String
        Dim sBaseName As String

        cmbStrategyBase.Items.Clear()

        ' Add the basic template
        sPath = Dir(AppPath() & "\Strategies\Template\*.ots")
        Do While Len(sPath) > 0
            sBaseName = Path.GetFileNameWithoutExtension(sPath)
            ' Checks the extension again without regard to case, so only names that end exactly in
            ' .ots are listed, whatever the wildcard matched.
            If StrComp(Path.GetExtension(sPath), ".ots", CompareMethod.Text) = 0 Then
                cmbStrategyBase.Items.Add(sBaseName)
                ' "Classic OT" is selected when it is present, whatever its position in the list.
                If StrComp(sBaseName, "Classic OT", CompareMethod.Text) = 0 Then
                    cmbStrategyBase.SelectedIndex = cmbStrategyBase.Items.Count - 1
                End If
            End If
            sPath = Dir()
        Loop

        ' Make something current the first time!
        If cmbStrategyBase.Items.Count > 0 And cmbStrategyBase.SelectedIndex = -1 Then
            cmbStrategyBase.SelectedIndex = 0
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Const sPROC As String = "cmdCancel_Click"

        Dim sErrorDescription As String = String.Empty

        Try
            ' Closing here leaves the fields empty, so GetNewStrategy returns False.
            Me.Close()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sErrorDescription)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Const sPROC As String = "cmdOK_Click"

        Dim sErrorDescription As String = String.Empty

        Try

            Call CreateStrategy()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sErrorDescription)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    Private Sub txtStrategyName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStrategyName.KeyDown
        Const sPROC As String = "txtStrategyName_KeyDown"

        Dim sErrorDescription As String = String.Empty

        Try

            If e.KeyValue = Keys.Enter Then
                Call CreateStrategy()
                ' Marks the Enter key as handled so the text box does not process it further.
                e.Handled = True
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sErrorDescription)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs its checks in order: empty name, characters changed by FileNameFixup, characters
    ''' changed by SafeTableName, an existing file, and the reserved name. Each failure shows a
    ''' message and returns with the form still open and the fields untouched.
    ''' </summary>
    Private Sub CreateStrategy()
        Const sPROC As String = "CreateStrategy"

        Dim sStrategy As String
        Dim sFileName As String
        Dim sFilePath As String

        ' Spaces at either end are dropped, so "  Trend " is checked and saved as "Trend".
        sStrategy = Trim(txtStrategyName.Text)
        If Len(sStrategy) = 0 Then
            MsgBox("Enter a name for the new strategy.")
            Exit Sub
        End If

        sFileName = FileNameFixup(sStrategy)
        ' Any change FileNameFixup makes to the name counts as invalid, rather than being silently
        ' applied.
        If sFileName <> sStrategy Then
            MsgBox(TL("'%1' is an invalid filename! Filenames cannot include the characters \/:?*""<>|", sStrategy), _
                   MsgBoxStyle.Exclamation, _
                   TL("Invalid filename"))
            Return
        End If
        sFileName = SafeTableName(sStrategy)
        If sFileName <> sStrategy Then
            MsgBox(TL("'%1' is an invalid name! Strategies cannot include the characters '""[]|`.!;", sStrategy), _
                   MsgBoxStyle.Exclamation, _
                   TL("Invalid filename"))
            Return
        End If

        ' For the name Trend, this builds AppPath()\Strategies\Trend.ots.
        sFilePath = AppPath() & "\Strategies\" & sFileName & ".ots"
        If FileExists(sFilePath) Then
            MsgBox(TL("The strategy '%1' already exists!", sFileName), _
                   MsgBoxStyle.Exclamation, _
                   TL("Duplicate strategy name"))
            Return
        End If

        ' Check fileame is not reserved!
        If StrComp(sFileName, "All Strategies", CompareMethod.Text) = 0 Then
            MsgBox(TL("The name '%1' is reserved and cannot be used as a strategy name!", "All Strategies"), _
                   MsgBoxStyle.Exclamation, _
                   TL("Invalid strategy name"))
            Return
        End If

        ' The template path is built from the text shown in the combo box, which holds the base
        ' name without .ots.
        msTemplatePath = AppPath() & "\Strategies\Template\" & cmbStrategyBase.Text & ".ots"
        msStrategyName = Trim(txtStrategyName.Text)
        ' Closing returns control to the ShowDialog call in GetNewStrategy, which then reads the
        ' fields just set.
        Me.Close()

    End Sub

End Class
