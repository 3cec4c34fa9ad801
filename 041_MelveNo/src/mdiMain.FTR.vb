' Sets up and runs the main MDI form. Initialize stores the form in gmdiMain, sets the
' status-panel indexes and the queued-command count to -1, and binds the four toolpad slots; form
' events then keep the toolbars, the tiling and the closing in step. Timers animate the status
' icon, repeat the simulation-mode resize, call goOTProcessCallback.ProcessCommands, and run
' periodic housekeeping: data-server timeouts, the status bar, real-time analysis polling and
' forced garbage collection. File menu clicks cancel the running process and queue profile
' commands through goOTProcessCallback. Each handler wraps its body in a Try whose filter passes
' the native exception pointers to FilterNativeException, which supplies sNativeStack for
' LogError.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTIndicators2016
Imports OTPatternEngine2016
Imports OTGraphs2016
Imports OTReportingEngine2016
Imports ZalneVo
Imports OTUtility2016
Imports OTVotingEngine2016
Imports OTOmniVestAPI2016
Imports OTVBA2016
Imports OTEditor2016
Imports OTProcess2016
Imports OTUIControls2016
Imports OTToolbars2016
Imports OTExchangeMgr2016


Partial Public Class mdiMain

	''' <summary>
	''' Last window state seen: the periodic timer sets it to Minimized while the form is minimized,
	''' and each completed resize stores the current state.
	''' </summary>
	Dim mnLastWindowState As FormWindowState

	'Main Init Events

	'UPGRADE_NOTE: Object mdiMain may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
Public Sub Initialize()
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' The global is assigned first, so it is set even if a later step throws.
		gmdiMain = Me
		
		'UPGRADE_NOTE: Form Designer settings for this form were copied to the Initialize method. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="7B69E9CF-5641-4CF3-9F03-6FBDC435DA1E"'
		mnProcessPercentDoneSteps = 1
		' An index of -1 means the panel is absent; the status callbacks skip any panel whose
		' index is negative.
		mnProcessMinorID = - 1
		mnProcessMajorID = - 1
		mnProcessMajorPercentID = - 1
		mnRTTimeSinceLastUpdateID = - 1
		mnDebugStatsID = - 1
		mnAnalyzeTimeID = - 1
		mnPatternsTimeID = - 1
		mnAnalyzeCommandsQueued = - 1
		
		' No process is running at startup, so the done flag starts True.
		mbProcessIsDone = True
		goGlobals.MainPeriodicity = enuPeriodicity.enuPeriodTicks
		goGlobals.MainCompression = 1
		
		' The process-log flag is read from the INI file, with False passed to LoadData as the
		' default.
		mbProcessLog = goGlobals.goIni.LoadData(INI_SECT_PROCESS, INI_ITEM_LOG, False)
		
		' Slots 1 to 4 map to the top, bottom, left and right toolpads; slot 0 is not assigned
		' here.
		mpicToolpad(3) = picToolpadLeft
		mpicToolpad(4) = picToolpadRight
		mpicToolpad(1) = picToolpadTop
		mpicToolpad(2) = picToolpadBottom
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
		
	End Try
	
End Sub

