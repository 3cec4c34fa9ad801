' Handles the main form's log-level menus, its output panes, the script file tree, error-line
' navigation, saving and compiling scripts, and start-up of error logging. Each log menu click
' updates one of two level fields and calls SetLogImportanceMenu, which resets the checkmarks and
' writes both levels to the INI table. SetFiles fills the tree under a root node.
' SelectFirstAvailableScript and DisplayActiveFileImage then match tree nodes against
' msActiveFile. LoadCode stores the loaded text in msCode, and SaveCode compares the editor
' against it to decide whether to write. Any save sets mbDirty, and only SetFiles or a full
' compile in SaveAndCompile clears it.
Option Strict On

#Region " Imports "

Imports System.Reflection
Imports System.Runtime.InteropServices

Imports DrasaDex.modOTError
Imports DrasaDex.modOTFrmMainUtils
Imports DrasaDex.modMain
Imports DrasaDex.modLocalize
Imports DrasaDex.modForm

Imports OTUtility2016.CUtil
Imports OTUtility2016.modFile
Imports OTUtility2016.modAppUtils
Imports OTUtility2016.modUtility
Imports OTUtility2016

Imports OTVBA2016.CParserUtils
Imports OTVBA2016.CIDE

Imports OTOmniPilotLanguage2016.modMain
Imports _CMisc = OTOmniPilotLanguage2016._CMisc

#End Region

Partial Public Class frmMain
    Inherits DrasaDex.frmBase

#Region " Main Vars "

#End Region

