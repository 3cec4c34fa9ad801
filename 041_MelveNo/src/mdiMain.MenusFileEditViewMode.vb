' Turns clicks on the File, Edit, View and Mode menus of the main MDI window into calls on the
' application's global service objects: the process callback's command dispatcher (CmdRequest),
' the toolbar executor, the trade period manager, the INI store and the data server. Most handlers
' make one call and share a wrapper: an exception is caught only when FilterNativeException, run
' as an exception filter with the current exception pointers, accepts it, and it is then logged
' with the native crash text that the filter put in sNativeCrashInfo. The top-level File, Edit,
' View and Mode clicks call SetEnabledMenus, so item states are set before the dropdown shows.
' Handlers that change the running process (profile selection and the mode changes) call
' CancelProcess before sending their command.
Imports DrasaDex
Imports OTUtility2016
Imports OTLoadSave2016
Imports OTProcess2016
Imports OTToolbars2016
Imports OTIndicators2016
Imports OTPatternEngine2016
Imports OTVBA2016

Partial Public Class mdiMain

    ''' <summary>
    ''' Imports one price series from a file through the legacy CSV loader and stores it as a symbol
    ''' in the data server. It runs only for a test profile. The order is: initialize the loader,
    ''' load the bars, read the symbol details, save, register the symbol in the focus list, then
    ''' reload all data and chart books.
    ''' </summary>
    Private Sub mnuFileImportDataFile_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuFileImportDataFile.Click

        Const sPROC As String = "mnuFileImportDataFile_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            Dim oLegacyCSV As OTLoadSave2016.CLSCSV
            Dim adTimeStamp() As Date
            Dim afOpen() As Single
            Dim afHigh() As Single
            Dim afLow() As Single
            Dim afClose() As Single
            Dim alVolume() As Single
            Dim alOpenInterest() As Single
            Dim eDataType As DrasaDex.enuSymbolType
            Dim ePeriodicity As DrasaDex.enuPeriodicity
            Dim iPer As Integer
            Dim iMult As Short
            Dim oDPMgr As DrasaDex.IOTDPMgr
            Dim sSymbol As String
            Dim sCountry As String
            Dim sObjectName As String

            ' The loader is created before the profile check, so a non-test profile still builds
            ' one and then discards it unused.
            oLegacyCSV = New OTLoadSave2016.CLSCSV

            If goProfile.IsTestProfile = False Then
                Exit Sub
            End If

            ' A new data-processing manager is made for each import and handed to the loader with
            ' the shared trade period manager.
            oDPMgr = New OTProcess2016.CDPMgr

            oLegacyCSV.Initialize(goTradePeriodMgr, oDPMgr, True)

            ' Busy and Done are paired through the inner Finally, so the busy cursor and the
            ' ProcessMajor status text are reset even when loading or saving throws.
            goMouse.Busy()

            Try
            ProcessMajor = "Importing Data From File"

            ' Passes empty names and zero counts, so the loader itself must pick the file and the
            ' symbol. The result is the number of bars loaded. The arrays start as Nothing, and
            ' only a positive count leads to them being read.
            iPer = oLegacyCSV.LoadData("", "", "", 0, "", goProfile.ProfileMode, 0, goGlobals.OT_Now, 0, 0, adTimeStamp, afOpen, afHigh, afLow, afClose, alVolume, alOpenInterest, Nothing, Nothing)

            ' A count of zero or less skips saving, but the reloads below still run.
            If iPer > 0 Then
                ' The symbol name, country, data type, periodicity and multiplier come from the
                ' loader after LoadData, so this call has to follow the load.
                Call oLegacyCSV.GetSymbolInfo(sObjectName, sSymbol, sCountry, eDataType, ePeriodicity, iMult)
                ' The bar count is passed twice and adTimeStamp(0) is the first bar. For example,
                ' a file giving 250 bars saves 250 entries of each array, starting at that first
                ' time stamp. The object name is also used as the description.
                Call goDataServer.goRTLoadSave.SaveData(sObjectName, sSymbol, sCountry, eDataType, sObjectName, "", goProfile.ProfileMode, ePeriodicity, iMult, True, iPer, adTimeStamp, afOpen, afHigh, afLow, afClose, alVolume, alOpenInterest, iPer, adTimeStamp(0))

                ' Tells the focus list that the saved symbol exists, so it can appear there
                ' without a manual refresh.
                goOTProcessCallback.frmFocusListSymbolExists(sObjectName, True, "")
            End If

            ' Runs after any save, so charts and data views pick up the new series. It also runs
            ' when nothing was imported.
            goDataServer.ReloadAllData(False, False)
            goOTProcessCallback.ChartBookReload(True, "")
            Finally
            goMouse.Done()

            ProcessMajor = ""
            End Try

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    ''' <summary>
    ''' Opens a profile from the most-recently-used list. nIndex picks the INI entry: index 2 reads
    ''' the key made of INI_ITEM_MRU_ followed by "2" in the profiles section. Unlike the other
    ''' handlers, this one has no try block, so failures go back to the caller.
    ''' </summary>
    Private Sub mnuFileSelection_Click(ByVal nIndex As Integer)

        Const sPROC As String = "FrmMain.mnuFileSelection_Click"

        Dim sProfileName As String

        ' Any running process is cancelled before the profile is switched.
        CancelProcess()

        ' A missing entry gives an empty name, and that empty name is still sent with the
        ' select-profile command.
        sProfileName = goGlobals.goIni.LoadData(INI_SECT_PROFILES, INI_ITEM_MRU_ & nIndex, "")
        ' Uses the None requirement, so the dispatcher gets the profile selection with no process
        ' prerequisite.
        Call goOTProcessCallback.CmdRequest(DrasaDex.enuCommandId.enuSelectProfile, sProfileName, DrasaDex.enuProcessRequire.None)

    End Sub
    Private Sub mnuFilePrintCharts_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuFilePrintCharts.Click

        Const sPROC As String = "mnuFilePrintCharts_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            Try
                ' Disabling the item for the length of the print stops a second click from
                ' starting a second print of the same chart.
                mnuFilePrintCharts.Enabled = False
                ' Prints only when a chart window has focus, and then only the active chart.
                ' Otherwise the click does nothing.
                If (mbChartHasFocus) Then
                    Call gfrmActiveChart.PrintChart()
                End If
            Finally
                ' Re-enabled in Finally so the menu item stays usable even if PrintChart throws.
                mnuFilePrintCharts.Enabled = True
            End Try
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try
    End Sub
    Private Sub mnuFilePrintReports_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuFilePrintReports.Click

        Const sPROC As String = "mnuFilePrintReports_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Report printing goes through the command dispatcher rather than a direct call, with
            ' a require mask built by a bitwise combination of the two flags.
            Call goOTProcessCallback.CmdRequest(DrasaDex.enuCommandId.enuMDI_PrintReports, Nothing, DrasaDex.enuProcessRequire.FocusListOnly And Not DrasaDex.enuProcessRequire.ALL)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub

    Private Sub mnuFileExit_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuFileExit.Click

        Const sPROC As String = "mdiMain.mnuFileExit_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Writes the handler name to the log before shutdown starts, so the log shows that
            ' exit came from this menu item.
            LOG(sPROC)
            Call FileExit()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEdit_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEdit.Click

        Const sPROC As String = "mnuEdit_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Runs each time the Edit menu is opened, so its items reflect the current state.
            Call SetEnabledMenus()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub

    Private Sub mnuEditDataSettings_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditDataSettings.Click

        Const sPROC As String = "mnuEditDataSettings_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Data settings are shown through the dispatcher with the ALL requirement, as the
            ' brokerage settings below are.
            Call goOTProcessCallback.CmdRequest(DrasaDex.enuCommandId.enuMDI_ViewDataSettings, Nothing, DrasaDex.enuProcessRequire.ALL)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEditPatterns_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditPatterns.Click

        Const sPROC As String = "mnuEditPatterns_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            Call goToolbarExecute.PatternsEdit()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEditStrategy_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditStrategy.Click

        Const sPROC As String = "mnuEditStrategy_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' The form and toolbars are repainted and the focus list refreshed before the strategy
            ' editor opens, so it starts from current screen state.
            Refresh()
            goToolBars.Redraw()

            Call goOTProcessCallback.FLRefresh()
            ' The True argument marks the strategy edit. The To-Do List item sends the same
            ' command with False.
            Call goOTProcessCallback.CmdRequest(DrasaDex.enuCommandId.enuProfile_EditStrategy, True, DrasaDex.enuProcessRequire.FocusListOnly)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEditOmniLanguage_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditOmniLanguage.Click

        Const sPROC As String = "mnuEditOmniLanguage_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Whether the user is authorized for PRO is read at click time and passed to the IDE,
            ' which decides what to offer.
            Call goIDE.ShowIDE(goSecurity.AuthorizedPRO())
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEditDataPeriods_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditDataPeriods.Click

        Const sPROC As String = "mnuEditDataPeriods_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Without a loaded profile there is no data period to view, so the click is ignored.
            If (goProfile IsNot Nothing) Then
                Call goOTProcessCallback.ViewDataPeriod()
                ' Redraws after the data period dialog closes, so charts show any changed period.
                Call Redraw()
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub

    Private Sub mnuEditExchangeInfo_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditExchangeInfo.Click

        Const sPROC As String = "mnuEditExchangeInfo_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' After the exchange dialog, the default country, default exchange and symbols
            ' database country are written to the INI options section. They are saved whatever
            ' happened in the dialog, so the stored values always match the manager's current
            ' state.
            Call goTradePeriodMgr.DoExchangeSettings(True)
            Call goGlobals.goIni.SaveData(INI_SECT_OPTIONS, INI_ITEM_OPTIONS_DEFCOUNTRY, goTradePeriodMgr.DefaultCountry)
            Call goGlobals.goIni.SaveData(INI_SECT_OPTIONS, INI_ITEM_OPTIONS_DEFEXCHANGE, goTradePeriodMgr.DefaultExchange)
            ' This key is a literal string, while the two keys above use named constants.
            Call goGlobals.goIni.SaveData(INI_SECT_OPTIONS, "CountrySymbolsDB", goTradePeriodMgr.SymbolsDBCountry)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEditHolidayInfo_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditHolidayInfo.Click

        Const sPROC As String = "mnuEditHolidayInfo_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Holiday settings are handled entirely by the trade period manager. Nothing is saved
            ' to the INI file here.
            Call goTradePeriodMgr.DoHolidaySettings()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub

    Private Sub mnuEditTemplates_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditTemplates.Click

        Const sPROC As String = "mnuEditTemplates_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Template management is passed to the process callback with no extra state from this
            ' form.
            Call goOTProcessCallback.ManageTemplates()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEditBrokerage_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditBrokerage.Click

        Const sPROC As String = "mnuEditBrokerage_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Brokerage settings are shown through the command dispatcher with the ALL
            ' requirement.
            Call goOTProcessCallback.CmdRequest(DrasaDex.enuCommandId.enuMDI_ViewBrokerageSettings, Nothing, DrasaDex.enuProcessRequire.ALL)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuEditTradeplans_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuEditTradeplans.Click

        Const sPROC As String = "mnuEditTradeplans_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Trade plan editing goes straight to the process callback, not through CmdRequest.
            Call goOTProcessCallback.EditTradeplans()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuView_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuView.Click

        Const sPROC As String = "mnuView_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Updates View menu item states before the dropdown shows, as for the Edit menu.
            Call SetEnabledMenus()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try
    End Sub
    Private Sub mnuViewFL_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuViewFL.Click

        Const sPROC As String = "mnuViewFL_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' The focus list is shown through the toolbar executor, the same path a toolbar button
            ' would use.
            goToolbarExecute.ViewFocuslist()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuViewToDoList_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuViewToDoList.Click

        Const sPROC As String = "mnuViewToDoList_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Sends the strategy edit command with False, so the dispatcher opens the To-Do List
            ' rather than the strategy editor.
            Call goOTProcessCallback.CmdRequest(enuCommandId.enuProfile_EditStrategy, False, enuProcessRequire.FocusListOnly)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuViewChartOptions_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuViewChartOptions.Click

        Const sPROC As String = "mnuViewChartOptions_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Chart options also go through the toolbar executor, so menu and toolbar act the same
            ' way.
            goToolbarExecute.ViewChartOptions()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuViewModeBar_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuViewModeBar.Click

        Const sPROC As String = "mnuViewModeBar_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Flips the mode bar's visibility. The check mark and the saved INI value are both
            ' taken from the new state, so all three always agree.
            goToolBars.ModeBarVis = Not goToolBars.ModeBarVis
            mnuViewModeBar.Checked = goToolBars.ModeBarVis
            ' Saved under the literal "ModeBar" key in the options section, so the setting
            ' survives a restart.
            goGlobals.goIni.SaveData(INI_SECT_OPTIONS, "ModeBar", goToolBars.ModeBarVis)
            ' The window is retiled after the change so child windows take up or give back the
            ' mode bar's space.
            Call Retile(False, True)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuViewPortfolio_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuViewPortfolio.Click

        Const sPROC As String = "mnuViewPortfolio_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' The portfolio view is opened through the toolbar executor's brokerage command.
            goToolbarExecute.BrokerageViewPortfolio()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuViewAlerts_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuViewAlerts.Click

        Const sPROC As String = "mnuViewAlerts_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' The alerts view uses the same brokerage path as the portfolio view.
            goToolbarExecute.BrokerageViewAlerts()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuViewToolbars_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuViewToolbars.Click

        Const sPROC As String = "mnuViewToolbars_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Opens the toolbar collection's own settings form through the TB member.
            goToolBars.TB.ShowToolbarsForm()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuMode_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuMode.Click

        Const sPROC As String = "mnuMode_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' Updates Mode menu item states before the dropdown shows.
            Call SetEnabledMenus()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuModeReal_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuModeReal.Click

        Const sPROC As String = "mnuModeReal_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            ' The current process is cancelled before the mode change is sent. The Remote and Game
            ' handlers below follow the same order and differ only in the mode value.
            Call CancelProcess()
            ' Requests real mode with the None requirement.
            Call goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, DrasaDex.enuMode.REAL_MODE, DrasaDex.enuProcessRequire.None)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuModeRemote_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuModeRemote.Click

        Const sPROC As String = "mnuModeRemote_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            Call CancelProcess()
            ' Requests remote mode after the cancel.
            Call goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, DrasaDex.enuMode.REMOTE_MODE, DrasaDex.enuProcessRequire.None)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
    Private Sub mnuModeGame_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles mnuModeGame.Click

        Const sPROC As String = "mnuModeGame_Click"

        Dim sNativeCrashInfo As String = String.Empty

        Try
            Call CancelProcess()
            ' Requests game mode after the cancel.
            Call goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, DrasaDex.enuMode.GAME_MODE, DrasaDex.enuProcessRequire.None)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeCrashInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeCrashInfo, True)
        End Try

    End Sub
End Class