''' <summary>
''' Decides whether a close may proceed or must go through FileExit.
''' </summary>
Private Sub mdiMain_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
	
	Dim sNativeStack As String = String.Empty
	Try
		
        DrasaDex.modOTError.Log("goMain.MDIForm_FormClosing: " & CloseReason(eventArgs.CloseReason))
		
		' On a Task Manager close the logs are submitted first; the close is then still cancelled
		' below, because that reason is not ApplicationExitCall.
		If eventArgs.CloseReason = System.Windows.Forms.CloseReason.TaskManagerClosing Then
			
            DrasaDex.modOTError.Log(vbCrLf & "TaskManager exit")
			goOTProcessCallback.SubmitLogs()
			
		End If
		
		' Only a close started by Application.Exit proceeds; any other reason, such as the user
		' clicking the close box, is cancelled and routed through FileExit.
		If eventArgs.CloseReason <> System.Windows.Forms.CloseReason.ApplicationExitCall Then
			
			eventArgs.Cancel = True 'have to set after form loads else poor toolbar form hangs around
			FileExit()
			
		End If
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub



Private Sub mdiMain_Move(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Move
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' goToolBars can be Nothing, so it is checked before the toolbars reposition with the
		' form.
		If goToolBars IsNot Nothing Then
			goToolBars.CheckPosition()
		End If
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

'UPGRADE_NOTE: Event mdiMain.MDIForm_Resize was upgraded to mdiMain_Resize. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
Private Sub mdiMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' The simulation-mode resize runs before the guard below, so it still happens while the
		' form is disabled or in init mode.
		If goGlobals.Mode = enuMode.SIMULATION_MODE Then
			
			SimulationModeResize()
			
		End If
		
		' Toolbar redraw and retiling are skipped in init mode or while the form is disabled.
		If goGlobals.Mode = enuMode.en_Init Or (Me.Enabled = False) Then Exit Sub
		
		goToolBars.Redraw()
		Retile(False, False)
		
		mnLastWindowState = WindowState 'to prevent auto-retile in mdiMain_Resize
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Public Sub CallbackInit()
	
	Dim sNativeStack As String = String.Empty
	Try
		
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
		
	End Try
	
End Sub

Public Sub CallbackTerm()
	
	Dim sNativeStack As String = String.Empty
	Try
		
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
		
	End Try
	
End Sub

''' <summary>
''' Picks the status-bar icon frame on each animation tick.
''' </summary>
Private Sub tmrAnimation_Timer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrAnimation.Tick
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' Static keeps the frame index between ticks; frames 0 to 11 cycle, and 12 is the fixed
		' image.
		Static mnIndex As Integer
		
		' Exiting here leaves the frame index unchanged, so the cycle resumes where it stopped.
		If ProcessIsCancelable Then 'this is the global property to see if we should be flashing
			sbStatus.Items(0).Image = ImageListAnimation.Images(12)
			Exit Sub
		End If
		
		' Example: 11 becomes 0, and after a tick that left 12, the next tick gives (12 + 1) Mod
		' 12 = 1.
		mnIndex = (mnIndex + 1) Mod 12
		
		' Frame 12 also replaces the animation while the server is paused, not only when
		' RTConnected is False.
		If (Not goDataServer Is Nothing) Then
			'Here's our hack - when we lose a data server connection, we go offline
			If Not goDataServer.RTConnected() Or goDataServer.Paused Then mnIndex = 12
		End If
		
		sbStatus.Items(0).Image = ImageListAnimation.Images(mnIndex)
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub tmrSimulationMode_Timer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrSimulationMode.Tick
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' Repeats the simulation-mode resize on every tick, not only when a Resize event fires.
		If goGlobals.Mode = enuMode.SIMULATION_MODE Then
			
			SimulationModeResize()
			
		End If
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub tmrTesting_Timer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrTesting.Tick
	
	Dim sNativeStack As String = String.Empty
	Try
		
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

''' <summary>
''' Periodic housekeeping, with two throttled steps keyed on Static timestamps.
''' </summary>
Private Sub tmrPeriodicTasks_Timer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrPeriodicTasks.Tick
	
	' Both times are seconds since midnight from DateAndTime.Timer and start at zero, so each
	' throttled step fires on the first tick.
	Static dwLastTime As Double
	Static dwLastGCTime As Double
	
	Dim sNativeStack As String = String.Empty
	Try
		
		If (Not goDataServer Is Nothing) Then
			goDataServer.CheckTimeouts()
		End If
		
		' The status bar is refreshed on every periodic tick.
		UpdateStatusBar(True)
		
		'tmrSimulationMode deals with window resizing during auto-tunes - this code deals with resizes when
		'the user tries to maximize the window during this time.
		If WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			mnLastWindowState = FormWindowState.Minimized
		End If
		
		' Polling applies only when both a profile and an analysis server exist and the profile is
		' real-time.
		If Not goProfile Is Nothing And Not goAnalyzeServer Is Nothing Then
			If goProfile.IsRTProfile Then
				
				' Runs when more than one second has passed; the second test handles Timer
				' wrapping to zero at midnight. Example: last 86399.5 and now 2.0 give a negative
				' gap, but 2.0 < 86399.5, so the check still runs.
				If DateAndTime.Timer - dwLastTime > 1 Or DateAndTime.Timer < dwLastTime Then
					
					goAnalyzeServer.CheckAnalyzeStatus(-100, -1) 'do this periodically instead of once a second to check for UI updates.
					dwLastTime = DateAndTime.Timer
				End If
			End If
		End If
		
		'this should fix the Task Manager memory size issue by for the less than needed motherboard memory configurations..
		'once every ten seconds or so, at least.
		
		If DateAndTime.Timer - dwLastGCTime >= 10 Or DateAndTime.Timer < dwLastGCTime Then
			' Runs every 10 seconds or more, with the same midnight guard; the collection itself
			' is delegated to the voting engine library.
			goVotingEngineLib.ForceGC()
			dwLastGCTime = DateAndTime.Timer
		End If
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
End Sub

''' <summary>
''' Drains queued commands on each tick of this timer.
''' </summary>
Private Sub tmrProcessSymbol_Timer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrProcessSymbol.Tick
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' Both command timers pass True as the first argument; this one passes True as the second,
		' and tmrProcessCmds passes False.
		goOTProcessCallback.ProcessCommands(True, True)
		

    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub tmrProcessCmds_Timer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrProcessCmds.Tick
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' Same call as tmrProcessSymbol except for False as the second argument.
		goOTProcessCallback.ProcessCommands(True, False)
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub tmrGame_Timer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrGame.Tick
	
	Dim sNativeStack As String = String.Empty
	Try
		
		
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub mnuFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFile.Click
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' Updates which File items are enabled each time the File menu is clicked.
		SetEnabledMenus()
		
	Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub mnuFileNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileNew.Click
	
	Dim sNativeStack As String = String.Empty
	Try
		
		' The running process is cancelled before the command is queued, and open, copy and import
		' use the same order; CType(67, ...) passes the requirement flags as a raw number.
		CancelProcess()
		goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, Nothing, CType(67, enuProcessRequire))
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

