' Handles the main MDI window's Help and Debug menu clicks, the status bar's right-click
' formatting menu, and the exit, hide and form-position tasks. Every handler wraps its work in the
' same Try block, whose filter FilterNativeException decides which exceptions are caught and is
' handed sNFE, which LogError then appends to the stack trace. The status bar handlers share
' moPanel, the panel the menu acts on, and the tracked indices mnProcessMajorID and
' mnProcessMajorPercentID. Each of them finds the panel's index with FindPanel, changes the bar,
' clears moPanel and calls UpdateStatusBar. A shared CreateObject finds and builds classes by name
' from the assemblies in the program's folder.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports DrasaDex
Imports OTUtility2016.modUtilityMain
Imports OTToolbars2016
Imports OTEditor2016
Imports OTProcess2016.modMain
Imports OTPatternEngine2016.modMain
Imports OTVotingEngine2016
Imports OTReportingEngine2016
Imports MelveNo.modMain
Imports OTLoadSave2016.modLoadSaveMain

Partial Public Class mdiMain


#Region " Menus: Help "

    Private Sub mnuHelpRegistration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpRegistration.Click

        Const cProcName As String = "mnuHelpRegistration_Click"
        Dim sNFE As String = String.Empty

        ' Only exceptions for which FilterNativeException returns True are caught. A When filter
        ' runs before the stack unwinds, so Marshal.GetExceptionPointers still describes the
        ' exception being filtered. Any exception the filter rejects propagates out of the click
        ' handler.
        Try

            goOTProcessCallback.ShowRegistration()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            ' The logged text is the managed stack trace followed by a labelled block holding
            ' sNFE. Err.Number and Err.Description give the Visual Basic error view of the same
            ' exception, which Visual Basic fills in on entering the Catch block.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub

#End Region