#Region " Form1 Handlers "

    ''' <summary>
    ''' Sets the OmniPilot log level to none and saves it. In every handler here, the When filter
    ''' runs before the stack unwinds, so FilterNativeException can inspect the native exception
    ''' pointers while they are still valid. sProcName is passed to it and then appended to the
    ''' stack text that gets logged.
    ''' </summary>
    Private Sub mnuOPLogNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOPLogNone.Click
        Dim sProcName As String = ""

        Try

            mnOPLogImportance = _CMisc.enuLogImportance.enuImportNone
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub
    ''' <summary>
    ''' Verbose level for the OmniPilot log; SetLogImportanceMenu(True) both rechecks the menu group
    ''' and persists the choice.
    ''' </summary>
    Private Sub mnuOPLogVerbose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOPLogVerbose.Click
        Dim sProcName As String = ""

        Try

            mnOPLogImportance = _CMisc.enuLogImportance.enuImportVerbose
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub
    ''' <summary>
    ''' Critical level for the OmniPilot log, persisted the same way as the other three OmniPilot
    ''' choices.
    ''' </summary>
    Private Sub mnuOPLogCritical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOPLogCritical.Click
        Dim sProcName As String = ""

        Try

            mnOPLogImportance = _CMisc.enuLogImportance.enuImportCritical
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub
    ''' <summary>
    ''' Information level for the OmniPilot log; only mnOPLogImportance changes, and the script
    ''' level is left as it was.
    ''' </summary>
    Private Sub mnuOPLogInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOPLogInformation.Click
        Dim sProcName As String = ""

        Try

            mnOPLogImportance = _CMisc.enuLogImportance.enuImportInformation
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub

    ''' <summary>
    ''' The four script handlers mirror the OmniPilot ones but write mnScriptLogImportance. Each
    ''' save still writes both levels, so the stored OmniPilot value is refreshed too.
    ''' </summary>
    Private Sub mnuScriptLogCritical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScriptLogCritical.Click
        Dim sProcName As String = ""

        Try

            mnScriptLogImportance = _CMisc.enuLogImportance.enuImportCritical
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub
    ''' <summary>
    ''' Information level for the script log.
    ''' </summary>
    Private Sub mnuScriptLogInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScriptLogInformation.Click
        Dim sProcName As String = ""

        Try

            mnScriptLogImportance = _CMisc.enuLogImportance.enuImportInformation
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub
    ''' <summary>
    ''' No script logging.
    ''' </summary>
    Private Sub mnuScriptLogNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScriptLogNone.Click
        Dim sProcName As String = ""

        Try

            mnScriptLogImportance = _CMisc.enuLogImportance.enuImportNone
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub
    ''' <summary>
    ''' Verbose script logging.
    ''' </summary>
    Private Sub mnuScriptLogVerbose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScriptLogVerbose.Click
        Dim sProcName As String = ""

        Try

            mnScriptLogImportance = _CMisc.enuLogImportance.enuImportVerbose
            SetLogImportanceMenu(True)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)

        End Try

    End Sub

#End Region

#Region " Tab Functions "

    ''' <summary>
    ''' Values other than the three listed cases fall through the Select and leave the current tab
    ''' selected.
    ''' </summary>
    Friend Sub SwitchToTab(ByVal nTab As enuSwitchToTab)

        Select Case nTab
            Case enuSwitchToTab.enuBuild
                tabControl.SelectedTab = tabBuild
            Case enuSwitchToTab.enuActions
                tabControl.SelectedTab = tabActions
            Case enuSwitchToTab.enuRuntime
                tabControl.SelectedTab = tabRuntime
        End Select

    End Sub

    ''' <summary>
    ''' When appending, a CRLF is put between the old text and the new message. Passing False
    ''' replaces the pane's contents, which clears earlier errors.
    ''' </summary>
    Friend Sub ShowRuntimeMessage(ByVal sMessage As String, ByVal bAppend As Boolean)

        If bAppend Then
            txtRuntimeErrors.Text = txtRuntimeErrors.Text & vbCrLf & sMessage
        Else
            txtRuntimeErrors.Text = sMessage
        End If

    End Sub
    ''' <summary>
    ''' Unlike ShowRuntimeMessage, appending adds no separator, so the caller must include any line
    ''' break in sMessage.
    ''' </summary>
    Friend Sub ShowDebugMessage(ByVal sMessage As String, ByVal bAppend As Boolean)

        If bAppend Then
            txtDebug.Text = txtDebug.Text & sMessage
        Else
            txtDebug.Text = sMessage
        End If

    End Sub

    ''' <summary>
    ''' Appends without a separator, like ShowDebugMessage.
    ''' </summary>
    Friend Sub ShowBuildMessage(ByVal sMessage As String, ByVal bAppend As Boolean)

        If bAppend Then
            txtBuild.Text = txtBuild.Text & sMessage
        Else
            txtBuild.Text = sMessage
        End If
        ' Refresh repaints the box at once, so build output appears even while the UI thread stays
        ' busy compiling.
        txtBuild.Refresh()

    End Sub
    ''' <summary>
    ''' Forces a repaint of the debug pane so text appended by ShowDebugMessage shows before control
    ''' returns to the message loop.
    ''' </summary>
    Friend Sub FlushDebugWindow()

        txtDebug.Refresh()

    End Sub

#End Region