'UPGRADE_NOTE: Event mnuFileOpen.Click was upgraded to mnuFileOpen_Click. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
Private Sub mnuFileOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileOpen.Click
	
	Dim sNativeStack As String = String.Empty
	Try
		
		CancelProcess()
		
		goOTProcessCallback.CmdRequest(enuCommandId.enuOpenProfile, Nothing, CType(67, enuProcessRequire))
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub mnuFileCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileCopy.Click
	
	Dim sNativeStack As String = String.Empty
	Try
		
		CancelProcess()
		goOTProcessCallback.CmdRequest(enuCommandId.enuCopyProfile, Nothing, CType(67, enuProcessRequire))
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub mnuFileDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileDelete.Click
	
	Dim sNativeStack As String = String.Empty
	Try
		' Unlike the other profile items, delete does not cancel the running process first.
		goOTProcessCallback.ShowDeleteProfile()
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

''' <summary>
''' Although the item is mnuFileImportProfile, it queues the symbol-import command after cancelling.
''' </summary>
Private Sub mnuFileImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileImportProfile.Click
	
	Dim sNativeStack As String = String.Empty
	Try
		
		CancelProcess()
		goOTProcessCallback.CmdRequest(enuCommandId.enuImportSymbols, Nothing, CType(67, enuProcessRequire))
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

Private Sub mnuFileImportSymbolListBrowseGeneric(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileImportSymbolListBrowse.Click
	
	Dim sNativeStack As String = String.Empty
	Try
		
		Dim bCustomDir As Boolean
		
		Dim oMenu As ToolStripMenuItem
		Dim sPath As String
		oMenu = CType(sender, System.Windows.Forms.ToolStripMenuItem)
		sPath = CStr(oMenu.Tag)
		' A tag path without "VisualTrader" (matched case-insensitively through
		' CompareMethod.Text) counts as a custom folder, and the dialog lists only .otp profiles;
		' otherwise it lists all files.
		bCustomDir = (InStr(sPath, "VisualTrader", CompareMethod.Text) = 0)
		' Browse from there for the profile (or, in the older maps' folders, any file) whose symbols are imported
		Using oDialog As New OpenFileDialog
			oDialog.InitialDirectory = sPath
			oDialog.Filter = If(bCustomDir, "Profiles (*.otp)|*.otp", "All files (*.*)|*.*")
			' AndAlso validates the file only after OK, so a cancelled dialog imports nothing and
			' a file that fails validation is skipped.
			If oDialog.ShowDialog(Me) = DialogResult.OK AndAlso goOTProcessCallback.ValidProfileToImport(oDialog.FileName, True) Then
				goOTProcessCallback.ImportSymbols(oDialog.FileName, enuScanList.enuScanListSpecific, "")
			End If
		End Using
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub

''' <summary>
''' Has no Handles clause, so it runs only for items attached with AddHandler; the item's Tag names
''' the list file.
''' </summary>
Private Sub mnuFileImportListGeneric(ByVal sender As Object, ByVal e As EventArgs)
	
	Dim sNativeStack As String = String.Empty
	Try
		
		Dim oMenu As ToolStripMenuItem
		
		oMenu = CType(sender, System.Windows.Forms.ToolStripMenuItem)
		Dim sPath As String
		' Example: a Tag of X gives AppPath & "\Lists\US\X.otp".
		sPath = AppPath & "\Lists\US\" & CStr(oMenu.Tag) & ".otp"
		
		' The import runs only when the built path passes ValidProfileToImport.
		If goOTProcessCallback.ValidProfileToImport(sPath, True) Then
			goOTProcessCallback.ImportSymbols(sPath, enuScanList.enuScanListSpecific, "")
		End If
		
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
		
        DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
		
	End Try
	
End Sub
End Class
