' Manages OmniPilot script files and the main form's code editor. CreateNewFile checks the typed
' name, builds a path under AppPath\VBA\<folder>, adds the file to the tree, seeds the editor and
' saves it. LoadUI and SaveUI read and write pane sizes, toolbox settings and the active script
' name in the settings table. SetActiveFile calls SaveUI, so every change of the active script is
' stored. OnKeyDown turns key combinations into menu and button actions. AppendText, GetText and
' SetText move textbox access onto the UI thread and limit its length.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports DrasaDex.modOTError
Imports DrasaDex.modLocalize
Imports OTUtility2016
Imports OTUtility2016.modAppUtils
Imports OTVBA2016
Imports OTOmniPilotLanguage2016
Imports OTOmniPilotLanguage2016._CMisc

Partial Public Class frmMain
    Inherits frmBase

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Sequential layout keeps the fields in declared order, matching the native message record.
    ''' CLSCompliant(False) is required because of the UInt32 field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential), CLSCompliant(False)> Public Structure MSG
        Public hwnd As IntPtr
        Public Message As System.UInt32
        Public wParam As IntPtr
        Public lParam As IntPtr
        Public time As Integer
        Public X As Integer
        Public Y As Integer
    End Structure

    ''' <summary>
    ''' Explicit Integer values numbered from 0 for the three tabs.
    ''' </summary>
    Friend Enum enuSwitchToTab As Integer
        enuBuild = 0
        enuActions = 1
        enuRuntime = 2
    End Enum

    ''' <summary>
    ''' Returns False on cancel or on any failed check, and nothing is created in that case. Returns
    ''' True only after the file is added to the tree, the editor is seeded and SaveCode has run.
    ''' </summary>
    Private Function CreateNewFile() As Boolean

        Dim oNode As TreeNode
        Dim sFolderName As String
        Dim sScriptName As String
        Dim sFileFullPath As String
        Dim sFileName As String
        Dim sFileNameFix As String
        Dim sFolderFullPath As String

        ' InputBox returns an empty string on Cancel, so a cancelled prompt and blank input both
        ' stop at the length check.
        sScriptName = InputBox(TL("Enter the name for the script"), TL("Script Name"), "").Trim

        'ESCAPE: Cancelled
        If Len(sScriptName) = 0 Then Return False

        'Make sure that there are NO invalid characters
        sFileFullPath = FileNameFixup(sScriptName)
        ' Any change made by FileNameFixup means the name is rejected outright; the name is never
        ' silently corrected.
        If sFileFullPath <> sScriptName Then
            MsgBox(TL("'%1' is an invalid filename! Filenames cannot include the characters \/:?*""<>|", sScriptName), MsgBoxStyle.Exclamation, TL("Invalid filename"))
            Return False
        End If

        'Comply with VB.Net restrictions regarding files
        sFileNameFix = Replace(sFileFullPath, " ", "_")

        'Can't have an vbscript project file trying to have the same name as the default script we provide
        If StrComp(Path.GetExtension(sFileNameFix), ".vb", CompareMethod.Text) = 0 Then
            ' Only the copy used for the name check changes. For example, "My Script.vb" becomes
            ' "My_Script.vb" and then "My_Script_vb", while sFileFullPath keeps ".vb".
            sFileNameFix = Path.GetFileNameWithoutExtension(sFileNameFix) & "_vb"
        End If

        'Make sure that the name complies with VB.Net's naming convention..
        If sFileNameFix <> CIDE.ScriptNameFix(sFileNameFix, False) Then
            MsgBox(TL("'%1' is an invalid VB.Net name!\nVB.Net names can only contain letters, and numbers, and must start with a letter.", sScriptName), MsgBoxStyle.Exclamation, TL("Invalid VB.Net name"))
            Return False
        End If

        'Add the vb extension
        If StrComp(Path.GetExtension(sFileFullPath), ".txt", CompareMethod.Text) <> 0 Then
            ' A name ending in .txt or .vb keeps its extension, and anything else gets .txt. For
            ' example, "Alpha" becomes "Alpha.txt" and "Alpha.vb" is unchanged.
            If StrComp(Path.GetExtension(sFileFullPath), ".vb", CompareMethod.Text) <> 0 Then
                sFileFullPath &= ".txt"
            End If
        End If

        'Get the folder...
        oNode = TreeView1.SelectedNode
        ' A node must already be selected, because oNode is used without a check. If a file node
        ' is selected, the code climbs to its folder; a folder node is used as it is.
        If Not oNode.Parent Is Nothing Then oNode = oNode.Parent
        sFolderName = oNode.Text

        ' The folder node's display text is used directly as the directory name.
        sFileName = AppPath & "\VBA\" & sFolderName & "\" & sFileFullPath

        ' The duplicate check runs before the directory or the tree is touched, so a rejected name
        ' leaves no trace.
        If File.Exists(sFileName) Then
            MsgBox(TL("A file with this name already exists! Please enter a unique name."), MsgBoxStyle.Exclamation, TL("Not unique file name: %1", sFileFullPath))
            Return False
        End If

        sFolderFullPath = AppPath & "\VBA\" & sFolderName
        ' The folder is created on demand, so a tree folder need not exist on disk yet.
        If Not Directory.Exists(sFolderFullPath) Then Directory.CreateDirectory(sFolderFullPath)


        'Add the new file to the folder...
        If oNode.Nodes.Count = 0 Then msActiveFile = sFileName
        ' The tree is updated before the selection and the active-file image are redisplayed.
        AddFileToTree(sFileName, True, True)
        DisplaySelection(TreeView1.SelectedNode)
        DisplayActiveFileImage()

        'Add the script dir text
        moTextEditorControl.Text = CIDE.GetScriptDirective(enumVBAScriptType.enuOmniPilot) & vbNewLine & vbNewLine
        ' The editor is seeded with the OmniPilot script directive and a blank line before
        ' SaveCode runs, so the directive is part of what is saved.
        moTextEditorControl.Refresh()

        SaveCode(True)
        moTextEditorControl.Focus()

        Return True

    End Function

    ''' <summary>
    ''' Removes the script and the .txt file with the same base name in VBA\OmniPilot\Temp. For
    ''' example, "...\Alpha.vb" also removes Temp\Alpha.txt. Each delete checks Exists first, so a
    ''' missing file is skipped rather than failing.
    ''' </summary>
    Private Sub DeleteFile(ByVal sFileFullPath As String)

        Dim sTempFile As String


        'Remove the file...
        If File.Exists(sFileFullPath) Then File.Delete(sFileFullPath)

        'Remove the file ini...
        sTempFile = AppPath & "\VBA\OmniPilot\Temp\" & Path.GetFileNameWithoutExtension(sFileFullPath) & ".txt"
        If File.Exists(sTempFile) Then File.Delete(sTempFile)

    End Sub

    ''' <summary>
    ''' msActiveFile is assigned before SaveUI, so SaveUI stores the new name under ActiveScript.
    ''' The result is whatever DisplayActiveFileImage returns.
    ''' </summary>
    Private Function SetActiveFile(ByVal sPath As String) As Boolean

        msActiveFile = sPath

        'Make sure that the UI gets saved every time the active file changes..
        SaveUI()

        'Display the new active file
        Return DisplayActiveFileImage()


    End Function

    ''' <summary>
    ''' Missing keys fall back to defaults: 150 for each pane, True for InsertParams, "All" for the
    ''' category and 1 for both log levels.
    ''' </summary>
    Private Sub LoadUI()


        Dim oIni As CIni

        oIni = New CIni(AppPath & "\" & INI_DB, INI_TABLE)

        'Restore the form position...
        oIni.RestoreFormPosition(Me, Me.Location, Me.Size)

        'Load the textbox panes
        pnlTopLeft.Width = oIni.LoadData("OmniPilot", "LeftPane", 150)
        pnlTopRight.Width = oIni.LoadData("OmniPilot", "RightPane", 150)
        pnlBottom.Height = oIni.LoadData("OmniPilot", "BottomPane", 150)

        'Load the insert params setting
        chkInsertParams.Checked = oIni.LoadData("FormulaBuilder", "InsertParams", True)

        'Load the toolbox category
        Dim sCat As String = oIni.LoadData("FormulaBuilder", "ToolboxCategory", "All")
        ctlFormulaBuildingBlocks1.SetCategory(sCat)

        'make sure that the column setting properties are read and applied to the listview...
        ctlFormulaBuildingBlocks1.CheckColumnSettings(True)


        ' SaveUI stores only the file name, so the full path is rebuilt from the script directory
        ' on the next line.
        msActiveFile = oIni.LoadData("OmniPilot", "ActiveScript", "")

        ' For example, "Alpha.txt" becomes AppPath\VBA\<script dir>\Alpha.txt. If nothing was
        ' stored, the path ends in "\" and names no file, so the Exists check clears msActiveFile.
        msActiveFile = AppPath & "\VBA\" & CIDE.GetScriptDirectory(enumVBAScriptType.enuOmniPilot, "") & "\" & msActiveFile

        'Make sure that the active file exists...
        If Not File.Exists(msActiveFile) Then msActiveFile = ""

        'Log settings...
        CUtil.mnOPLogImportance = oIni.LoadData("LogImportance", "OmniPilot", 1)
        ' Log levels are read from the LogImportance section with the keys OmniPilot and Script,
        ' in the opposite order to the other settings.
        CUtil.mnScriptLogImportance = oIni.LoadData("LogImportance", "Script", 1)

        oIni.Dispose()
        oIni = Nothing

    End Sub

    ''' <summary>
    ''' Writes the same sections and keys that LoadUI reads, so a key renamed in one must be renamed
    ''' in the other.
    ''' </summary>
    Private Sub SaveUI()


        Dim sDBFullPath As String
        Dim oIni As CIni

        sDBFullPath = AppPath & "\" & INI_DB

        oIni = New CIni(sDBFullPath, INI_TABLE)

        'Save the form position...
        oIni.SaveFormPosition(Me)

        'Save the textbox panes
        oIni.SaveData("OmniPilot", "LeftPane", pnlTopLeft.Width)
        oIni.SaveData("OmniPilot", "RightPane", pnlTopRight.Width)
        oIni.SaveData("OmniPilot", "BottomPane", pnlBottom.Height)

        'Save the insert params setting
        oIni.SaveData("FormulaBuilder", "InsertParams", chkInsertParams.Checked)

        'Save the toolbox category
        oIni.SaveData("FormulaBuilder", "ToolboxCategory", ctlFormulaBuildingBlocks1.Category)

        'Save the current script
        oIni.SaveData("OmniPilot", "ActiveScript", Path.GetFileName(msActiveFile))

        ' The building-blocks control gets the database path itself and saves its own settings
        ' apart from oIni.
        ctlFormulaBuildingBlocks1.SaveSettings(sDBFullPath)

        oIni.Dispose()
        oIni = Nothing

    End Sub

    ''' <summary>
    ''' Focus returns to the editor after the insert, so typing continues there.
    ''' </summary>
    Private Sub InsertBuildingBlock(ByVal sInsertText As String)

        moTextEditorControl.InsertText(sInsertText)
        moTextEditorControl.Focus()

    End Sub

    ''' <summary>
    ''' The tooltip key names match the F5 and Shift F5 cases handled in OnKeyDown.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        ToolTip1.SetToolTip(cmdStart, "Start the script (F5)")
        ToolTip1.SetToolTip(cmdStop, "Stop the script (Shift F5)")


    End Sub

    Private Sub ReplaceScriptFiles()

        Dim oCU As CUtility
        Dim sScriptDir As String

        oCU = New CUtility

        ' The script directory comes from CIDE for the OmniPilot type, and ".txt" is passed as the
        ' file filter.
        sScriptDir = AppPath & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.enuOmniPilot, "") & "\"

        'Replace files that got updated
        oCU.ReplaceFiles(sScriptDir, "ReplacedScriptFiles", ".txt", AppPath & "\" & INI_DB, INI_TABLE, "ScriptVersion", TL("Nirvana has made some important improvements to the installed OmniPilot Scripts:"), TL("Replaced Scripts"), False)

    End Sub

    ''' <summary>
    ''' The editor is given AppPath\DLLs\ and both language DLL names when it is created. Layout is
    ''' suspended while it is placed and configured.
    ''' </summary>
    Private Sub InitializeEditorControl()

        moTextEditorControl = New Editor.TextEditorControl(True, AppPath & "\DLLs\", {msLANGUAGEDLL, msLANGUAGEINDICATORDLL}, False, True)

        moTextEditorControl.SuspendLayout()
        moTextEditorControl.Name = "TextEditorControl"
        moTextEditorControl.AllowDrop = True
        pnlTopFill.Controls.Add(moTextEditorControl)
        moTextEditorControl.Location = New Point(4, cmdCompile.Bottom + 4)
        ' This leaves a 4 px margin on each side and places the editor 4 px below cmdCompile. For
        ' example, a 600x400 panel with cmdCompile.Bottom at 30 gives location (4,34) and size
        ' 592x362. The anchors then keep those margins when the panel resizes.
        moTextEditorControl.Size = New Size(pnlTopFill.Width - 8, pnlTopFill.Height - cmdCompile.Bottom - 8)
        moTextEditorControl.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        moTextEditorControl.IsIconBarVisible = False
        moTextEditorControl.ShowVRuler = True
        moTextEditorControl.TabStop = False
        moTextEditorControl.TextEditorProperties.VerticalRulerRow = 599
        moTextEditorControl.ShowLineNumbers = True

        moTextEditorControl.ResumeLayout()
        moTextEditorControl.Show()

    End Sub

    ''' <summary>
    ''' OnKeyDown compares incoming keys against these Shortcut values, so changing a value here
    ''' also changes which key triggers the action.
    ''' </summary>
    Private Sub InitShortcutMenus()

        Me.mnuFilePrint.Shortcut = Shortcut.CtrlP
        Me.mnuFileSave.Shortcut = Shortcut.CtrlS
        Me.mnuEditCut.Shortcut = Shortcut.CtrlX
        Me.mnuEditCopy.Shortcut = Shortcut.CtrlC
        Me.mnuEditPaste.Shortcut = Shortcut.CtrlV
        Me.mnuEditDelete.Shortcut = Shortcut.Del
        Me.mnuEditGoTo.Shortcut = Shortcut.CtrlG
        Me.mnuEditSelectAll.Shortcut = Shortcut.CtrlA
        Me.mnuEditUndo.Shortcut = Shortcut.CtrlZ
        Me.mnuEditRedo.Shortcut = Shortcut.CtrlY
        Me.mnuBuildCompile.Shortcut = Shortcut.CtrlB
        Me.mnuHelpContents.Shortcut = Shortcut.CtrlShiftF1
        Me.mnuHelpIndex.Shortcut = Shortcut.CtrlShiftF2
        Me.mnuHelpSearch.Shortcut = Shortcut.CtrlShiftF3

    End Sub

    ''' <summary>
    ''' Exceptions the filter does not accept are not caught here and propagate.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim sContext As String = String.Empty

        Try

            ' When focus is outside the editor, Tab moves forward through tab stops and wraps at
            ' the end. Tab inside the editor is left for the editor to handle.
            If e.KeyData = Keys.Tab And Not ActiveControl Is moTextEditorControl Then
                SelectNextControl(ActiveControl, True, True, False, True)
                Return
            End If

            ' KeyCode Or Modifiers combines into the same value as a Shortcut member. For example,
            ' Keys.Control Or Keys.S equals Shortcut.CtrlS.
            Select Case e.KeyCode Or e.Modifiers


                ' The menu's popup handler runs first to refresh Enabled. The click handler then
                ' fires only when the action is currently allowed.
                Case mnuFileSave.Shortcut
                    mnuFile_Popup(mnuFileSave, New System.EventArgs)
                    If mnuFileSave.Enabled Then mnuFileSave_Click(mnuFileSave, New System.EventArgs)

                Case mnuFilePrint.Shortcut
                    mnuFile_Popup(mnuFileSave, New System.EventArgs)
                    If mnuFilePrint.Enabled Then mnuFilePrint_Click(mnuFilePrint, New System.EventArgs)

                Case mnuEditGoTo.Shortcut
                    mnuEdit_Popup(mnuEditGoTo, New System.EventArgs)
                    If mnuEditGoTo.Enabled Then mnuEditGoTo_Click(mnuEditGoTo, New System.EventArgs)

                Case mnuEditSelectAll.Shortcut
                    mnuEdit_Popup(mnuEditGoTo, New System.EventArgs)
                    If mnuEditSelectAll.Enabled Then mnuEditSelectAll_Click(mnuEditSelectAll, New System.EventArgs)

                Case mnuBuildCompile.Shortcut
                    mnuBuild_Popup(mnuEditGoTo, New System.EventArgs)
                    If mnuBuildCompile.Enabled Then mnuBuildCompile_Click(mnuBuildCompile, New System.EventArgs)

                ' The help shortcuts have no Enabled check and always run.
                Case mnuHelpContents.Shortcut
                    mnuHelpContents_Click(mnuHelpContents, New System.EventArgs)

                Case mnuHelpIndex.Shortcut
                    mnuHelpIndex_Click(mnuHelpIndex, New System.EventArgs)

                Case mnuHelpSearch.Shortcut
                    mnuHelpSearch_Click(mnuHelpSearch, New System.EventArgs)

                ' F5 and Shift F5 respect the Start and Stop buttons' Enabled state, just as
                ' clicking them would.
                Case Shortcut.F5
                    If cmdStart.Enabled Then cmdStart_Click(cmdStart, New System.EventArgs)

                Case Shortcut.ShiftF5
                    If cmdStop.Enabled Then cmdStop_Click(cmdStop, New System.EventArgs)

            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sContext)
            ' FilterNativeException fills sContext, which is appended to the logged stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sContext, True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only for Escape, Tab, Return and the four arrow keys, and False for every other
    ''' key.
    ''' </summary>
    Private Function ProcessKey(ByVal key As Keys) As Boolean

        Select Case key
            Case Keys.Escape, Keys.Tab, Keys.Return, Keys.Left, Keys.Up, Keys.Right, Keys.Down
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' These signatures match AppendText, SetText and GetText so that Invoke can call them. SetText
    ''' reuses DelegateAppendText because it has the same parameters.
    ''' </summary>
    Private Delegate Sub DelegateAppendText(ByVal oTextBox As TextBox, ByVal sText As String)
    Private Delegate Function DelegateGetText(ByVal oTextBox As TextBox) As String

    ''' <summary>
    ''' New text is placed above the existing text, so the newest line comes first. When the
    ''' existing text is over 200,000 characters, it is cut to its first 190,000 before the new line
    ''' is added, which keeps the newest output. Text is dropped if the handle does not exist yet.
    ''' </summary>
    Friend Overloads Sub AppendText(ByVal oTextBox As System.Windows.Forms.TextBox, ByVal sText As String)

        Dim myDelegate As DelegateAppendText
        Dim sbTextData As New System.Text.StringBuilder

        'Make sure that the textbox exists before attempting to update it...
        If oTextBox.InvokeRequired Then
            myDelegate = AddressOf AppendText
            ' Invoke runs AppendText again on the UI thread, where InvokeRequired is False, so the
            ' else branch does the work.
            Invoke(myDelegate, New Object() {oTextBox, sText})
        Else
            If oTextBox.IsHandleCreated Then

                If oTextBox.Text.Length > 200000 Then oTextBox.Text = oTextBox.Text.Substring(0, 190000)
                sbTextData.Append(sText & vbNewLine)
                sbTextData.Append(oTextBox.Text)
                oTextBox.Text = sbTextData.ToString
                oTextBox.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the handle does not exist yet. On another thread, the result of
    ''' Invoke is converted to a String.
    ''' </summary>
    Friend Function GetText(ByVal oTextBox As System.Windows.Forms.TextBox) As String

        Dim myDelegate As DelegateGetText

        'Make sure that the textbox exists before attempting to update it...
        If oTextBox.InvokeRequired Then

            myDelegate = AddressOf GetText
            Return Invoke(myDelegate, New Object() {oTextBox})

        Else
            If oTextBox.IsHandleCreated Then
                Return oTextBox.Text
            Else
                Return ""
            End If
        End If

    End Function

    ''' <summary>
    ''' This replaces the whole text rather than adding to it. Input over 200,000 characters keeps
    ''' only its first 190,000; for example, 250,000 characters become 190,000.
    ''' </summary>
    Friend Sub SetText(ByVal oTextBox As System.Windows.Forms.TextBox, ByVal sText As String)

        Dim myDelegate As DelegateAppendText

        'Make sure that the textbox exists before attempting to update it...
        If oTextBox.InvokeRequired Then
            myDelegate = AddressOf SetText
            Invoke(myDelegate, New Object() {oTextBox, sText})
        Else
            If oTextBox.IsHandleCreated Then
                If sText.Length > 200000 Then sText = sText.Substring(0, 190000)
                oTextBox.Text = sText
                oTextBox.Refresh()
            End If
        End If

    End Sub

End Class