#Region " Debug Menus "

    Private Sub mnuDebugPatternManagerTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDebugPatternManagerTool.Click

        Const cProcName As String = "mnuDebugPatternManagerTool_Click"
        Dim sNFE As String = String.Empty

        Try
            Dim oWalk As IOTWalkForward
            Dim oSig As IOTSignalWatch

            ' Both unqualified calls resolve to the shared CreateObject in this class, not the
            ' Visual Basic runtime function, because a member of the containing class takes
            ' precedence. With Option Strict Off the returned Object is converted to the interface
            ' at run time, so a class that doesn't implement it fails here with an invalid cast.
            oWalk = CreateObject("OT2016.CCtrlWalkforward")

            oSig = CreateObject("OT2016.CCTRLSignalWatch")

            ' The two freshly built objects are handed over together; the pattern manager gets
            ' them only if both creations succeed.
            goPatternTool.LoadPatternManager(oWalk, oSig)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub

    ' No COM here: a ProgId names a class (by its ProgId attribute or full name) of the libraries beside the program.
    Private Shared Function CreateObject(ByVal sProgId As String) As Object
        ' The program's base folder is rescanned on every call, and each DLL in it is loaded and
        ' searched in the order GetFiles returns. That order is not guaranteed, so if two classes
        ' match the same name, which one wins is not fixed.
        For Each sFile As String In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            Dim atTypes() As Type = {}
            Try
                ' Files that are not managed assemblies (BadImageFormatException), can't be read
                ' (IOException) or hit a TypeLoadException leave atTypes empty and are skipped.
                ' Any other exception from loading escapes to the caller.
                atTypes = Reflection.Assembly.LoadFrom(sFile).GetExportedTypes()
            Catch ex As Exception When TypeOf ex Is BadImageFormatException OrElse TypeOf ex Is IO.IOException OrElse TypeOf ex Is TypeLoadException
            End Try
            For Each t As Type In atTypes
                Dim oProgId As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                ' A class that carries a ProgIdAttribute is matched only by that value, never by
                ' its full name; other classes are matched by FullName. The comparison ignores
                ' case, so "ot2016.cctrlwalkforward" finds the same class.
                ' Activator.CreateInstance needs a public parameterless constructor.
                If String.Equals(If(oProgId Is Nothing, t.FullName, oProgId.Value), sProgId, StringComparison.OrdinalIgnoreCase) Then Return Activator.CreateInstance(t)
            Next
        Next
        ' Reached when no exported type in any DLL matched, including when the folder holds no
        ' DLLs at all.
        Throw New Exception("Cannot create ActiveX component '" & sProgId & "'.")
    End Function

    Private Sub mnuDebugStrategyModified_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDebugStrategyModified.Click

        Const cProcName As String = "mnuDebugStrategyModified_Click"
        Dim sNFE As String = String.Empty

        Dim saNames() As String
        Dim lCnt As Int32
        Dim lNames As Int32
        Dim oStrat As OTVotingEngine2016.CStrategyMain
        Dim sMsg As String

        Try

            ' GetStrategyNames fills saNames and returns the count, so the loop relies on the
            ' array holding at least lNames entries. A count of zero skips the loop and leaves
            ' only the voting and backtest lines.
            lNames = goVote.GetStrategyNames(saNames)


            For lCnt = 0 To lNames - 1

                oStrat = goVote.GetStrategyByUniqueId(saNames(lCnt))

                ' sMsg starts as Nothing, which Visual Basic concatenation treats as an empty
                ' string. Each strategy adds one line: its settings date, a tab and its unique id.
                ' For two strategies the message has three dated lines, then "---", then two more.
                sMsg = sMsg & oStrat.SettingsDate & ": " & vbTab & saNames(lCnt) & vbNewLine

            Next lCnt

            sMsg = sMsg & goVote.SettingsDate & ": " & vbTab & "Strategy Voting" & vbNewLine

            sMsg = sMsg & "---" & vbNewLine
            ' The voting settings date is printed twice, once as "Strategy Voting" in the list
            ' above the separator and again as "Last modified" below it.
            sMsg = sMsg & goVote.SettingsDate & ": " & vbTab & "Last modified" & vbNewLine
            sMsg = sMsg & goProfile.ChangedBackTest & ": " & vbTab & "BT settings" & vbNewLine

            MsgBox(sMsg)


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub

    Private Sub mnuDebugForceGC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDebugForceGC.Click

        Const cProcName As String = "mnuDebugForceGC_Click"
        Dim sNFE As String = String.Empty

        Try

            goVotingEngineLib.ForceGC()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub

    ''' <summary>
    ''' One handler serves all four toolpads around the window.
    ''' </summary>
    Private Sub mpicToolpadGeneric_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picToolpadTop.MouseUp, picToolpadBottom.MouseUp, picToolpadLeft.MouseUp, picToolpadRight.MouseUp

        Const cProcName As String = "mpicToolpadGeneric_MouseUp"
        Dim sNFE As String = String.Empty

        Try

            ' Only a right-button release opens the toolbars form; left and middle clicks do
            ' nothing.
            If eventArgs.Button = Windows.Forms.MouseButtons.Right Then
                goToolbars.ShowToolbarsForm()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub
#End Region

#Region " Menus: Status Bar Format (right-click menu) "

    Private Sub mnuSB_InsertPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_InsertPanel.Click
        Const cProcName As String = "mnuSB_InsertPanel_Click"
        Dim sNFE As String = String.Empty

        Try
            Dim lIndex As Integer

            ' The index is read before moPanel is cleared, and it is the index SB_InsertPanel is
            ' given.
            lIndex = FindPanel(moPanel)
            moPanel = Nothing

            ' The panel that lands at lIndex + 1 is the one treated as new: it is formatted as
            ' OTSB_None, and the tracked indices are shifted against that position.
            SB_InsertPanel(lIndex)

            ' now format the new status bar item
            lIndex = lIndex + 1

            ' set the new positions
            If (lIndex > 1) And (lIndex <= sbStatus.Items.Count) Then
                ' Only indices above 1 and no greater than the item count are formatted, so an
                ' insert that leaves the new panel at index 0 or 1 keeps whatever SB_InsertPanel
                ' gave it.
                InitializePanel(CType(sbStatus.Items(lIndex), ToolStripStatusLabel), mdiMain.enumStatusBarType.OTSB_None, lIndex)
            End If

            ' fix up where the processMajor should go, etc.
            If lIndex <= mnProcessMajorID Then
                ' Tracked indices at or above the new panel's index move up one so
                ' they still point at the same panel. For example, mnProcessMajorID = 4
                ' becomes 5 when the new panel lands at index 2. An equal index also moves
                ' up, because the panel in that slot is pushed one slot along.
                mnProcessMajorID = mnProcessMajorID + 1
            End If
            ' This follows the same shift rule as mnProcessMajorID above.
            If lIndex <= mnProcessMajorPercentID Then
                mnProcessMajorPercentID = mnProcessMajorPercentID + 1
            End If

            ' True is passed after the panel count changes; the handlers that only change a
            ' panel's type pass False.
            UpdateStatusBar(True)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub

    Private Sub mnuSB_RemovePanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_RemovePanel.Click
        Const cProcName As String = "mnuSB_RemovePanel_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)

            ' A tracked panel that is removed is marked with -1 before anything else changes. The
            ' later decrement tests can't then move it, because they run only when lIndex is above
            ' 0 and -1 is never above it.
            If lIndex = mnProcessMajorID Then mnProcessMajorID = -1
            If lIndex = mnProcessMajorPercentID Then mnProcessMajorPercentID = -1

            ' Index 0 is never removed, nor is a panel FindPanel could not place at a positive
            ' index. In both cases the bar is still refreshed and moPanel cleared.
            If lIndex > 0 Then

                sbStatus.Items.Remove(moPanel)

                If sbStatus.Items.Count > 1 Then
                    ' After a removal the panel at index 1, if one exists, is set to Spring, so it
                    ' stretches to fill the width the removed panel left.
                    CType(sbStatus.Items(1), ToolStripStatusLabel).Spring = True
                End If

                ' Tracked panels beyond the removed one slide down one slot. For example, with
                ' mnProcessMajorID = 5, removing index 3 makes it 4, while a tracked index of 2
                ' stays 2.
                If lIndex < mnProcessMajorID Then mnProcessMajorID = mnProcessMajorID - 1
                If lIndex < mnProcessMajorPercentID Then mnProcessMajorPercentID = mnProcessMajorPercentID - 1

            End If

            sbStatus.Refresh()
            moPanel = Nothing

            UpdateStatusBar(True)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub

    Private Sub mnuSB_LocalTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_LocalTime.Click
        Const cProcName As String = "mnuSB_LocalTime_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            ' Retypes the panel in place at its current index; the panel count and the tracked
            ' indices are left as they are. The handlers below follow the same steps, each with
            ' its own status bar type.
            InitializePanel(moPanel, enumStatusBarType.OTSB_LocalTime, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try

    End Sub

    Private Sub mnuSB_ProcessMajor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_ProcessMajor.Click
        Const cProcName As String = "mnuSB_ProcessMajor_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            ' The tracked mnProcessMajorID is not changed here, so keeping it in step with the
            ' panel chosen for this type falls to InitializePanel.
            InitializePanel(moPanel, enumStatusBarType.OTSB_ProcessMajor, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_ProcessMajorPercent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_ProcessMajorPercent.Click
        Const cProcName As String = "mnuSB_ProcessMajorPercent_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            ' As with ProcessMajor, mnProcessMajorPercentID is not changed in this handler, so any
            ' update of it falls to InitializePanel.
            InitializePanel(moPanel, enumStatusBarType.OTSB_ProcessMajorPercent, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_SymbolsDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_SymbolsDone.Click
        Const cProcName As String = "mnuSB_SymbolsDone_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_SymbolsDone, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_Events_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_Events.Click
        Const cProcName As String = "mnuSB_Events_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_Events, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_EventsProcessed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_EventsProcessed.Click
        Const cProcName As String = "mnuSB_EventsProcessed_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_EventsProcessed, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_EventsUnProcessed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_EventsUnprocessed.Click
        Const cProcName As String = "mnuSB_EventsUnProcessed_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_EventsUnProcessed, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_EventsPerSecond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_EventsPerSecond.Click
        Const cProcName As String = "mnuSB_EventsPerSecond_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_EventsPerSecond, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_EventsQueued_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_EventsQueued.Click
        Const cProcName As String = "mnuSB_EventsQueued_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_EventsQueued, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_EventsPerSymbolSecond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_EventsPerSymbolSecond.Click
        Const cProcName As String = "mnuSB_EventsPerSymbolSecond_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_EventsPerSymbolSecond, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_TimeSinceLastUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_TimeSinceLastUpdate.Click
        Const cProcName As String = "mnuSB_TimeSinceLastUpdate_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_TimeSinceLastUpdate, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_AnalyzeTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_AnalyzeTime.Click
        Const cProcName As String = "mnuSB_AnalyzeTime_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_AnalyzeTime, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_AnalyzeCommandsQueued_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_AnalyzeCommandsQueued.Click
        Const cProcName As String = "mnuSB_AnalyzeCommandsQueued_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_AnalyzeCommandsQueued, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

    Private Sub mnuSB_Stats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSB_Stats.Click
        Const cProcName As String = "mnuSB_Stats_Click"
        Dim sNFE As String = String.Empty

        Try

            Dim lIndex As Integer
            lIndex = FindPanel(moPanel)
            InitializePanel(moPanel, enumStatusBarType.OTSB_Stats, lIndex)
            UpdateStatusBar(False)
            moPanel = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, True)
        End Try
    End Sub

#End Region

#Region " Form Management "

    Public Sub FileExit()

        Const cProcName As String = "FileExit"
        Dim sNFE As String = String.Empty

        Try

            ' Writes the procedure name, prefixed with the form name, to the log before the
            ' shutdown steps begin.
            Log("mdiMain." & cProcName)

            ' Steps run in a fixed order: cancel any running process, disable the data server,
            ' then issue the exit command. The exit request is made last, after work has been
            ' stopped.
            CancelProcess()

            goDataServer.Enabled = False

            ' The exit command is sent with AllowDuringExiting and no extra argument. The final
            ' LogError argument here is False, unlike the menu handlers, which pass True.
            goOTProcessCallback.CmdRequest(enuCommandId.enuExit, Nothing, enuProcessRequire.AllowDuringExiting)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, False)
        End Try

    End Sub

    Private Function CloseReason(ByVal nCloseReason As Windows.Forms.CloseReason) As String

        ' Each listed value returns its own enum name. Case Else falls back to ToString, so values
        ' not listed still give a readable name, or a number if the value has no name.
        Select Case nCloseReason
            Case Windows.Forms.CloseReason.ApplicationExitCall
                Return "ApplicationExitCall"
            Case Windows.Forms.CloseReason.FormOwnerClosing
                Return "FormOwnerClosing"
            Case Windows.Forms.CloseReason.MdiFormClosing
                Return "MdiFormClosing"
            Case Windows.Forms.CloseReason.None
                Return "None"
            Case Windows.Forms.CloseReason.TaskManagerClosing
                Return "TaskManagerClosing"
            Case Windows.Forms.CloseReason.UserClosing
                Return "UserClosing"
            Case Windows.Forms.CloseReason.WindowsShutDown
                Return "WindowsShutDown"
            Case Else
                Return nCloseReason.ToString()
        End Select

    End Function

    Public Sub CloseVB6()

        Const cProcName As String = "CloseVB6"
        Dim sNFE As String = String.Empty

        Try

            ' The global reference is cleared before the form is hidden. The form is only hidden,
            ' not closed or disposed, so it and its controls stay alive.
            gmdiMain = Nothing
            Me.Hide()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, False)
        End Try

    End Sub

    Public Sub SaveFormPosition()

        Const cProcName As String = "SaveFormPosition"
        Dim sNFE As String = String.Empty

        Try

            ' In OTResearchUserLimited mode the position is never saved, so nothing this mode does
            ' to the window is stored.
            If goGlobals.Mode <> enuMode.OTResearchUserLimited Then
                goGlobals.goIni.SaveFormPosition(Me)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, False)
        End Try

    End Sub

    Public Sub FormSizeAndPositionRestore()

        Const cProcName As String = "FormSizeAndPositionRestore"
        Dim sNFE As String = String.Empty

        Try

            ' Besides the form, RestoreFormPosition gets a point at 0,0 and an 800 by 600 size;
            ' how it applies them is up to RestoreFormPosition.
            goGlobals.goIni.RestoreFormPosition(Me, _
            New Point(0, 0), _
             New Size(800, 600))

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, False)
        End Try

    End Sub

#End Region

#Region " Properties "

    Public Property ChartHasFocus() As Boolean
        Get
            Const cProcName As String = "ChartHasFocus"
            Dim sNFE As String = String.Empty

            Try

                ' The getter only returns the field, and the getter alone is wrapped in the error
                ' handling.
                ChartHasFocus = mbChartHasFocus

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNFE)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNFE, False)
            End Try
        End Get
        Set(ByVal bChartHasFocus As Boolean)
            mbChartHasFocus = bChartHasFocus
            ' Enabling Print Charts follows every assignment, so the menu item stays in step with
            ' whether a chart has focus.
            mnuFilePrintCharts.Enabled = mbChartHasFocus
        End Set
    End Property

#End Region

End Class
