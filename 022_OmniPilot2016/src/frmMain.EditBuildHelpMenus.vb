' Handles the main form's Edit, Build and Help menu commands, the script Start and Stop buttons,
' building-block insertion and the title-bar status timer. Edit commands forward directly to
' moTextEditorControl, Build commands go to SaveAndCompile and goIDE, and Help commands open one
' CHM file under AppPath. Starting and stopping a script drives two queues, goScriptQueueControl
' and goScriptQueueOTEvents, and switches the Compile, Start and Stop buttons and the editor's
' read-only flag together. The disabled Start button then acts as the running indicator that
' trmStatus_Tick reads. Every event handler uses the same filtered Catch that records native
' exception details before logging.
Option Explicit On

Imports System.IO
Imports DrasaDex.modLocalize
Imports DrasaDex.modOTError
Imports OTUtility2016
Imports OTUtility2016.modAppUtils
Imports OTOmniPilotLanguage2016._CMisc

Partial Public Class frmMain
    Inherits DrasaDex.frmBase

#Region " Windows Form Designer generated code "
#End Region

    ' *********************************************************************************
    ' Functions
    ' *********************************************************************************

    Private Sub mnuEditRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditRedo.Click
        Const sPROCEDURE As String = "mnuEditRedo_Click"
        Dim sNativeException As String = String.Empty

        ' This Try/Catch is the pattern repeated in every handler below. The When clause runs
        ' FilterNativeException while the faulting frame is still on the stack, so
        ' Marshal.GetExceptionPointers can still return the exception pointers. The text left in
        ' sNativeException is appended to the log. The Catch body runs only when the filter
        ' returns True. If it returns False, the exception is not handled here and goes on to
        ' whatever raised the event.
        Try
            ' Redo, like the other Edit commands below, is a single call to the editor control
            ' with no read-only or selection check here. Behaviour on an empty document or empty
            ' selection is whatever the control does.
            moTextEditorControl.Redo()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            ' In VB a Catch block loads the Err object from the caught exception, so Err.Number
            ' and Err.Description describe oException. The managed stack trace and the native
            ' section are joined so one log entry holds both.
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        Const sPROCEDURE As String = "mnuEditCut_Click"
        Dim sNativeException As String = String.Empty

        Try
            ' Cut, Copy, Paste and Delete each route a menu click to one editor method. Any change
            ' to clipboard or selection handling belongs in the control, not in these handlers.
            moTextEditorControl.CutText()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Const sPROCEDURE As String = "mnuEditCopy_Click"
        Dim sNativeException As String = String.Empty

        Try
            moTextEditorControl.CopyText()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Const sPROCEDURE As String = "mnuEditPaste_Click"
        Dim sNativeException As String = String.Empty

        Try
            moTextEditorControl.PasteText()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
        Const sPROCEDURE As String = "mnuEditDelete_Click"
        Dim sNativeException As String = String.Empty

        Try
            moTextEditorControl.Delete()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditComment.Click
        Const sPROCEDURE As String = "mnuEditComment_Click"
        Dim sNativeException As String = String.Empty

        Try
            ' Comment and Uncomment are a matched pair: AddCommentBlock and RemoveCommentBlock.
            ' This form chooses neither the marker nor the affected lines.
            moTextEditorControl.AddCommentBlock()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditUncomment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUncomment.Click
        Const sPROCEDURE As String = "mnuEditUncomment_Click"
        Dim sNativeException As String = String.Empty

        Try
            moTextEditorControl.RemoveCommentBlock()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditIncreaseIndent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditIncreaseIndent.Click
        Const sPROCEDURE As String = "mnuEditIncreaseIndent_Click"
        Dim sNativeException As String = String.Empty

        Try
            ' Increase and Decrease Indent likewise pass straight to the control's line-indent
            ' methods.
            moTextEditorControl.IncreaseLineIndent()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditDecreaseIndent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDecreaseIndent.Click
        Const sPROCEDURE As String = "mnuEditDecreaseIndent_Click"
        Dim sNativeException As String = String.Empty

        Try
            moTextEditorControl.DecreaseLineIndent()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        Const sPROCEDURE As String = "mnuEditSelectAll_Click"
        Dim sNativeException As String = String.Empty

        Try
            moTextEditorControl.SelectAll()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuEditGoTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditGoTo.Click
        Const sPROCEDURE As String = "mnuEditGoTo_Click"
        Dim sInput As String
        ' lNewLine first holds the 1-based default offered in the prompt, and later the 0-based
        ' line the caret moves to.
        Dim lNewLine As Integer
        Dim lTotalLineCount As Integer
        Dim sNativeException As String = String.Empty

        Try
            'UPGRADE_WARNING: Editor.TextEditorControlBase property moTextEditorControl.Document.ReadOnly has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="023"'
            If moTextEditorControl.IsReadOnly Then Exit Sub

            ' The total line count feeds both the range shown in the prompt and the upper clamp
            ' below.
            lTotalLineCount = moTextEditorControl.Document.TotalNumberOfLines
            lNewLine = moTextEditorControl.ActiveTextAreaControl.Caret.Line + 1

            ' TL substitutes the count for %1, so a 40-line document prompts "Line number (1 -
            ' 40)" with the current line pre-filled.
            sInput = InputBox(TL("Line number (1 - %1)", lTotalLineCount), TL("Go To Line"), lNewLine.ToString)
            ' InputBox returns an empty string when the user cancels or clears the box, so both
            ' end the command without moving the caret.
            If sInput.Length <= 0 Then Exit Sub
            ' IsNumeric rejects text such as "abc" before CInt gets a chance to throw on it.
            If Not IsNumeric(sInput) Then
                MsgBox("You must enter a numeric value!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Converts back to 0-based: "12" becomes 11. CInt rounds halves to even, so "2.5"
            ' gives 2 and then 1. A number beyond the Integer range throws OverflowException here,
            ' which lands in the Catch below.
            lNewLine = CInt(sInput) - 1
            If CSng(sInput) < 0 Then
                lNewLine = 0
            ElseIf CSng(sInput) > lTotalLineCount - 1 Then
                lNewLine = lTotalLineCount - 1
            End If

            ' Focus comes first so the caret moves in the control that has input focus. The
            ' selection is cleared before the caret moves, so no earlier highlight remains after
            ' the jump. ScrollToCaret then brings the new line into view; the caret could
            ' otherwise sit off screen.
            moTextEditorControl.Focus()
            moTextEditorControl.ActiveTextAreaControl.SelectionManager.ClearSelection()
            moTextEditorControl.ActiveTextAreaControl.Caret.Line = lNewLine
            moTextEditorControl.ActiveTextAreaControl.ScrollToCaret()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuBuild_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBuild.Popup
        Const sPROCEDURE As String = "mnuBuild_Popup"
        Dim bEnable As Boolean

        Dim sNativeException As String = String.Empty

        Try

            ' Build items are enabled only when no control queue exists or it is not running.
            ' Every item in mnuBuild gets the same state, so an item later added to that menu is
            ' also disabled during a run.
            bEnable = (goScriptQueueControl Is Nothing OrElse Not goScriptQueueControl.Running)

            Dim oMenu As MenuItem
            For Each oMenu In mnuBuild.MenuItems
                oMenu.Enabled = bEnable
            Next

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves the Build menu item, the popup menu item and the Compile button, so all
    ''' three run the identical SaveAndCompile call.
    ''' </summary>
    Private Sub mnuBuildCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBuildCompile.Click, mnuPopupCompile.Click, cmdCompile.Click
        Const sPROCEDURE As String = "mnuBuildCompile_Click"
        Dim sNativeException As String = String.Empty

        Try
            SaveAndCompile(True, "")

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuBuildSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBuildSettings.Click
        Const sPROCEDURE As String = "mnuBuildSettings_Click"
        Dim sNativeException As String = String.Empty

        Try
            ' The build settings dialog is owned by goIDE; this form only opens it.
            goIDE.ShowBuildSettings()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        Const sPROCEDURE As String = "mnuHelpContents_Click"
        Dim sNativeException As String = String.Empty

        Try
            ' Contents, Index and Search open the same CHM path, AppPath plus
            ' \Manuals\OmniPilot_Help.chm, each at a different help pane.
            CHTMLHelp.DisplayContents(Me, AppPath & "\Manuals\OmniPilot_Help.chm")

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        Const sPROCEDURE As String = "mnuHelpIndex_Click"
        Dim sNativeException As String = String.Empty

        Try
            CHTMLHelp.DisplayIndex(Me, AppPath & "\Manuals\OmniPilot_Help.chm")

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSearch.Click
        Const sPROCEDURE As String = "mnuHelpSearch_Click"
        Dim sNativeException As String = String.Empty

        Try
            CHTMLHelp.DisplaySearch(Me, AppPath & "\Manuals\OmniPilot_Help.chm")

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Const sPROCEDURE As String = "mnuHelpAbout_Click"
        Dim sNativeException As String = String.Empty

        Try
            ' ShowDialog blocks until the About box closes. A form shown modally is not disposed
            ' when closed, which is why Dispose follows.
            Dim oAboutForm As New frmAbout()

            oAboutForm.ShowDialog(Me)
            oAboutForm.Dispose()

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try of its own, so exceptions from LoadCode or the editor go back to the caller.
    ''' </summary>
    Private Sub DisplaySelection(ByVal oNode As TreeNode)
        ' A node counts as a file only if its text has a dot after the first character. "Main.vb"
        ' passes, while "Scripts" (no dot) and ".vb" (dot at index 0) do not. For non-file nodes,
        ' the editor is blanked and made read-only, and msCode and msFileName are cleared, leaving
        ' no file tied to the editor.
        If oNode Is Nothing OrElse oNode.Text.Length <= 0 OrElse oNode.Text.IndexOf("."c) <= 0 Then
            'UPGRADE_WARNING: Editor.TextEditorControlBase property moTextEditorControl.Document.ReadOnly has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="023"'
            moTextEditorControl.IsReadOnly = True
            moTextEditorControl.NewFile()
            msCode = ""
            msFileName = ""
        Else
            Dim bEnable As Boolean
            bEnable = True
            ' While the control queue is running, the read-only flag is left as it is.
            ' cmdStart_Click set it to True, so a file opened during a run stays read-only.
            If Not goScriptQueueControl Is Nothing AndAlso goScriptQueueControl.Running Then
                bEnable = False
            End If
            If bEnable Then
                'UPGRADE_WARNING: Editor.TextEditorControlBase property moTextEditorControl.Document.ReadOnly has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="023"'
                moTextEditorControl.IsReadOnly = False
            End If
            ' Builds AppPath\VBA\<parent node text>\<node text>; "Main.vb" under "Scripts" gives
            ' AppPath\VBA\Scripts\Main.vb. It reads oNode.Parent, so a file node is expected to
            ' sit under a folder node.
            msFileName = AppPath & "\VBA\" & oNode.Parent.Text & "\" & oNode.Text
            LoadCode(msFileName)
        End If
    End Sub

    Private Sub txtBuild_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuild.DoubleClick
        Const sPROCEDURE As String = "txtBuild_DoubleClick"
        Dim sNativeException As String = String.Empty

        Try
            ' Both the build output box and the runtime errors box hand themselves to the shared
            ' ProcessErrorLine.
            ProcessErrorLine(txtBuild)

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub txtRuntimeErrors_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRuntimeErrors.DoubleClick
        Const sPROCEDURE As String = "txtRuntimeErrors_DoubleClick"
        Dim sNativeException As String = String.Empty

        Try
            ProcessErrorLine(txtRuntimeErrors)

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Const sPROCEDURE As String = "cmdStart_Click"
        Dim sNativeException As String = String.Empty

        Try

            ' A run needs an active file that is set and still exists on disk. Otherwise the user
            ' is told how to set one and nothing starts.
            If msActiveFile.Length = 0 OrElse Not File.Exists(msActiveFile) Then
                MsgBox(TL("No active script has been specified!\n\nSelect the script you want to run, and click File->Set as Active"), MsgBoxStyle.Exclamation, TL("No Active script!"))
                Exit Sub
            End If

            ' goIDE.StartScript runs before the save and compile. The run proceeds only if goIDE
            ' then reports Compiled; otherwise no button, editor or queue state changes.
            Call goIDE.StartScript()
            SaveAndCompile(True, "")
            If Not goIDE Is Nothing AndAlso goIDE.Compiled Then
                SwitchToTab(enuSwitchToTab.enuActions)
                msFileName = msActiveFile
                AddFileToTree(msFileName, False, True)

                ' Compile and Start are turned off and Stop on. cmdStart.Enabled = False is also
                ' what trmStatus_Tick treats as "running", and cmdStop_Click undoes these three
                ' states.
                cmdCompile.Enabled = False
                cmdStart.Enabled = False
                cmdStop.Enabled = True
                'UPGRADE_WARNING: Editor.TextEditorControlBase property moTextEditorControl.Document.ReadOnly has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="023"'
                moTextEditorControl.IsReadOnly = True

                ' Order matters here. VBA is initialised, then both queues are cleared so nothing
                ' left from an earlier run is processed, then OnStart is called on the control
                ' queue. Only after that are the queues started with the same active file, the
                ' OTEvents queue first.
                goIDE.InitializeVBA()
                goScriptQueueControl.ClearQueue()
                goScriptQueueOTEvents.ClearQueue()
                goScriptQueueControl.OnStart()
                'Make 2 calls... one to the OTEvents process and the other to
                'the OmniPilot process.

                Call CUtil.LogActionOP(TL("Starting OmniPilot Script: %1", Path.GetFileName(msActiveFile)), enuLogImportance.enuInfo)
                goScriptQueueOTEvents.StartScript(msActiveFile)
                goScriptQueueControl.StartScript(msActiveFile)


            End If

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Const sPROCEDURE As String = "cmdStop_Click"
        Dim sNativeException As String = String.Empty

        Dim hWnd As IntPtr

        Try

            ' Stop is disabled before anything else so a second click cannot begin another stop
            ' while this one is in progress. It is not re-enabled here.
            cmdStop.Enabled = False

            Try
                Call CUtil.LogActionOP(TL("Stopping OmniPilot Script") & vbNewLine, enuLogImportance.enuInfo)
                ' The control queue is stopped with this form's window handle. The OTEvents queue
                ' receives hWnd, which is never assigned and so holds IntPtr.Zero.
                Call goScriptQueueControl.StopScript(True, Me.Handle)
                Call goScriptQueueOTEvents.StopScript(False, hWnd)
                ' Success is logged only when both queues report ThreadStopped; And evaluates both
                ' sides. Any other combination logs a warning, but the buttons are restored either
                ' way.
                If goScriptQueueOTEvents.ThreadStopped = True And goScriptQueueControl.ThreadStopped = True Then
                    Call CUtil.LogActionOP(TL("Script stopped."), enuLogImportance.enuInfo)
                Else
                    Call CUtil.LogActionOP(TL("Failed to stop the script."), enuLogImportance.enuWarning)
                End If
            Finally
                ' The Finally block restores Compile, Start and editability even if a stop call
                ' throws. The exception then reaches the outer Catch after these lines run.
                cmdCompile.Enabled = True
                cmdStart.Enabled = True
                'UPGRADE_WARNING: Editor.TextEditorControlBase property moTextEditorControl.Document.ReadOnly has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="023"'
                moTextEditorControl.IsReadOnly = False

            End Try

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Const sPROCEDURE As String = "cmdInsert_Click"
        Dim sNativeException As String = String.Empty

        Try
            ' The Insert button and the control's InsertSelectedBlock event both call
            ' InsertBuildingBlock with the control's current InsertText, so the two paths insert
            ' the same text.
            Call InsertBuildingBlock(ctlFormulaBuildingBlocks1.InsertText)


        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub ctlFormulaBuildingBlocks1_InsertSelectedBlock(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlFormulaBuildingBlocks1.InsertSelectedBlock
        Const sPROCEDURE As String = "ctlFormulaBuildingBlocks1_InsertSelectedBlock"
        Dim sNativeException As String = String.Empty

        Try
            Call InsertBuildingBlock(ctlFormulaBuildingBlocks1.InsertText)

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub ctlFormulaBuildingBlocks1_CategoryChanged(ByVal sNewCategory As String) Handles ctlFormulaBuildingBlocks1.CategoryChanged
        Const sPROCEDURE As String = "ctlFormulaBuildingBlocks1_CategoryChanged"
        Dim sNativeException As String = String.Empty

        Try
            ' Each category change calls CheckColumnSettings with True on the building-blocks
            ' control.
            Call ctlFormulaBuildingBlocks1.CheckColumnSettings(True)

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub chkInsertParams_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInsertParams.CheckedChanged
        Const sPROCEDURE As String = "chkInsertParams_CheckedChanged"
        Dim sNativeException As String = String.Empty

        Try
            ' Copies the checkbox state into the control's InsertParameters on every change,
            ' keeping the two in step.
            ctlFormulaBuildingBlocks1.InsertParameters = chkInsertParams.Checked

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

    Private Sub trmStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trmStatus.Tick
        Const sPROCEDURE As String = "trmStatus_Tick"
        Dim sNativeException As String = String.Empty

        Try
            ' A run is inferred from a disabled Start button plus an existing OTEvents queue. When
            ' either is missing, the title falls back to plain "OmniPilot".
            If Not cmdStart.Enabled AndAlso Not goScriptQueueOTEvents Is Nothing Then

                ' The queue count is shown only above 5. For active file Foo.vb with 8 queued
                ' items, the title is "OmniPilot (Running: Foo) (8)"; with 5 or fewer, it is
                ' "OmniPilot (Running: Foo)".
                If goScriptQueueOTEvents.Count > 5 Then
                    Me.Text = "OmniPilot (Running: " & System.IO.Path.GetFileNameWithoutExtension(msActiveFile) & ") (" & goScriptQueueOTEvents.Count & ")"
                Else
                    Me.Text = "OmniPilot (Running: " & System.IO.Path.GetFileNameWithoutExtension(msActiveFile) & ")"

                End If
            Else

                Me.Text = "OmniPilot"

            End If

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeException)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, True)
        End Try
    End Sub

End Class