#Region " File Panel Functions "

    ''' <summary>
    ''' Each call adds a new root node named "OmniPilot" and keeps asPaths in masPaths.
    ''' </summary>
    Friend Sub SetFiles(ByVal asPaths() As String)

        moOuterLoopNode = TreeView1.Nodes.Add("OmniPilot")
        masPaths = asPaths
        If asPaths.Length > 0 Then
            Dim i As Integer
            For i = 0 To asPaths.Length - 1
                ' bAdd is True, so a node is always created under a matching root. A path is added
                ' only when its parent folder's name equals a root's text, ignoring case. With the
                ' "OmniPilot" root, "...\OmniPilot\Alert.vb" is added and "...\Other\Alert.vb" is
                ' skipped.
                AddFileToTree(asPaths(i), True, False)
            Next i
        End If

        ' The first child is selected as a fallback; SelectFirstAvailableScript may move the
        ' selection to the active file.
        If moOuterLoopNode.Nodes.Count > 0 Then TreeView1.SelectedNode = moOuterLoopNode.Nodes(0)
        SelectFirstAvailableScript()

        DisplayActiveFileImage()
        ' The tree was just rebuilt and nothing has been saved yet, so the dirty flag starts
        ' cleared.
        mbDirty = False

    End Sub

    ''' <summary>
    ''' Finds the top-level node whose text equals the name of the path's immediate parent folder.
    ''' It then either adds a child for the file (bAdd) or looks for an existing child with that
    ''' name. With bSelectNode it selects the resulting node. Only the first matching root is used.
    ''' </summary>
    Private Sub AddFileToTree(ByVal sPath As String, ByVal bAdd As Boolean, ByVal bSelectNode As Boolean)

        Dim sFile As String
        Dim sParent As String
        Dim oNode As TreeNode
        Dim oNewNode As TreeNode

        sFile = System.IO.Path.GetFileName(sPath)
        sParent = System.IO.Path.GetDirectoryName(sPath)
        ' Calling GetFileName on the directory yields only its last segment. For
        ' "C:\App\VBA\OmniPilot\Alert.vb", sParent is "OmniPilot" and sFile is "Alert.vb".
        sParent = System.IO.Path.GetFileName(sParent)

        For Each oNode In TreeView1.Nodes
            If StrComp(oNode.Text, sParent, CompareMethod.Text) = 0 Then
                oNode.Expand()
                If bAdd Then
                    oNewNode = oNode.Nodes.Add(sFile)
                Else
                    ' In lookup mode, Exit For leaves oNewNode on the match. If the loop runs to
                    ' the end, oNewNode holds the last child instead.
                    For Each oNewNode In oNode.Nodes
                        If StrComp(oNewNode.Text, sFile, CompareMethod.Text) = 0 Then Exit For
                    Next
                    ' This text check turns a non-matching leftover into Nothing. An empty child
                    ' list leaves oNewNode as Nothing already, so nothing is selected in either
                    ' case.
                    If Not oNewNode Is Nothing AndAlso StrComp(oNewNode.Text, sFile, CompareMethod.Text) <> 0 Then oNewNode = Nothing
                End If
                If bSelectNode And (Not oNewNode Is Nothing) Then TreeView1.SelectedNode = oNewNode
                Exit For
            End If
        Next oNode

    End Sub
    ''' <summary>
    ''' Matches the parent folder name and file name the same way AddFileToTree does, ignoring case,
    ''' and stops after the first match.
    ''' </summary>
    Private Sub RemoveFileFromTree(ByVal sPath As String)

        Dim sFile As String
        Dim sParent As String
        Dim oNode As TreeNode
        Dim oMetaNode As TreeNode

        sFile = System.IO.Path.GetFileName(sPath)
        sParent = System.IO.Path.GetDirectoryName(sPath)
        sParent = System.IO.Path.GetFileName(sParent)

        For Each oMetaNode In TreeView1.Nodes
            If StrComp(oMetaNode.Text, sParent, CompareMethod.Text) = 0 Then
                For Each oNode In oMetaNode.Nodes
                    If StrComp(oNode.Text, sFile, CompareMethod.Text) = 0 Then
                        TreeView1.Nodes.Remove(oNode)
                        Exit Sub
                    End If
                Next oNode
            End If
        Next oMetaNode

    End Sub

    ''' <summary>
    ''' Gives the active file's node image 1 and every other child of the first root image 0. It
    ''' returns True only when some node matched; otherwise the function keeps its default False.
    ''' TreeView1 must have at least one root node, or Nodes.Item(0) fails.
    ''' </summary>
    Private Function DisplayActiveFileImage() As Boolean

        Dim oNode As TreeNode
        Dim sActive As String

        ' Only the file name of msActiveFile is compared, so same-named files in different folders
        ' count as the same node.
        sActive = System.IO.Path.GetFileName(msActiveFile)

        For Each oNode In TreeView1.Nodes.Item(0).Nodes
            If StrComp(oNode.Text, sActive, CompareMethod.Text) = 0 Then
                oNode.ImageIndex = 1
                oNode.SelectedImageIndex = 1
                DisplayActiveFileImage = True
            Else
                oNode.ImageIndex = 0
                oNode.SelectedImageIndex = 0
            End If
        Next oNode

    End Function

    Private Sub SelectFirstAvailableScript()

        Dim oNode As TreeNode
        Dim oChildNode As TreeNode
        Dim sActive As String

        'Selects the active script if found
        sActive = System.IO.Path.GetFileName(Me.msActiveFile)
        ' Only the children of the first root are searched for the active file.
        For Each oNode In TreeView1.Nodes.Item(0).Nodes
            If StrComp(oNode.Text, sActive, CompareMethod.Text) = 0 Then
                TreeView1.SelectedNode = oNode
                Exit Sub
            End If
        Next oNode

        'Otherwise select the first available script
        For Each oNode In TreeView1.Nodes
            ' The fallback walks every root and selects the first child of the first root that has
            ' any. If no root has children, the selection is left unchanged.
            oChildNode = oNode.FirstNode
            If Not oChildNode Is Nothing Then
                TreeView1.SelectedNode = oChildNode
                Exit Sub
            End If
        Next oNode

    End Sub

#End Region

#Region " OnError "

    ''' <summary>
    ''' Reacts to the caret in an error pane. It finds the trimmed line containing "FileName"
    ''' (ignoring case) that the caret sits on. It then opens that script, selects its tree node and
    ''' moves the editor caret to the reported line. The first qualifying line ends the method.
    ''' </summary>
    Private Sub ProcessErrorLine(ByVal oControl As TextBox)

        Dim oArray1() As String
        Dim oArray2() As String
        Dim i As Integer
        Dim sTxt As String
        Dim sLine As String
        Dim sStripped As String
        Dim sFileName As String
        Dim sLineNum As String
        Dim nLine As Integer
        Dim nSelStart As Integer

        sTxt = oControl.Text
        oArray1 = Split(sTxt, vbCrLf)

        For i = 0 To oArray1.Length - 1
            sLine = oArray1(i).Trim()
            If InStr(sLine, "FileName", CompareMethod.Text) > 0 Then
                ' Returns the line's start offset only when the caret falls inside that line.
                ' Lines the caret is not on give -1 and are skipped.
                nSelStart = GetStartPosInSelection(sTxt, sLine, oControl.SelectionStart)
                If nSelStart <> -1 Then

                    'Selects the line
                    oControl.Select(nSelStart, sLine.Length)

                    'Splits the filename from the linenum column
                    oArray2 = Split(sLine, ";")

                    'Strips the filename
                    sStripped = Split(oArray2(0), ":")(1).Trim()
                    ' The expected format is "FileName: name; Line: n". For "FileName: Alert.vb;
                    ' Line: 12", oArray2(0) is "FileName: Alert.vb", so sStripped is "Alert.vb".
                    ' The full path is built from the application folder, "\VBA" and the OmniPilot
                    ' script directory.
                    sFileName = AppPath() & "\VBA" & OTVBA2016.CIDE.GetScriptDirectory(DrasaDex.enumVBAScriptType.enuOmniPilot, "") & "\" & sStripped

                    ' The editor is made writable before any check, so it stays writable even when
                    ' the file is then not found.
                    moTextEditorControl.IsReadOnly = False

                    'Checks if the file exists
                    If Not System.IO.File.Exists(sFileName) Then
                        MsgBox(TL("The File '%1' is not found! It might be located in a wrong folder.", sStripped), _
                        MsgBoxStyle.Exclamation, "File not found!")
                        Exit Sub
                    End If

                    ' The current script is saved before switching, because LoadCode replaces the
                    ' editor text and the msCode baseline. With bAdd False, AddFileToTree only
                    ' selects an existing node and never adds one.
                    SaveCode(False)
                    AddFileToTree(sFileName, False, True)
                    LoadCode(sFileName)

                    'Strips the linenum
                    If oArray2(1).IndexOf(":") <> -1 Then

                        ' From " Line: 12", the text after the colon is "12".
                        sLineNum = Split(oArray2(1), ":")(1).Trim()

                        ' The reported line numbers start at 1 and the caret line starts at 0, so
                        ' 12 becomes 11.
                        nLine = Integer.Parse(sLineNum) - 1

                        'Shows the line and scrolls there
                        CType(moTextEditorControl, Control).Focus()
                        ' The selection is cleared before moving the caret, so no leftover
                        ' selection stays highlighted around the new position.
                        moTextEditorControl.ActiveTextAreaControl.SelectionManager.ClearSelection()
                        moTextEditorControl.ActiveTextAreaControl.Caret.Line = nLine
                        moTextEditorControl.ActiveTextAreaControl.ScrollToCaret()
                        Exit Sub

                    End If

                End If
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Uses IndexOf, so only the first occurrence of sLine in sTxt is found. The check covers the
    ''' range from i up to, but not including, i + sLine.Length. If the same line text appears
    ''' twice, a caret on the later copy returns -1.
    ''' </summary>
    Private Function GetStartPosInSelection(ByVal sTxt As String, ByVal sLine As String, ByVal nSelStart As Integer) As Integer

        Dim i As Integer
        i = sTxt.IndexOf(sLine)

        If nSelStart < i + sLine.Length AndAlso _
            nSelStart >= i Then
            Return i
        Else
            Return -1
        End If

    End Function

#End Region

#Region " Loading Code "

    ''' <summary>
    ''' Saves first, so the compiler sees the editor's current text. bAll compiles everything and
    ''' clears mbDirty; otherwise only sFile is compiled and the dirty flag stays set.
    ''' </summary>
    Private Sub SaveAndCompile(ByVal bAll As Boolean, ByVal sFile As String)

        goMouse.Busy()
        SaveCode(False)
        If bAll Then
            goIDE.CompileAll()
            mbDirty = False
        Else
            goIDE.Compile(False, sFile)
        End If

        ' cmdStart is only ever enabled here; a failed compile leaves its state as it was.
        If goIDE.Compiled Then
            cmdStart.Enabled = True
        End If
        goMouse.Done()

    End Sub

#End Region

#Region " Save Code "

    ''' <summary>
    ''' msCode becomes the baseline that SaveCode compares against. A missing file sets the baseline
    ''' to empty and leaves the editor's text untouched.
    ''' </summary>
    Private Sub LoadCode(ByVal sFileName As String)

        If System.IO.File.Exists(sFileName) Then
            msCode = moTextEditorControl.LoadFile(sFileName, 0, True)
        Else
            msCode = ""
        End If

    End Sub

    ''' <summary>
    ''' Writes only when a file name is set and the editor differs from msCode, or when bForceSave
    ''' is True. With PrettyFormat on, the text is reformatted first. If formatting changed it, the
    ''' editor text is replaced and the caret and scroll positions are put back.
    ''' </summary>
    Private Sub SaveCode(ByVal bForceSave As Boolean)

        If (msFileName.Length > 0 AndAlso moTextEditorControl.GetCurrentText() <> msCode) OrElse bForceSave Then

            If goIDE.PrettyFormat Then

                Dim nColumn As Integer
                Dim nHScroll As Integer
                Dim nLine As Integer
                Dim nVScroll As Integer
                Dim sCurrent As String = moTextEditorControl.GetCurrentText()

                ' msCode is updated to the formatted text before saving, so the next comparison is
                ' against what ends up on disk.
                msCode = OTVBA2016.CParserUtils.PrettyFormat(masKeywords, sCurrent)
                ' A binary comparison, so changes of case alone count as changes and trigger the
                ' text replacement.
                If StrComp(sCurrent, msCode, CompareMethod.Binary) <> 0 Then

                    'Keeps the caret and scroll positions
                    nLine = moTextEditorControl.ActiveTextAreaControl.Caret.Line
                    nColumn = moTextEditorControl.ActiveTextAreaControl.Caret.Column
                    nVScroll = moTextEditorControl.ActiveTextAreaControl.VScrollBar.Value
                    nHScroll = moTextEditorControl.ActiveTextAreaControl.HScrollBar.Value

                    ' Setting Text resets the caret and scroll bars, which is why they were
                    ' captured above.
                    moTextEditorControl.Text = msCode
                    moTextEditorControl.SaveFile(msFileName)

                    CType(moTextEditorControl, Control).Focus()
                    moTextEditorControl.ActiveTextAreaControl.Caret.Line = nLine
                    moTextEditorControl.ActiveTextAreaControl.Caret.Column = nColumn
                    ' The scroll values are restored only if they still fit the bar's range. The
                    ' reformatted text may have a different length, and setting Value outside
                    ' Minimum to Maximum would throw.
                    If nVScroll >= moTextEditorControl.ActiveTextAreaControl.VScrollBar.Minimum AndAlso _
                        nVScroll <= moTextEditorControl.ActiveTextAreaControl.VScrollBar.Maximum Then
                        moTextEditorControl.ActiveTextAreaControl.VScrollBar.Value = nVScroll
                    End If
                    If nHScroll >= moTextEditorControl.ActiveTextAreaControl.HScrollBar.Minimum AndAlso _
                        nHScroll <= moTextEditorControl.ActiveTextAreaControl.HScrollBar.Maximum Then
                        moTextEditorControl.ActiveTextAreaControl.HScrollBar.Value = nHScroll
                    End If
                Else
                    moTextEditorControl.SaveFile(msFileName)
                End If

            Else
                msCode = moTextEditorControl.GetCurrentText()
                moTextEditorControl.SaveFile(msFileName)
            End If

            ' Marks that saved code may need compiling; only SetFiles or a full compile in
            ' SaveAndCompile resets this.
            mbDirty = True

        End If

    End Sub

