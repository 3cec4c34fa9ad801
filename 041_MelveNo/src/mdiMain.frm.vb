' Handles the main MDI window's menu commands: mode switches, Tools actions, window arrangement,
' help files, web pages, the About box and the strategy finder. Each handler wraps one action in
' the same Try block. Its Catch filter passes the native exception pointers to
' DrasaDex.modOTError.FilterNativeException and logs through LogError. The work itself is handed
' to shared globals such as goOTProcessCallback, goDataServer, goSecurity and goProfile. The Tools
' menu's opening handler enables Initialize Realtime under the same conditions that the item's
' click handler then branches on.
#Region "Imports..."

Imports DrasaDex
Imports OTLoadSave2016
Imports OTToolbars2016
Imports OTUIControls2016
Imports OTUtility2016
Imports OTPatternEngine2016
Imports OTVBA2016
Imports OTVotingEngine2016
Imports OTReportingEngine2016
Imports OTIndicators2016
Imports OTProcess2016
Imports OTEditor2016
Imports OTGraphs2016
Imports OTExchangeMgr2016
Imports ZalneVo

#End Region

Partial Public Class mdiMain

#Region " Event Handlers "

    '****
    '   The Mode = Lab item was selected from the Modes menu.
    '***
    Private Sub mnuModeLab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuModeLab.Click

        ' Starts empty and is passed to the Catch filter, then appended to the logged stack trace
        ' under a native-exception heading. If nothing fills it, that section of the log is blank.
        ' Every handler below repeats this pattern.
        Dim lsInfoPtr As String = String.Empty

        Try

            ' Any running process is cancelled first, so the mode change is requested only after
            ' that cancel call has returned. The Auto and Simulation handlers keep the same order
            ' and differ only in the mode value.
            CancelProcess()

            ' The command id names a mode change, the mode argument picks the target mode, and the
            ' last argument is the same ALL requirement in all three mode handlers.
            goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, enuMode.LAB_MODE, enuProcessRequire.ALL)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            ' A Catch filter runs before the stack unwinds, which is when
            ' Marshal.GetExceptionPointers can still report the current exception. Only exceptions
            ' for which FilterNativeException returns True reach this line. Any others keep
            ' propagating to the caller.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Mode = Auto item was selected from the Modes menu.
    '***
    Private Sub mnuModeAuto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuModeAuto.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            CancelProcess()

            ' Same call as the Lab handler, with the automatic mode value.
            goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, enuMode.AUTO_MODE, enuProcessRequire.ALL)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Mode = Simulation item was selected from the Modes menu.
    '***
    Private Sub mnuModeSimulation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuModeSimulation.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            CancelProcess()

            ' Same call as the Lab handler, with the simulation mode value.
            goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, enuMode.SIMULATION_MODE, enuProcessRequire.ALL)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Tools menu is about to become visible.
    '***
    Private Sub mnuTools_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTools.Click

        Dim lsInfoPtr As String = String.Empty
        ' Defaults to False, so with no profile loaded the realtime item ends up disabled.
        Dim mbProfileIsRT As Boolean

        Try

            ' Guards against no profile being open. Without this check, reading ProfileMode would
            ' throw when goProfile is Nothing.
            If Not (goProfile Is Nothing) Then
                mbProfileIsRT = (goProfile.ProfileMode = DrasaDex.enuProfileMode.enuRT)
            End If

            ' Enabled only when the profile is RT, the user is authorized for RT, and realtime is
            ' either not yet initialized or is paused. Example: RT profile, authorized,
            ' initialized and paused gives True And (False Or True), so the item is enabled; the
            ' same case unpaused gives (False Or False), so it is disabled. VB's And/Or evaluate
            ' both sides, so AuthorizedRT and the data-server properties are read even when the
            ' profile is not RT.
            mnuToolsInitRealtime.Enabled = (mbProfileIsRT And goSecurity.AuthorizedRT()) And (Not goDataServer.RTInitialized Or goDataServer.Paused)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Tools menu whas clicked. The option Initialize RealtimeData is selected.
    '***
    Private Sub mnuToolsInitRealtime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsInitRealtime.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Mirrors the enable rule in mnuTools_Click. An uninitialized feed is started in
            ' manual startup mode, a paused feed is resumed with PauseDone, and an initialized,
            ' running feed is left as it is.
            If Not goDataServer.RTInitialized Then
                goOTProcessCallback.StartupRealtime(enuRTStartup.enuManual)
            ElseIf goDataServer.Paused Then
                goDataServer.PauseDone()
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Tools menu whas clicked. The option Import Prior Settings is selected.
    '***
    Private Sub mnuToolsImportPriorSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsImportPriorSettings.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' The False argument is passed unchanged to the import routine.
            goOTProcessCallback.ImportPriorSettings(False)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Tools menu whas clicked. The option Repair Database is selected.
    '***
    Private Sub mnuToolsRepairDB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsRepairDB.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Only opens the repair form; any repair work happens in that form.
            goOTProcessCallback.ShowRepairForm()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Window menu is about to become visible. The needed entries are enabled.
    '***
    Private Sub mnuWindows_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindows.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' All four arrangement items are enabled every time the menu opens, with no condition.
            mnuWindowCascade.Enabled = True
            mnuWindowTileHorizontal.Enabled = True
            mnuWindowTileVertical.Enabled = True
            mnuWindowArrangeAutomatically.Enabled = True

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Window menu whas clicked. The option Arrange Automatically is selected.
    '***
    Private Sub mnuWindowArrangeAutomatically_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowArrangeAutomatically.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' The lock is set to the inverse of the item's Checked state at the time of the click.
            ' Automatic arrangement on therefore means the tile lock is off.
            TileLock = Not mnuWindowArrangeAutomatically.Checked

            ' Re-applies the stored layout mode mnTileMode, not a fixed one, so the windows keep
            ' their last arrangement style under the new lock setting.
            Tile(mnTileMode, True, False)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Window menu whas clicked. The option Cascade is selected.
    '***
    Private Sub mnuWindowCascade_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowCascade.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Passes an explicit MdiLayout value with the same two flags as the
            ' automatic-arrangement handler. The two tiling handlers differ only in that value.
            Me.Tile(System.Windows.Forms.MdiLayout.Cascade, True, False)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Window menu whas clicked. The option Tile Horizontal is selected.
    '***
    Private Sub mnuWindowTileHorizontal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowTileHorizontal.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            Me.Tile(System.Windows.Forms.MdiLayout.TileHorizontal, True, False)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Window menu whas clicked. The option Tile Vertical is selected.
    '***
    Private Sub mnuWindowTileVertical_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowTileVertical.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            Me.Tile(System.Windows.Forms.MdiLayout.TileVertical, True, False)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Contents is selected.
    '***
    Private Sub mnuHelpContents_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpContents.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Opens the help file next to the application. Contents, Index and Search call the
            ' same routine and differ only in the command number, 1, 2 or 3.
            HtmlHelp(Me.Handle.ToInt32, AppPath & "\OmniTrader_Help.chm", 1, 0)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Index is selected.
    '***
    Private Sub mnuHelpIndex_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpIndex.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Same help file as Contents, with the command number for Index.
            HtmlHelp(Me.Handle.ToInt32, AppPath & "\OmniTrader_Help.chm", 2, 0)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Search is selected.
    '***
    Private Sub mnuHelpSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpSearch.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Same help file as Contents, with the command number for Search.
            HtmlHelp(Me.Handle.ToInt32, AppPath & "\OmniTrader_Help.chm", 3, 0)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu items Web are clicked.
    '   The needed link to the desired manual will be opened.
    '***
    Private Sub mnuHelpManualGeneric(ByVal sender As Object, ByVal e As EventArgs)

        Dim lsInfoPtr As String = String.Empty

        Try

            ' The sender must be a ToolStripMenuItem. Any other sender makes CType throw, and the
            ' Catch filter then decides whether to log the exception.
            Dim mnuLink As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' The target to open comes from the item's Tag. That lets one handler serve every
            ' manual item, each carrying its own path or address.
            Dim lsFileName As String = CType(mnuLink.Tag, String)

            ' Hands the target to the shell with the standard "open" verb and no parameters or
            ' working directory. The returned code is stored but never checked.
            Dim lResult As Integer = ShellExecute(0, "open", lsFileName, vbNullString, vbNullString, 1)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Online/Nirvana Home is selected.
    '***
    Private Sub mnuHelpOnlineNirvana_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpOnlineNirvana.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Passes the customer number together with the settings file, section and key that
            ' hold the address to open. The online-help handlers differ only in the key name.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString, AppPath & "\Database\OTWeb.ini", "URLs", "NirvanaHome", "")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '***
    '   The Help menu whas clicked. The option Online/Signal Watch is selected.
    '***
    Private Sub mnuHelpOnlineSignalWatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpOnlineSignalWatch.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Same settings file and section as the previous handler, with a different key.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString, AppPath & "\Database\OTWeb.ini", "URLs", "SignalWatch", "")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Online/Nirvana Club is selected.
    '***
    Private Sub mnuHelpOnlineNirvanaClub_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpOnlineNirvanaClub.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Same settings file and section, with a different key.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString, AppPath & "\Database\OTWeb.ini", "URLs", "NirvanaClub", "")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Online/Tech Info is selected.
    '***
    Private Sub mnuHelpOnlineTechSupport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpOnlineTechSupport.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Same settings file and section, with a different key.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString, AppPath & "\Database\OTWeb.ini", "URLs", "Support", "")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Online/Nirvana Club Forum is selected.
    '***
    Private Sub mnuHelpOnlineForum_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpOnlineForum.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Unlike the four handlers above, this reads its key from a different section of the
            ' same settings file.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString, AppPath & "\Database\OTWeb.ini", "OT2016_URLs", "Forum", "")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Message Center (was Online/Nirvana Message Board) is selected.
    '***
    Private Sub mnuHelpOnlineMessageCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpOnlineMessageCenter.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Uses the same section as the Forum handler, with its own key.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString, AppPath & "\Database\OTWeb.ini", "OT2016_URLs", "MessageCenter", "")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help Quick Start Guide is selected.
    '***
    Private Sub mnuHelpQuickStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpQuickStart.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' A shared call with no arguments; the quick-start display needs no state from this
            ' form.
            CQuickStart.DisplayQuickStart()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Systems is selected.
    '***
    Private Sub mnuHelpSystems_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpSystems.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' A separate help file from the main one, opened with the same command number as
            ' Contents.
            HtmlHelp(Me.Handle.ToInt32, AppPath & "\Systems.chm", 1, 0)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option OmniScan is selected.
    '***
    Private Sub mnuHelpOmniScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpOmniScan.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' This help file lives in the Manuals subfolder rather than the application folder
            ' itself.
            HtmlHelp(Me.Handle.ToInt32, AppPath & "\Manuals\OmniScan_Help.chm", 1, 0)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option Whats New is selected.
    '***
    Private Sub mnuHelpWhatsNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpWhatsNew.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' Opens one named topic page inside the main help file instead of sending a command
            ' number. The third argument is 0.
            HtmlHelpTopic(Me.Handle.ToInt32, AppPath & "\OmniTrader_Help.chm", 0, "HELP1Whats_New_in_this_release.htm")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

    '****
    '   The Help menu whas clicked. The option About OmniTrader is selected.
    '***
    Private Sub mnuHelpAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpAbout.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            Dim frmAbout As New frmAbout

            ' Registration is shown before the About form is displayed, so the About form appears
            ' only after this call returns.
            goOTProcessCallback.ShowRegistration()

            ' The edition text comes from the process callback. The form is disposed as soon as
            ' Display returns.
            frmAbout.Display(goOTProcessCallback.Edition(False))

            frmAbout.Dispose()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

#End Region

    '****
    '   The Strategy Finder menu was clicked. The strategy wizard opens over the open profile's data.
    '***
    Private Sub mnuStrategyFinder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuStrategyFinder.Click

        Dim lsInfoPtr As String = String.Empty

        Try

            ' A new wizard instance is created on each click. Init is called before DisplayWizard.
            Dim oWizard As New OTStrategyWizard2016.CStrategyFinderLib
            oWizard.Init()
            ' Tells the wizard whether the open profile is end-of-day. This reads goProfile
            ' directly, so it assumes a profile is loaded.
            oWizard.DisplayWizard(goProfile.IsEODProfile)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), lsInfoPtr)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & lsInfoPtr, True)
        End Try

    End Sub

End Class
