' Runs the main editor form's startup, shutdown, exit and thread-exception handling, plus its
' tree, File menu and Edit menu handlers. Load checks authorization and a single-instance mutex,
' then prepares folders, lists script files and builds the two script queues and the IDE over
' them. It compiles everything and only then enables Start, taking command-line arguments in two
' passes around that work. Closing stops both queues, saves code and UI and detaches the log
' panes. The menu handlers share msFileName, msCode, mbDirty and the editor control, and most of
' them call SaveCode(False) before they change the selection or the file.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Threading
Imports DrasaDex
Imports OTOmniPilotLanguage2016._CMisc
Imports OTUtility2016
Imports OTVBA2016

Imports Editor

Partial Public Class frmMain
    Inherits DrasaDex.frmBase

    ''' <summary>
    ''' Order matters: the error log and exit handlers come first so later failures are recorded.
    ''' Authorization is checked before the mutex is taken. Files and folders are prepared before
    ''' Initialize and CompileAll, and the /start argument is handled last, once a compiled script
    ''' can be started.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const sFUNCTION_NAME As String = "frmMain_Load"
        Dim sNativeStack As String = String.Empty
        Dim asScriptFiles() As String
        Dim fhHandle As System.IntPtr
        Dim bCreatedNew As Boolean
        Dim oSecurity As CSecurity

        Try
            ' Sets up error logging under the application folder before anything that could throw,
            ' so the catch at the end has somewhere to write.
            InitError(AppPath, gsLOGNAME)
            AddHandler Application.ApplicationExit, AddressOf Me.OnApplicationExit
            AddHandler Application.ThreadException, AddressOf OnThreadException

            'Check whether the user is allowed to run OmniPilot (security settings)
            oSecurity = New CSecurity()

            ' End ends the process at once without closing the form normally, so no
            ' Closing-handler save runs for an unauthorized user.
            If Not oSecurity.AuthorizedPro Then
                MsgBox(TL("You're not authorized to run OmniPilot. Make sure you're registered for OmniTrader Professional!"), MsgBoxStyle.Exclamation, TL("Not authorized"))
                End
            End If

            CreateLogHeader(oSecurity.UserName, oSecurity.CustomerNumber)

            ' The named mutex is kept in a field so it stays held for as long as this instance
            ' runs; bCreatedNew comes back False when another process already owns a mutex of that
            ' name.
            moSingleApp = New Mutex(True, "MUTEX: OmniPilot 2016", bCreatedNew)

            ' Closing here leaves goScriptQueueControl as Nothing, so frmMain_Closing returns at
            ' once without stopping queues or saving.
            If Not bCreatedNew Then
                MsgBox(TL("Another instance of OmniPilot is still running!\nPlease close it before starting another instance of OmniPilot."), MsgBoxStyle.Exclamation, TL("Can't start OmniPilot"))
                Me.Close()
                Exit Sub
            End If

            ' Marks the start of a session in the action log, after the single-instance check, so
            ' a refused second instance never logs a start line.
            CUtil.LogActionOP(TL("----- Starting OmniPilot -------------------------------------------------------------------"), enuLogImportance.Normal)

            ' Makes sure the Temp folder under the script folder exists before Initialize and
            ' compilation run.
            If Not System.IO.Directory.Exists(AppPath() & "\VBA\OmniPilot\Temp") Then
                System.IO.Directory.CreateDirectory(AppPath() & "\VBA\OmniPilot\Temp")
            End If

            ' Look for command line arguments
            If ProcessCommandLineArguments(True) Then Exit Sub

            ' Runs after the first command-line pass and before Initialize, so a refused or
            ' help-only start never touches the script files.
            ReplaceScriptFiles()

            ' Initialize runs before the script list is read and the queues and IDE are built.
            Call Initialize()

            ' If the script folder is empty, an empty OmniPilot.txt is created and the list is
            ' read again, so SetFiles always gets at least one file and that new file becomes the
            ' active one.
            asScriptFiles = CIDE.GetScriptFiles(enumVBAScriptType.enuOmniPilot)
            If asScriptFiles.Length = 0 Then
                Dim f As System.IO.FileStream = IO.File.Create(AppPath() & "\VBA\OmniPilot\OmniPilot.txt")
                f.Close()

                asScriptFiles = CIDE.GetScriptFiles(enumVBAScriptType.enuOmniPilot)

                msActiveFile = AppPath() & "\VBA\OmniPilot\OmniPilot.txt"
            End If
            SetFiles(asScriptFiles)

            ' Set Handles
            fhHandle = txtDebug.Handle
            ' Reading Handle forces each text box to create its native window before the panes are
            ' handed to action logging, which writes into them.
            fhHandle = txtRuntimeErrors.Handle
            CUtil.SetActionLogging(txtDebug, txtRuntimeErrors)

            ' Two queues are built: one given the startup and timer event names, the other the
            ' signal, order and alert event names. The IDE below gets both, and Closing stops them
            ' separately.
            goScriptQueueControl = New CScriptQueue("OnStartup, OnTime, OnEvery")
            goScriptQueueOTEvents = New CScriptQueue("OnSignal, OnOrder, OnAlert")

            goIDE = New CIDEOuterloop(Me, moUserControl, goScriptQueueControl, goScriptQueueOTEvents)
            goShutdownDetection = New COTShutdownDection()

            goIDE.CompileAll()

            ' Start stays disabled unless the whole compile succeeded.
            If goIDE.Compiled Then
                Me.cmdStart.Enabled = True
            End If

            ' Second pass: it handles /start and may start the script at once, so it runs only
            ' after compilation. Its return value is not needed because nothing follows.
            ProcessCommandLineArguments(False)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' Only exceptions for which FilterNativeException returns True are caught here; the
            ' filter also fills sNativeStack, which is added to the logged stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the caller should stop. With bFirst True it rejects unknown arguments and
    ''' shows help; with bFirst False it handles /start. Unknown arguments end startup in the first
    ''' pass, so in practice the second pass only meets valid ones.
    ''' </summary>
    Private Function ProcessCommandLineArguments(ByVal bFirst As Boolean) As Boolean
        Dim Commands As CCommandLineArguments
        Dim sStart As String
        Dim sInvalid As String
        Dim osHelp As String

        ' Each call builds and parses a fresh parser, so both passes see the same arguments.
        Commands = New CCommandLineArguments

        Commands.AddArgument("start", True)
        Commands.AddArgument("help", True)
        Commands.AddArgument("?", True)

        ' Parse puts the first unrecognized argument in sInvalid, and it is shown in the message.
        If Not Commands.Parse(True, sInvalid) Then
            MsgBox(TL("Invalid command line arguments. '%1' is not recognized!", sInvalid), MsgBoxStyle.Exclamation, TL("Invalid Arguments"))
            Me.Close()
            ProcessCommandLineArguments = True
            Exit Function
        Else
            ' Help and /? are honored only in the first pass, before any initialization.
            If bFirst Then
                If Commands.Match("help") Or Commands.Match("?") Then
                    osHelp = Path.GetFileNameWithoutExtension(Application.ExecutablePath) & " /path [filename]" & vbCrLf & vbCrLf
                    osHelp &= TL("/start [filename]" & vbTab & "Starts the specified file.") & vbCrLf
                    osHelp &= TL("/?" & vbTab & vbTab & "Brings up this window.")
                    MsgBox(osHelp)
                    Me.Close()
                    ProcessCommandLineArguments = True
                    Exit Function
                End If
            Else
                If Commands.Match("start", sStart) Then
                    ' A bare /start with no file name shows a message but does not close the form.
                    If sStart.Length = 0 Then
                        MsgBox(TL("No file specified for the 'start' command line argument!"), MsgBoxStyle.Exclamation, TL("Missing filename"))
                        ProcessCommandLineArguments = True
                        Exit Function
                    Else
                        ' The name is trimmed, placed in the script folder and given .txt if it
                        ' lacks it; the compare ignores case, so "/start Daily" becomes
                        ' ...\VBA<dir>\Daily.txt while "Daily.TXT" is kept as written.
                        sStart = AppPath() & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.enuOmniPilot, "") & "\" & sStart.Trim
                        If StrComp(Path.GetExtension(sStart), ".txt", CompareMethod.Text) <> 0 Then
                            sStart &= ".txt"
                        End If

                        If Not File.Exists(sStart) Then
                            MsgBox(TL("File '%1' is not found!", sStart), MsgBoxStyle.Exclamation, TL("Invalid Start file specified"))
                            ProcessCommandLineArguments = True
                            Exit Function
                        End If

                        ' Even when the file exists, SetActiveFile can still refuse it; the same
                        ' "not found" message is shown then.
                        If Not SetActiveFile(sStart) Then
                            MsgBox(TL("File '%1' is not found!", sStart), MsgBoxStyle.Exclamation, TL("Invalid Start file specified"))
                            ProcessCommandLineArguments = True
                            Exit Function
                        Else
                            ' Calls the Start button handler directly with no event args, the same
                            ' as the user clicking Start.
                            cmdStart_Click(Me, Nothing)
                            ProcessCommandLineArguments = True
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Shuts down in this order: stop both queues, log whether they stopped, save code and UI,
    ''' release the ini, then detach logging from the text boxes while they still exist.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Const sFUNCTION_NAME As String = "frmMain_Closing"
        Dim sNativeStack As String = String.Empty
        Dim hWnd As IntPtr

        Try
            ' goScriptQueueControl is Nothing when Load ended early (second instance, help, bad
            ' arguments), so there is nothing to stop or save.
            If goScriptQueueControl Is Nothing Then Exit Sub
            ' Disabling Start and Stop first keeps the user from restarting a script while the
            ' queues are being stopped.
            cmdStart.Enabled = False
            cmdStop.Enabled = False

            CUtil.LogActionOP(TL("Stopping OmniPilot Script") & vbCrLf, enuLogImportance.Normal)

            ' The event queue gets True and the form's handle; the control queue gets False and
            ' hWnd, which is never assigned and so is IntPtr.Zero.
            goScriptQueueOTEvents.StopScript(True, Me.Handle)
            goScriptQueueControl.StopScript(False, hWnd)

            ' Both ThreadStopped flags must be True for the stop to be logged as successful;
            ' otherwise a high-importance line is logged and closing goes on anyway.
            If goScriptQueueOTEvents.ThreadStopped And goScriptQueueControl.ThreadStopped Then
                CUtil.LogActionOP(TL("Script stopped."), enuLogImportance.Normal)
            Else
                CUtil.LogActionOP(TL("Failed to stop the script."), enuLogImportance.High)
            End If

            SaveCode(False)
            SaveUI()

            DisposeIni()

            CUtil.LogActionOP(TL("----- Exiting OmniPilot --------------------------------------------------------------------") & vbCrLf, enuLogImportance.Normal)

            ' Passing Nothing detaches logging from the debug and runtime-error panes before the
            ' form's controls go away.
            CUtil.SetActionLogging(Nothing, Nothing)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on Application.ApplicationExit, registered in Load. It runs whether or not the form
    ''' closed through frmMain_Closing, and when errors were logged it starts the external log
    ''' checker on gsLOGNAME.
    ''' </summary>
    Private Sub OnApplicationExit(ByVal sender As Object, ByVal e As System.EventArgs)
        Const sFUNCTION_NAME As String = "OnApplicationExit"
        Dim sNativeStack As String = String.Empty

        Try
            ' If not closed thru closing check if errors need to be checked by vallelio
            If AnyErrorsOccurred() Then
                ' Shell does not wait (Wait is False), so exit goes on while VALLELIO reads the log.
                Shell(AppPath() & "\VALLELIO.exe /LogFile:" & gsLOGNAME, AppWinStyle.NormalFocus, False, -1)
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' Same native-aware catch as elsewhere; logging here happens during exit.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles exceptions that reach Application.ThreadException, so they are logged instead of
    ''' ending the app. The full exception goes to the error log, and only the text of the innermost
    ''' exception goes to the runtime-errors pane.
    ''' </summary>
    Private Sub OnThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Const sFUNCTION_NAME As String = "OnThreadException"
        Dim sNativeStack As String = String.Empty
        Dim sMsg As String

        Try
            sMsg = CExceptionBase.GetInnerException(e.Exception).ToString

            LogError(e.Exception, 0, "", True)
            CUtil.LogRuntimeErrors(sMsg)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' The current code is saved before DisplaySelection loads the new node, so edits to the old
    ''' file are kept. The time is stored for the MouseMove handler.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Const sFUNCTION_NAME As String = "TreeView1_AfterSelect"
        Dim sNativeStack As String = String.Empty

        Try
            SaveCode(False)
            DisplaySelection(e.Node)
            mdAfterSelect = Now
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub TreeView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseMove
        Const sFUNCTION_NAME As String = "TreeView1_MouseMove"
        Dim sNativeStack As String = String.Empty

        Try
            ' A mouse move within 100 ms of a selection moves focus to the editor once, and the
            ' stamp is then pushed back. Example: selected at t=0, move at t=50 gives 50 < 100, so
            ' focus moves and the stamp becomes -150; a move at t=60 gives 60 < -50, false, so
            ' nothing happens.
            If Now < mdAfterSelect.AddMilliseconds(100) Then
                mdAfterSelect = Now.AddMilliseconds(-200)
                moTextEditorControl.Focus()
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Const sFUNCTION_NAME As String = "TreeView1_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            ' On a right click the node under the pointer is selected first, so the context menu
            ' acts on that node and not on the one selected before.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
                mnuPopup.Show(TreeView1, New System.Drawing.Point(e.X, e.Y))
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Idle means there is no control queue yet or it is not running. Commands that change or act
    ''' on a file also need a loaded file name. New and Set Active need only idle.
    ''' </summary>
    Private Sub mnuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.Popup
        Const sFUNCTION_NAME As String = "mnuFile_Popup"
        Dim sNativeStack As String = String.Empty
        Dim iRunScriptQueueState As Integer
        Dim bIdle As Boolean
        Dim bFileValid As Boolean

        Try
            If Not goScriptQueueControl Is Nothing AndAlso goScriptQueueControl.Running Then iRunScriptQueueState = 0 Else iRunScriptQueueState = 1
            bIdle = (iRunScriptQueueState = 1)
            bFileValid = (msFileName.Length > 0)

            mnuFileDelete.Enabled = bIdle And bFileValid
            mnuFilePrint.Enabled = bIdle And bFileValid
            mnuFileSave.Enabled = bIdle And bFileValid
            mnuFileSaveAs.Enabled = bIdle And bFileValid

            mnuFileNew.Enabled = bIdle
            mnuFileSetActive.Enabled = bIdle
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same idle and file tests as the File menu, with two differences: Set Active also needs a
    ''' loaded file, and Print needs only a file, so it works while a script runs.
    ''' </summary>
    Private Sub mnuPopup_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup.Popup
        Const sFUNCTION_NAME As String = "mnuPopup_Popup"
        Dim sNativeStack As String = String.Empty
        Dim iRunScriptQueueState As Integer
        Dim bIdle As Boolean
        Dim bFileValid As Boolean

        Try
            If Not goScriptQueueControl Is Nothing AndAlso goScriptQueueControl.Running Then iRunScriptQueueState = 0 Else iRunScriptQueueState = 1
            bIdle = (iRunScriptQueueState = 1)
            bFileValid = (msFileName.Length > 0)

            mnuPopupCompile.Enabled = bIdle

            mnuPopupNew.Enabled = bIdle
            mnuPopupSetActive.Enabled = bIdle And bFileValid

            mnuPopupDelete.Enabled = bIdle And bFileValid
            mnuPopupPrint.Enabled = bFileValid
            mnuPopupSave.Enabled = bIdle And bFileValid
            mnuPopupSaveAs.Enabled = bIdle And bFileValid
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Const sFUNCTION_NAME As String = "mnuFileExit_Click"
        Dim sNativeStack As String = String.Empty

        Try
            ' Closing the form leads to frmMain_Closing, which stops the scripts and saves.
            Me.Close()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the file of the selected tree node. Root nodes have no parent and are refused,
    ''' because the path is built as AppPath\VBA\&lt;parent text&gt;\&lt;node text&gt;. The name and
    ''' code fields are cleared and the editor emptied before the file is removed.
    ''' </summary>
    Private Sub mnuFileDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileDelete.Click, mnuPopupDelete.Click
        Const sFUNCTION_NAME As String = "mnuFileDelete_Click"
        Dim sNativeStack As String = String.Empty
        Dim iAnswer As DialogResult
        Dim sScriptPath As String
        Dim sScriptName As String
        Dim sFullNameAndPath As String

        Try
            ' Saves pending edits before the confirmation, so if the user cancels nothing typed is
            ' lost.
            Call SaveCode(False)

            If TreeView1.SelectedNode Is Nothing Then
                MessageBox.Show(TL("Select a file to delete"), TL("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            ElseIf TreeView1.SelectedNode.Parent Is Nothing Then
                MessageBox.Show(TL("Select a valid file to be deleted"), TL("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            sScriptName = TreeView1.SelectedNode.Text
            sScriptPath = TreeView1.SelectedNode.Parent.Text

            sFullNameAndPath = AppPath() & "\VBA" & "\" & sScriptPath & "\" & sScriptName

            iAnswer = MessageBox.Show(TL("Are you sure you want to delete '%1'?", sScriptName), TL("File Delete"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If iAnswer <> Windows.Forms.DialogResult.OK Then Exit Sub

            ' Clearing these makes the form hold no loaded file after the delete, which also
            ' disables the file-only menu items.
            msFileName = ""
            msCode = ""

            goMouse.Busy()

            Call RemoveFileFromTree(sFullNameAndPath)

            moTextEditorControl.NewFile()
            Call DeleteFile(sFullNameAndPath)

            ' mbDirty is set after the delete and the selection is redisplayed with whatever node
            ' the tree now has selected.
            mbDirty = True

            Me.DisplaySelection(TreeView1.SelectedNode)

            goMouse.Done()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Also handles tree double-click. It uses msFileName, the file now loaded in the editor, not
    ''' the node under the pointer, and its return value is ignored.
    ''' </summary>
    Private Sub mnuFileSetActive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSetActive.Click, mnuPopupSetActive.Click, TreeView1.DoubleClick
        Const sFUNCTION_NAME As String = "mnuFileSetActive_Click"
        Dim sNativeStack As String = String.Empty

        Try
            SetActiveFile(msFileName)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub


    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click, mnuPopupPrint.Click
        Const sFUNCTION_NAME As String = "mnuFilePrint_Click"
        Dim sNativeStack As String = String.Empty
        Dim oPrint As CPrintText
        Dim sFile As String

        Try
            oPrint = New CPrintText()

            ' Prints under the parent folder plus the file name, e.g.
            ' C:\App\VBA\OmniPilot\Test.txt gives "OmniPilot\Test.txt". The text printed is the
            ' editor's current text, saved or not.
            sFile = (Path.GetFileName(Path.GetDirectoryName(msFileName)) & "\" & Path.GetFileName(msFileName))

            oPrint.ProductName = "OmniPilot"
            oPrint.Print(sFile, "", moTextEditorControl.Text)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current code before CreateNewFile replaces what the editor shows.
    ''' </summary>
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click, mnuPopupNew.Click
        Const sFUNCTION_NAME As String = "mnuFileNew_Click"
        Dim sNativeStack As String = String.Empty

        Try
            SaveCode(False)
            CreateNewFile()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click, mnuPopupSaveAs.Click
        Const sFUNCTION_NAME As String = "mnuFileSaveAs_Click"
        Dim sNativeStack As String = String.Empty
        Dim sPreviousData As String

        Try
            ' GetCurrentText gets the edits not yet saved; they are written into the new file, or
            ' put back if CreateNewFile fails.
            sPreviousData = moTextEditorControl.GetCurrentText

            ' The last loaded code is put back into the editor while the new file is created. The
            ' edited text then goes into the new file. If CreateNewFile returns False, the edited
            ' text is put back into the editor.
            moTextEditorControl.Text = msCode

            If CreateNewFile() Then
                moTextEditorControl.Text = sPreviousData
                ' Writes the edited text to the newly created file, which CreateNewFile has
                ' presumably made current.
                Call SaveCode(True)
                mbDirty = True
            Else
                moTextEditorControl.Text = sPreviousData
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click, mnuPopupSave.Click
        Const sFUNCTION_NAME As String = "mnuFileSave_Click"
        Dim sNativeStack As String = String.Empty

        Try
            ' Passes True, as Save As does, while the saves on selection change, New, Delete and
            ' closing pass False.
            SaveCode(True)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' First every Edit item is set from one base rule: the editor is writable and a file is
    ''' loaded. Then Undo, Redo, Cut, Copy, Paste and Delete are narrowed further. Example: writable
    ''' file with no selection and text on the clipboard gives Paste on, Cut, Copy and Delete off,
    ''' and any other items on.
    ''' </summary>
    Private Sub mnuEdit_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit.Popup
        Const sFUNCTION_NAME As String = "mnuEdit_Popup"
        Dim sNativeStack As String = String.Empty
        Dim bIsClipboard As Boolean
        Dim bFileValid As Boolean
        Dim bSomethingSelected As Boolean
        Dim bNotReadOnly As Boolean
        Dim iData As IDataObject
        Dim oMenuItem As MenuItem

        Try
            bFileValid = (msFileName.Length > 0)
            bSomethingSelected = moTextEditorControl.ActiveTextAreaControl.SelectionManager.HasSomethingSelected
            bNotReadOnly = Not moTextEditorControl.IsReadOnly
            iData = Clipboard.GetDataObject()

            ' GetDataObject can return Nothing, so the short-circuit AndAlso prevents calling
            ' GetDataPresent on it.
            bIsClipboard = Not iData Is Nothing AndAlso iData.GetDataPresent(DataFormats.Text)

            For Each oMenuItem In mnuEdit.MenuItems
                oMenuItem.Enabled = (bNotReadOnly And bFileValid)
            Next oMenuItem

            mnuEditUndo.Enabled = (bNotReadOnly And bFileValid) AndAlso moTextEditorControl.Document.UndoStack.CanUndo
            mnuEditRedo.Enabled = (bNotReadOnly And bFileValid) AndAlso moTextEditorControl.Document.UndoStack.CanRedo

            mnuEditCut.Enabled = (bNotReadOnly And bFileValid) AndAlso bSomethingSelected
            mnuEditCopy.Enabled = (bNotReadOnly And bFileValid) AndAlso bSomethingSelected
            mnuEditPaste.Enabled = (bNotReadOnly And bFileValid) AndAlso bIsClipboard
            mnuEditDelete.Enabled = (bNotReadOnly And bFileValid) AndAlso bSomethingSelected
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
        Const sFUNCTION_NAME As String = "mnuEditUndo_Click"
        Dim sNativeStack As String = String.Empty

        Try
            ' Undoes on the editor's own undo stack; the Edit menu enables this item only when
            ' that stack reports CanUndo.
            moTextEditorControl.Undo()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub


End Class