#End Region

#Region " Init "

    ''' <summary>
    ''' Points each library's error handling at the same path and log file. Every library except
    ''' ZalneVo.CNSDataLib also gets the same two filter entries, for ThreadAbortException and for
    ''' COMException with the extra argument 5. The libraries are reached through fresh instances or
    ''' module calls.
    ''' </summary>
    Private Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)

        Dim oOTBaseLib As New DrasaDex.CBaseLib
        Dim oOTBrokerageEngineLib As New OTBrokerageEngine2016.CBrokerEngineLib
        Dim oOTNSDataLib As ZalneVo.CNSDataLib
        Dim oOmniPilotLanguageLib As OTOmniPilotLanguage2016.COmniPilotLanguageLib
        Dim oOTUtilLib As CUtility
        Dim oOTVotingEngine As New OTVotingEngine2016.CVotingEngineLib
        Dim oOTWebLib As New OTWeb2016.COTWebLib

        oOmniPilotLanguageLib = New OTOmniPilotLanguage2016.COmniPilotLanguageLib
        oOTUtilLib = New OTUtility2016.CUtility
        oOTNSDataLib = New ZalneVo.CNSDataLib

        DrasaDex.modOTError.InitError(sPath, sLogFileName)
        DrasaDex.modOTError.AddFilterException("ThreadAbortException")
        DrasaDex.modOTError.AddFilterException("COMException", 5)

        oOmniPilotLanguageLib._InitError(sPath, sLogFileName)
        oOmniPilotLanguageLib._AddFilterException("ThreadAbortException")
        oOmniPilotLanguageLib._AddFilterException("COMException", 5)

        'SECOND the OTBaseLib
        oOTBaseLib.InitError(sPath, sLogFileName, New CBusy(), Nothing)
        oOTBaseLib.AddFilterException("ThreadAbortException")
        oOTBaseLib.AddFilterException("COMException", 5)

        'ADD the rest
        oOTBrokerageEngineLib.InitError(sPath, sLogFileName)
        oOTBrokerageEngineLib.AddFilterException("ThreadAbortException")
        oOTBrokerageEngineLib.AddFilterException("COMException", 5)

        OTUtility2016.modUtility.InitError(sPath, sLogFileName)
        OTUtility2016.modUtility.AddFilterException("ThreadAbortException")
        OTUtility2016.modUtility.AddFilterException("COMException", 5)

        oOTVotingEngine.InitError(sPath, sLogFileName)
        oOTVotingEngine.AddFilterException("ThreadAbortException")
        oOTVotingEngine.AddFilterException("COMException", 5)

        oOTWebLib.InitError(sPath, sLogFileName, False)
        oOTWebLib.AddFilterException("ThreadAbortException")
        oOTWebLib.AddFilterException("COMException", 5)

        oOTNSDataLib.InitError(sPath, sLogFileName, False)

        ' Gives the utility library a new DAO engine instance.
        oOTUtilLib.SetDBEngine(New dao.DBEngineClass())

        ' Registers this form with goMouse under "OmniPilot".
        goMouse.AddNotify(Me, "OmniPilot")

    End Sub
    ''' <summary>
    ''' Or, unlike OrElse, evaluates every operand, so each library's ErrorOccurred is called even
    ''' after one returns True. The result is True if any of them reports an error.
    ''' </summary>
    Private Function AnyErrorsOccurred() As Boolean

        Dim oOTBaseLib As New DrasaDex.CBaseLib
        Dim oOTBrokerageEngineLib As New OTBrokerageEngine2016.CBrokerEngineLib
        Dim oOmniPilotLanguageLib As OTOmniPilotLanguage2016.COmniPilotLanguageLib
        Dim oOTVotingEngine As New OTVotingEngine2016.CVotingEngineLib
        Dim oOTWebLib As New OTWeb2016.COTWebLib

        oOmniPilotLanguageLib = New OTOmniPilotLanguage2016.COmniPilotLanguageLib

        AnyErrorsOccurred = DrasaDex.modOTError.ErrorOccurred() Or _
                            oOmniPilotLanguageLib._ErrorOccurred() Or _
                            oOTBaseLib.ErrorOccurred() Or _
                            oOTBrokerageEngineLib.ErrorOccurred() Or _
                            OTUtility2016.modUtility.ErrorOccurred() Or _
                            oOTVotingEngine.ErrorOccurred() Or _
                            oOTWebLib.ErrorOccurred()

    End Function


#End Region

#Region " Initialize "

    Private Sub Initialize()

        ' A Static local keeps its value across calls for this form instance. After the first
        ' complete run, later calls return at once.
        Static mbInitialized As Boolean

        'Prevent Recursion from occuring
        If mbInitialized Then Exit Sub

        TreeView1.ImageList = Me.moImageList

        ' The building-block control is initialized from the INI database path under the
        ' application folder. Keyword groups are then loaded into it by category name.
        ctlFormulaBuildingBlocks1.Initialize("", False, Me.chkInsertParams.Checked, _
            AppPath() & INI_DB, False, False, False, False, Editor.Enums.UserType.OmniPilot)

        'Load the Formula Building Blocks
        CFormulaBuildingBlockOmniPilotLanguage.AddOmniPilotLanguage(ctlFormulaBuildingBlocks1)
        CFormulaBuildingBlockOmniLanguage.AddOmniPilotLanguage(ctlFormulaBuildingBlocks1)
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("General")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Settings")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Constants: Timeframe")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Signal Functions")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Alert Object")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Broker")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("User Interface")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("FocusList")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("List Object")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("FocusList")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Operating System")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("OmniPilot")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Position Object")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Positions Collection")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Order Object")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Orders Collection")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Signal Object")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Symbol Object")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("ToDoList")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Tradeplan Object")
        ctlFormulaBuildingBlocks1.BuildingBlocksMgr.AddLanguageKeywords("Tradeplans Collection")

        ' masKeywords is what SaveCode passes to PrettyFormat, so this must run before any
        ' formatted save.
        masKeywords = InitPrettyFormat(Me.moTextEditorControl)

        LoadUI()
        InitShortcutMenus()
        ' Passing False syncs the checkmarks with the levels without writing them back to the INI
        ' table.
        Me.SetLogImportanceMenu(False)

        ' The flag is set only at the end, so an exception above leaves it False and the next call
        ' runs the whole setup again.
        mbInitialized = True

    End Sub
    ''' <summary>
    ''' Clears all eight menu checks, then checks one item per group to match the two level fields.
    ''' A level outside the four listed values leaves its group with nothing checked.
    ''' </summary>
    Private Sub SetLogImportanceMenu(ByVal bSave As Boolean)

        mnuOPLogNone.Checked = False
        mnuOPLogCritical.Checked = False
        mnuOPLogInformation.Checked = False
        mnuOPLogVerbose.Checked = False

        mnuScriptLogNone.Checked = False
        mnuScriptLogCritical.Checked = False
        mnuScriptLogInformation.Checked = False
        mnuScriptLogVerbose.Checked = False

        Select Case mnOPLogImportance

            Case _CMisc.enuLogImportance.enuImportNone
                mnuOPLogNone.Checked = True

            Case _CMisc.enuLogImportance.enuImportCritical
                mnuOPLogCritical.Checked = True

            Case _CMisc.enuLogImportance.enuImportInformation
                mnuOPLogInformation.Checked = True

            Case _CMisc.enuLogImportance.enuImportVerbose
                mnuOPLogVerbose.Checked = True

        End Select

        Select Case mnScriptLogImportance

            Case _CMisc.enuLogImportance.enuImportNone
                mnuScriptLogNone.Checked = True

            Case _CMisc.enuLogImportance.enuImportCritical
                mnuScriptLogCritical.Checked = True

            Case _CMisc.enuLogImportance.enuImportInformation
                mnuScriptLogInformation.Checked = True

            Case _CMisc.enuLogImportance.enuImportVerbose
                mnuScriptLogVerbose.Checked = True

        End Select

        ' Both levels go to section "LogImportance" under the keys "OmniPilot" and "Script" in the
        ' INI table at AppPath()\INI_DB. The CIni object is disposed right after writing.
        If bSave Then
            Dim oIni As CIni
            oIni = New CIni(AppPath() & "\" & INI_DB, INI_TABLE)
            oIni.SaveData("LogImportance", "OmniPilot", mnOPLogImportance)
            oIni.SaveData("LogImportance", "Script", mnScriptLogImportance)
            oIni.Dispose()
        End If

    End Sub

#End Region

#Region " Logging Info "

    ''' <summary>
    ''' Builds the header lines for the error log from the executing assembly's version data, the
    ''' user and customer number, and the OS description. It passes them to modOTError.LogHeader.
    ''' </summary>
    Private Sub CreateLogHeader(ByVal sUserName As String, ByVal nCustomerNumber As Integer)

        Dim nMajorVersion As Integer
        Dim nMinorVersion As Integer
        Dim nRevision As Integer

        Dim sAppName As String
        Dim sAppDescription As String
        Dim sCustomerName As String
        Dim sOSDescription As String
        Dim sVersion As String

        Dim oOS As CWindowsOSInfo

        ' The major part is offset by 1995. A ProductMajorPart of 3 gives 1998.
        nMajorVersion = FileVersionInfo.GetVersionInfo([Assembly].GetExecutingAssembly.Location).ProductMajorPart + 1995
        nMinorVersion = FileVersionInfo.GetVersionInfo([Assembly].GetExecutingAssembly.Location).ProductMinorPart
        nRevision = FileVersionInfo.GetVersionInfo([Assembly].GetExecutingAssembly.Location).ProductBuildPart

        sAppName = "OmniPilot"
        sAppDescription = FileVersionInfo.GetVersionInfo([Assembly].GetExecutingAssembly.Location).FileDescription

        ' Two tabs align the value. "Pat" with number 42 gives "Customer:" followed by two tabs
        ' and "Pat (Cust# 42)".
        sCustomerName = "Customer: " & vbTab & vbTab & sUserName & _
        " (Cust# " & nCustomerNumber & ")"

        oOS = New CWindowsOSInfo
        sOSDescription = oOS.Description
        ' A literal 0 sits between minor and revision. Major 1998, minor 1 and build 7 give
        ' "1998.0 (107)".
        sVersion = String.Format("{0}.0 ({1}0{2})", nMajorVersion, nMinorVersion, nRevision)

        DrasaDex.modOTError.LogHeader(sCustomerName, sAppName, sAppDescription, sOSDescription, sVersion)

    End Sub

#End Region

End Class
