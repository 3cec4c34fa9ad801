' Ranks a chosen set of trading strategies by how their trades performed over consecutive date
' bins in one timeframe. Initialize must run first: it copies the base profile into a working
' profile, snapshots the voting periods and loads settings and stored results into the fields that
' every later member reads. The UI form raises EditSettings and RunAnalysis. RunAnalysis reruns
' the engine with only the chosen strategies enabled, then hands off to CalculateResults, which
' builds dates and bins and calls RankResults, before SaveResults stores the packed results.
' Settings and selections live in the base profile's INI file, results in one row of a results
' table, and Hide writes the top-ranked strategies back to the base profile.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports DrasaDex
Imports OTUtility2016
Imports OTReportingEngine2016

''' <summary>
''' Gives COM callers fixed class and interface identifiers, so existing COM registrations keep
''' binding to this class across builds.
''' </summary>
<ComClass("DA41C576-2051-489F-BB30-5141ECDF3610", "A8036331-7103-4649-8DBA-868BEA0ACA5B")> _
Public Class CHotStrategyFinder
#Region "Constant Data"
    ''' <summary>
    ''' The working profile's name; its .otp file is deleted and recopied from the base profile on
    ''' each Initialize, and analysis enables strategies inside it.
    ''' </summary>
    Private Const STRATEGY_FINDER_PROFILE_NAME As String = "StrategyFinder"
    Private Const PROFILE_EXT As String = ".otp"

    ''' <summary>
    ''' SaveResults and LoadResults use only the first row of this table, holding the whole run in
    ''' its "ResultsData" binary field.
    ''' </summary>
    Private Const STRATEGY_FINDER_RESULTS_TABLE As String = "StrategyFinderResults"

    ''' <summary>
    ''' Section holding the finder's own settings in the base profile INI, written by SaveSettings
    ''' and read by LoadSettings.
    ''' </summary>
    Private Const INI_SECTION_SETTINGS As String = "Strategy Finder Settings"
    ''' <summary>
    ''' Holds the list of strategies to test as a count plus one numbered key per strategy.
    ''' </summary>
    Private Const INI_SECTION_FINDER_STRATEGIES As String = "Strategy Finder Strategies"

    Private Const INI_SECT_TASK_LIST As String = "To Do List"
    Private Const INI_SECT_STRATEGIES As String = "Strategies"
    ''' <summary>
    ''' Holds the per-strategy check flags from the settings dialog, kept apart from the run list in
    ''' INI_SECTION_FINDER_STRATEGIES.
    ''' </summary>
    Private Const INI_SECT_HSF_STRATEGIES As String = "Hot Strategy Finder Strategies"
    Private Const INI_SECT_GENERAL As String = "General"

    Private Const INI_ITEM_BEST_STRATEGY As String = "Best Strategy"
    Private Const INI_ITEM_ANALYZE_ALL_LISTS As String = "AnalyzeAllLists"
    Private Const INI_ITEM_RUN_LISTS As String = "Run Lists"

    Private Const INI_ITEM_TEST_PERIOD As String = "Test Period"
    Private Const INI_ITEM_TRADES_TO_EVALUATE As String = "Trades To Evaluate"
    Private Const INI_ITEM_TEST_BINS As String = "Test Bins"
    Private Const INI_ITEM_PERIODICITY As String = "Periodicity"
    Private Const INI_ITEM_COMPRESSION As String = "Compression"
    Private Const INI_ITEM_RANK_BY As String = "Rank By"
    Private Const INI_ITEM_PLOT_TOP As String = "Plot Top"

    Private Const INI_ITEM_STRATEGY_EXIT As String = "Strategy Exit"
    Private Const INI_ITEM_STRATEGY_OPTIMIZATION As String = "Strategy Optimization"

    Private Const INI_ITEM_STRATEGIES_COUNT As String = "Strategies Count"
    ''' <summary>
    ''' Key prefix; the index is appended, giving "Strategy_0", "Strategy_1" and so on.
    ''' </summary>
    Private Const INI_ITEM_STRATEGY As String = "Strategy_"

    ''' <summary>
    ''' Must equal the number of codes SetupStatFields assigns, or its ReDim leaves the array too
    ''' short.
    ''' </summary>
    Private Const NUM_STAT_FIELDS As Integer = 8

    Private Const PROGRESS_MIN As Integer = 0
    ''' <summary>
    ''' Four phases each report 0 to 100 and UpdateProgress sums them, so 400 is a complete run.
    ''' </summary>
    Private Const PROGRESS_MAX As Integer = 400
    Private Const PROGRESS_UPDATE_INTERVAL As Integer = 1000

    Private Const FULL_RUN As Short = 2

    ''' <summary>
    ''' Block size for writing the results blob through AppendChunk in SaveResultsDataToBinary.
    ''' </summary>
    Private Const CHUNK_SIZE As Integer = 16384

#End Region
#Region "Member Variables"
    ''' <summary>
    ''' Declared WithEvents so the EditSettings and RunAnalysis handlers below receive the form's
    ''' events.
    ''' </summary>
    Dim WithEvents moStrategyFinderUI As frmHotStrategyFinder

    ''' <summary>
    ''' Profiles folder with a trailing backslash, set in Initialize and used to build the working
    ''' profile path.
    ''' </summary>
    Dim msProfilesPath As String
    Dim msBaseProfile As String
    ''' <summary>
    ''' Full path of the base profile's .otp file, opened as an INI file for settings, selections
    ''' and the final strategy list.
    ''' </summary>
    Dim msBaseProfileINI As String

    ''' <summary>
    ''' Every known strategy, filled ByRef by GetStrategiesInfo in Initialize; its names drive the
    ''' disable, load and selection loops.
    ''' </summary>
    Dim matStrategies() As TypeStrategyRecord
    Dim masStatFields() As String

    ''' <summary>
    ''' Clones of the engine's periods taken in Initialize; RunAnalysis clears the engine's period
    ''' list and rebuilds it from these.
    ''' </summary>
    Dim maoPeriods() As CPeriod

    Dim mtSettings As TypeHotStrategyFinderSettings
    Dim mtRunResults As TypeHotStrategyFinderRunResults

    Dim moSignalWatch As IOTSignalWatch
    Dim moUtility As CUtility

    ''' <summary>
    ''' Set to Nothing by its FormClosed handler, so every user checks for Nothing before touching
    ''' it.
    ''' </summary>
    Dim WithEvents moProgress As frmProgress

    Dim moStrategyFinderChart As IOTGraph

    ''' <summary>
    ''' The four phase values, each 0 to 100, summed by UpdateProgress; RunAnalysis resets all of
    ''' them to 0 before a run.
    ''' </summary>
    Dim mnLoadProgress As Integer
    Dim mnAnalysisProgress As Integer
    Dim mnCalculationProgress As Integer
    Dim mnRankProgress As Integer

#End Region
#Region "Member Events"
    ''' <summary>
    ''' Shows the settings dialog seeded with the current settings and selections. On OK with
    ''' changed settings, it saves them, drops stored results and starts fresh ones, because results
    ''' built under other settings no longer match. Selections are saved on every OK, changed or
    ''' not.
    ''' </summary>
    Private Sub moStrategyFinderUI_EditSettings() _
            Handles moStrategyFinderUI.EditSettings
        Dim sPrevStack As String = String.Empty

        Dim oSCFrm As frmHotStrategyFinderSettings

        Dim bPrev() As Boolean
        Dim tNewSettings As TypeHotStrategyFinderSettings

        Dim dtStrategySelect As DataTable
        Dim lDialogResult As DialogResult

        Try
            oSCFrm = New frmHotStrategyFinderSettings()
            ' Fills bPrev with one flag per strategy from the dialog-selection section; when
            ' matStrategies is empty bPrev stays Nothing.
            LoadStrategySelections(matStrategies, bPrev)

            oSCFrm.Initialize(matStrategies, bPrev, masStatFields, maoPeriods, mtSettings, goGlobals.goIni)
            lDialogResult = oSCFrm.ShowDialog()

            If (lDialogResult = Windows.Forms.DialogResult.OK) Then
                oSCFrm.GetValues(tNewSettings, dtStrategySelect)

                ' CompareTo returns 0 only when the settings match, so any difference leads to a
                ' save and reset.
                If (mtSettings.CompareTo(tNewSettings) <> 0) Then
                    mtSettings = tNewSettings

                    SaveSettings(mtSettings)

                    ' The table row is deleted first so LoadResults cannot bring back results made
                    ' under the old settings; the fresh record holds only test-period dates.
                    ClearResults()
                    GetFreshResults(mtRunResults)

                    moStrategyFinderUI.UpdateSettings(mtSettings, mtRunResults)
                End If

                SaveStrategySelections(dtStrategySelect)
            End If

            ' Reached only when no exception is thrown above; otherwise the form is left to the
            ' catch path.
            oSCFrm.Dispose()

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, True)
        End Try
    End Sub

    Private Sub moStrategyFinderUI_RunAnalysis() _
            Handles moStrategyFinderUI.RunAnalysis
        Dim sPrevStack As String = String.Empty

        Try
            Call RunAnalysis()

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs whether the user or code closes the progress form, so the field never points to a
    ''' disposed form.
    ''' </summary>
    Private Sub moProgress_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
            Handles moProgress.FormClosed
        Dim sPrevStack As String = String.Empty

        Try
            moProgress.Dispose()

            moProgress = Nothing

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, True)
        End Try
    End Sub

#End Region
#Region "Interface Functions"
    ''' <summary>
    ''' Returns True only when every step passes; each failure shows a message and returns the
    ''' default False. Order matters: the working profile is copied before strategies are read, all
    ''' strategies are disabled before the profile opens, and periods are snapshotted before
    ''' LoadSettings because its defaults read maoPeriods(0). The chart and settings are set before
    ''' LoadResults because GetFreshResults reads both. The hosted form's handle is returned through
    ''' nStrategyFinderHandle.
    ''' </summary>
    Public Function Initialize( _
            ByVal sProfilePath As String, _
            ByVal sProfile As String, _
            ByVal oSignalWatch As IOTSignalWatch, _
            ByVal oUtility As CUtility, _
            ByRef oChart As IOTGraph, _
            ByRef anSettings() As Byte, _
            ByVal omdiMain As INSGenericCallback, _
            ByVal hWndmdiMain As IntPtr, _
            ByVal nX As Integer, _
            ByVal nY As Integer, _
            ByVal nWidth As Integer, _
            ByVal nHeight As Integer, _
            ByRef nStrategyFinderHandle As IntPtr) As Boolean
        Dim sPrevStack As String = String.Empty

        Dim nIndex As Integer
        Dim nNumStrats As Integer

        Try
            ' Without the voting engine nothing can start, so this returns False without a
            ' message.
            If (goVote Is Nothing) Then
                Exit Function
            End If

            msProfilesPath = sProfilePath & "\"
            msBaseProfile = sProfile
            msBaseProfileINI = msProfilesPath & msBaseProfile & PROFILE_EXT

            ' An empty or Nothing profile name makes CreateNewStrategyFinderProfile return its
            ' default False.
            If (CreateNewStrategyFinderProfile(sProfile) = False) Then
                MsgBox(TL("Could not create Hot Strategy Finder profile!  Please try again."), MsgBoxStyle.Information, TL("Hot Strategy Finder Startup Error"))
                Exit Function
            End If

            ' Returns the count and fills matStrategies ByRef; a count of 0 or less stops startup.
            nNumStrats = goVote.GetStrategiesInfo(matStrategies, False)

            If (nNumStrats <= 0) Then
                MsgBox(TL("No strategies could be found, please ensure you have at least (%1) strategy before entering Hot Strategy Finder mode.", 1), MsgBoxStyle.Information, TL("Hot Strategy Finder Startup Error"))
                Exit Function
            End If

            ' Every known strategy is set False in the working profile before it opens, so the
            ' engine starts with none enabled.
            Call DisableAllStrategies(matStrategies, msProfilesPath & STRATEGY_FINDER_PROFILE_NAME & PROFILE_EXT)

            If (oSignalWatch.OpenProfile(STRATEGY_FINDER_PROFILE_NAME, True, True) = False) Then
                MsgBox(TL("Could not open the Hot Strategy Finder profile!"), MsgBoxStyle.Information, TL("Hot Strategy Finder Startup Error"))
                Exit Function
            End If

            If (goVote.NumPeriods <= 0) Then
                MsgBox(TL("You must have one TimeFrame enabled to vote before entering Hot Strategy Finder mode."), MsgBoxStyle.Information, TL("Hot Strategy Finder Startup Error"))
                Exit Function
            End If

            goProfile.EnableDataForReports = True
            goProfile.LoadTestSettings()

            ' Sized from NumPeriods, which the check above guarantees is at least 1.
            ReDim maoPeriods(goVote.NumPeriods - 1)

            For nIndex = 0 To goVote.NumPeriods - 1
                maoPeriods(nIndex) = goVote.Period(nIndex).Clone
            Next

            moSignalWatch = oSignalWatch
            moUtility = oUtility
            moStrategyFinderChart = oChart

            ' Fills masStatFields before it is passed to the settings dialog in EditSettings.
            SetupStatFields(masStatFields)

            Call LoadSettings(mtSettings)
            Call LoadResults(mtRunResults)
            ' Drops stored results whose strategy or bin count no longer matches the settings just
            ' loaded.
            Call EnsureResults()

            ' The form is built only after settings and results are loaded, because Initialize
            ' passes both to it.
            moStrategyFinderUI = New frmHotStrategyFinder
            moStrategyFinderUI.Initialize(mtSettings, mtRunResults, moStrategyFinderChart, omdiMain, maoPeriods, anSettings, goGlobals.goIni)
            ' Hosts the form inside the main window without a title bar, placed and sized by the
            ' caller's coordinates.
            MakeChildWindow(moStrategyFinderUI, hWndmdiMain)
            ShowTitleBar(moStrategyFinderUI, False)
            moStrategyFinderUI.Location = New Point(nX, nY)
            moStrategyFinderUI.Size = New Size(nWidth, nHeight)
            moStrategyFinderUI.Show()
            nStrategyFinderHandle = moStrategyFinderUI.Handle
            Initialize = True

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Shuts the finder down: closes any progress form, reads the form's final values before
    ''' disposing it, then optionally writes the plotted strategies to the base profile and stores
    ''' the results the form returned. With no form, only the progress step runs.
    ''' </summary>
    Public Sub Hide()
        Dim sPrevStack As String = String.Empty

        Dim bUpdateProfile As Boolean
        Dim tRunResults As TypeHotStrategyFinderRunResults

        Try
            If moProgress IsNot Nothing Then
                moProgress.Close()
            End If
            If moStrategyFinderUI Is Nothing Then Exit Sub

            moStrategyFinderUI.Hide()
            ' Values must be read before Terminate, Close and Dispose, because they come from the
            ' form itself.
            moStrategyFinderUI.GetValues(bUpdateProfile, tRunResults)
            moStrategyFinderUI.Terminate(goGlobals.goIni)
            moStrategyFinderUI.Close()
            moStrategyFinderUI.Dispose()
            moStrategyFinderUI = Nothing

            If (bUpdateProfile = True) Then
                ' Replaces the base profile's strategy list with the strategies marked for
                ' plotting.
                UpdateProfile(tRunResults)
            End If

            ' Saves the form's copy of the results, not mtRunResults, so edits made in the form
            ' are kept.
            SaveResults(tRunResults)

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Move, Size and Invalidate need the form that Initialize creates; before that they throw, and
    ''' the catch filter decides whether the error is logged.
    ''' </summary>
    Public Sub Move(ByVal nX As Integer, ByVal nY As Integer)
        Dim sPrevStack As String = String.Empty

        Try
            moStrategyFinderUI.Location = New Point(nX, nY)

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, False)
        End Try
    End Sub

    Public Sub Size(ByVal nWidth As Integer, ByVal nHeight As Integer)
        Dim sPrevStack As String = String.Empty

        Try
            moStrategyFinderUI.Size = New Size(nWidth, nHeight)

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, False)
        End Try
    End Sub

    Public Sub Invalidate()
        Dim sPrevStack As String = String.Empty

        Try
            moStrategyFinderUI.InvalidatePicBox()

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Scales symbol progress to 0 to 100. For example, 3 of 12 gives 25; with Option Strict Off
    ''' the Double result is rounded into the Integer, so 1 of 8 (12.5) becomes 12.
    ''' </summary>
    Public Sub UpdateAnalysisProgress(ByVal nSymbol As Integer, ByVal nNumSymbols As Integer)
        Dim sPrevStack As String = String.Empty

        Try
            ' A zero count would divide by zero and a negative index would give negative progress,
            ' so both are ignored.
            If (nNumSymbols <= 0) Then Exit Sub
            If (nSymbol < 0) Then Exit Sub

            mnAnalysisProgress = (nSymbol / nNumSymbols) * 100

            Call UpdateProgress()

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Always returns the working profile's name.
    ''' </summary>
    Public ReadOnly Property ProfileName() As String
        Get
            Dim sPrevStack As String = String.Empty

            Try

                ProfileName = STRATEGY_FINDER_PROFILE_NAME

            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sPrevStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sPrevStack, False)
            End Try
        End Get
    End Property

#End Region
#Region "Analysis"
    ''' <summary>
    ''' Resets progress, empties the results store, enables only the chosen strategies in the
    ''' working profile and reloads them into the engine. It then rebuilds the period list so only
    ''' the chosen timeframe is analyzed, runs tests up to the current market date, and computes,
    ''' saves and shows the ranking.
    ''' </summary>
    Private Sub RunAnalysis()
        Dim nSymbol As Integer
        Dim tRunResults As TypeHotStrategyFinderRunResults
        Dim nPeriodID As Integer

        Dim datePeriodEndDate As DateTime

        Dim oAnalyzePeriod As CPeriod
        Dim oReportPeriod As CPeriod

        Dim oWindowInfo As IWindowInfo

        ' Both checks run before the Try, so a failed check shows its message without setting the
        ' busy cursor.
        If (mtSettings.nNumStrategiesToTest <= 0) Then
            MsgBox(TL("You do not have any strategies selected to test.") & vbNewLine & TL("Please go into the Hot Strategy Finder settings and enable at least (%1) strategy to test.", 1), MsgBoxStyle.Information, TL("Hot Strategy Finder Analysis Error"))
            Exit Sub
        End If

        ' GetPeriod looks for the settings' periodicity and compression among the snapshot periods
        ' and returns Nothing when that timeframe is not among them.
        oAnalyzePeriod = CPortfolioSimulation.GetPeriod(mtSettings.nPeriodicity, mtSettings.nCompression, maoPeriods)

        If (oAnalyzePeriod Is Nothing) Then
            MsgBox(TL("The selected timeframe want not found..") & vbNewLine & TL("Please go into the Hot Strategy Finder settings and set the desired timeframe to run against.", 1), MsgBoxStyle.Information, TL("Hot Strategy Finder Analysis Error"))
            Exit Sub
        End If

        Try
            goMouse.Busy()

            mnLoadProgress = 0
            mnAnalysisProgress = 0
            mnCalculationProgress = 0
            mnRankProgress = 0

            ' Closing a leftover progress form fires FormClosed, which disposes it and clears the
            ' field before a new one is made.
            If (moProgress IsNot Nothing) Then
                moProgress.Close()
            End If

            moSignalWatch.MainWindowDetails(oWindowInfo)

            moProgress = New frmProgress
            ' The progress form is given the main window's handle and the 0 to 400 range that
            ' matches the four summed phases.
            moProgress.Initialize(PROGRESS_MIN, PROGRESS_MAX, New IntPtr(oWindowInfo.Handle), TL("Hot Strategy Finder Progress"), False)
            moProgress.Message = TL("Please wait while strategy finder analysis completes.")
            moProgress.Show()
            moProgress.Refresh()
            ' Pumps messages so the progress form paints before the long blocking work starts.
            If goProcess IsNot Nothing Then
                goProcess.DoEvents(False)
            End If

            mnLoadProgress = 10
            Call UpdateProgress()

            ' The results store is detached, deleted and recreated for the working profile, so the
            ' orders CalculateResults reads come only from this run.
            moUtility.SetDBResults(Nothing)
            moUtility.DeleteResults(STRATEGY_FINDER_PROFILE_NAME)
            moUtility.InitializeResults(STRATEGY_FINDER_PROFILE_NAME)

            mnLoadProgress = 30
            Call UpdateProgress()

            ' Stores True only when the run-list option is all lists in the profile; any other
            ' option stores False.
            goProfileIni.SaveData(INI_SECT_TASK_LIST, INI_ITEM_ANALYZE_ALL_LISTS, mtSettings.nList = enuListRunOptions.enuAllListsInProfile)

            ' First every known strategy is set False, then the loop below marks each selected
            ' strategy True.
            DisableAllStrategies(matStrategies, msProfilesPath & STRATEGY_FINDER_PROFILE_NAME & PROFILE_EXT)

            For nSymbol = 0 To mtSettings.nNumStrategiesToTest - 1
                goProfileIni.SaveData(INI_SECT_STRATEGIES, mtSettings.asStrategiesToTest(nSymbol), True)
            Next

            mnLoadProgress = 50
            Call UpdateProgress()

            goMouse.Reset()

            ' The engine is reset before LoadStrategies so it reloads from the working profile
            ' with only the selected strategies enabled.
            goVote.Reset()

            goVotingEngineLib.ForceGC()

            goVote.LoadStrategies(msProfilesPath & STRATEGY_FINDER_PROFILE_NAME & PROFILE_EXT, goProfile.ProfileMode, Nothing, False)
            goOTProcessCallback.UpdateAllStrategyTables()

            goMouse.Busy()

            mnLoadProgress = 90
            Call UpdateProgress()

            ' Each snapshot period is added back as a new copy. Only the period matching both
            ' periodicity and compression analyzes, and pattern analysis is off for all: with
            ' three periods where only the second matches, only the second gets Analyze.
            goVote.ClearPeriods()
            For nPeriodID = 0 To maoPeriods.Length - 1
                oReportPeriod = New CPeriod(maoPeriods(nPeriodID))
                If (oAnalyzePeriod.Periodicity = maoPeriods(nPeriodID).Periodicity _
                        AndAlso oAnalyzePeriod.Compression = maoPeriods(nPeriodID).Compression) Then
                    oReportPeriod.Analyze = True
                    oReportPeriod.AnalyzeStrategies = True
                Else
                    oReportPeriod.Analyze = False
                    oReportPeriod.AnalyzeStrategies = False
                End If
                oReportPeriod.AnalyzePatterns = False
                goVote.AddPeriod(oReportPeriod)
            Next nPeriodID

            ' The end date is the market date of the default trade period at the chosen
            ' timeframe's base periodicity and compression; it is passed below as both start and
            ' end date.
            datePeriodEndDate = moSignalWatch.GetMarketDate(goTradePeriodMgr.DefaultTP(oAnalyzePeriod.BasePeriodicity, oAnalyzePeriod.BaseCompression))

            mnLoadProgress = 100
            Call UpdateProgress()

            goOTProcessCallback.RunTestsAndSignals(True, True, datePeriodEndDate, datePeriodEndDate, FULL_RUN, False, enuNeuralNetworkPass.enuAnalyze, False, False, False)

            ' CalculateResults reads the orders this run wrote and fills tRunResults; SaveResults
            ' stores them before the form shows them.
            Call CalculateResults(tRunResults)
            Call SaveResults(tRunResults)
            moStrategyFinderUI.DisplayResults(tRunResults, Nothing)

            moProgress.Message = TL("Analysis has completed.")
            moProgress.UpdateProgress(PROGRESS_MAX)
            ' Closing fires FormClosed, which disposes the progress form and sets the field to
            ' Nothing.
            moProgress.Close()

        Finally
            goMouse.Done()
        End Try
    End Sub

    ''' <summary>
    ''' Recreates the working profile in the PROFILES folder under AppPath: it deletes any old .ldb
    ''' lock file and .otp file, then copies the named profile's .otp. If the .otp is still present
    ''' after Kill it returns False; a Nothing or empty name also returns the default False.
    ''' </summary>
    Private Function CreateNewStrategyFinderProfile(ByVal sProfileToCopy As String) As Boolean
        Dim sProfilePath As String

        sProfilePath = AppPath() & "\PROFILES\"

        If (sProfileToCopy IsNot Nothing AndAlso sProfileToCopy.Length > 0) Then
            If (Len(Dir(sProfilePath & STRATEGY_FINDER_PROFILE_NAME & ".ldb")) > 0) Then
                Kill(sProfilePath & STRATEGY_FINDER_PROFILE_NAME & ".ldb")
            End If

            If (Len(Dir(sProfilePath & STRATEGY_FINDER_PROFILE_NAME & ".otp")) > 0) Then
                Kill(sProfilePath & STRATEGY_FINDER_PROFILE_NAME & ".otp")
            End If

            If (Len(Dir(sProfilePath & STRATEGY_FINDER_PROFILE_NAME & ".otp")) > 0) Then
                CreateNewStrategyFinderProfile = False
                Exit Function
            End If

            FileCopy(sProfilePath & sProfileToCopy & PROFILE_EXT, sProfilePath & STRATEGY_FINDER_PROFILE_NAME & PROFILE_EXT)

            CreateNewStrategyFinderProfile = True
        End If
    End Function

    ''' <summary>
    ''' Reads each setting from the base profile with a default; the timeframe defaults come from
    ''' maoPeriods(0), so the period snapshot must exist first.
    ''' </summary>
    Private Sub LoadSettings(ByRef tSettings As TypeHotStrategyFinderSettings)
        Dim oIni As CIni
        Dim nStrat As Integer

        oIni = New CIni(msBaseProfileINI, "INI")

        tSettings.nList = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_RUN_LISTS, CInt(enuListRunOptions.enuCurrentList))
        tSettings.nTestPeriod = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_TEST_PERIOD, CInt(enuSimulationPeriod.enuBoth))
        tSettings.nTradeType = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_TRADES_TO_EVALUATE, CInt(enuTradeTypes.enuBoth))
        tSettings.nNumBins = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_TEST_BINS, 5)
        tSettings.nPeriodicity = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_PERIODICITY, CInt(maoPeriods(0).Periodicity))
        tSettings.nCompression = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_COMPRESSION, maoPeriods(0).Compression)
        tSettings.sRankBy = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_RANK_BY, "PPT*NT")
        tSettings.nPlotTop = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_PLOT_TOP, 4)

        tSettings.nStrategyExitType = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_STRATEGY_EXIT, CInt(enuStrategyExitType.enuNextPivotPoint))
        tSettings.nStrategyOptimizationType = oIni.LoadData(INI_SECTION_SETTINGS, INI_ITEM_STRATEGY_OPTIMIZATION, CInt(enuStrategyOptimizationType.enuNonOptimized))

        ' A saved count above 0 means the list was stored by SaveSettings and is read back key by
        ' key.
        tSettings.nNumStrategiesToTest = oIni.LoadData(INI_SECTION_FINDER_STRATEGIES, INI_ITEM_STRATEGIES_COUNT, 0)
        If (tSettings.nNumStrategiesToTest > 0) Then
            ReDim tSettings.asStrategiesToTest(tSettings.nNumStrategiesToTest - 1)
            For nStrat = 0 To tSettings.nNumStrategiesToTest - 1
                tSettings.asStrategiesToTest(nStrat) = oIni.LoadData(INI_SECTION_FINDER_STRATEGIES, INI_ITEM_STRATEGY & CStr(nStrat), "")
            Next
        Else
            ' Without a saved list, the test set is built from strategies enabled in the base
            ' profile: if B and C of A, B and C are True, the list becomes {B, C} with count 2.
            For nStrat = 0 To matStrategies.Length - 1
                If (oIni.LoadData(INI_SECT_STRATEGIES, matStrategies(nStrat).sName, False) = True) Then
                    ReDim Preserve tSettings.asStrategiesToTest(tSettings.nNumStrategiesToTest)
                    tSettings.asStrategiesToTest(tSettings.nNumStrategiesToTest) = matStrategies(nStrat).sName
                    tSettings.nNumStrategiesToTest = tSettings.nNumStrategiesToTest + 1
                End If
            Next
        End If

        ' A base profile without the settings section gets the defaults written now, and results
        ' left from any earlier setup are dropped.
        If (oIni.IsExistSection(INI_SECTION_SETTINGS) = False) Then
            Call ClearResults()
            Call SaveSettings(tSettings)
        End If

        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' Writes every setting to the base profile. The strategy section is deleted first so old keys
    ''' beyond the new count do not remain: going from 5 strategies to 3 would otherwise leave
    ''' Strategy_3 and Strategy_4 behind.
    ''' </summary>
    Private Sub SaveSettings(ByVal tSettings As TypeHotStrategyFinderSettings)
        Dim oIni As CIni
        Dim nStrat As Integer

        oIni = New CIni(msBaseProfileINI, "INI")

        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_RUN_LISTS, CInt(tSettings.nList))
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_TEST_PERIOD, CInt(tSettings.nTestPeriod))
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_TRADES_TO_EVALUATE, CInt(tSettings.nTradeType))
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_TEST_BINS, tSettings.nNumBins)
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_PERIODICITY, CInt(tSettings.nPeriodicity))
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_COMPRESSION, CInt(tSettings.nCompression))
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_RANK_BY, tSettings.sRankBy)
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_PLOT_TOP, tSettings.nPlotTop)

        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_STRATEGY_EXIT, CInt(tSettings.nStrategyExitType))
        oIni.SaveData(INI_SECTION_SETTINGS, INI_ITEM_STRATEGY_OPTIMIZATION, CInt(tSettings.nStrategyOptimizationType))

        oIni.DeleteSection(INI_SECTION_FINDER_STRATEGIES)
        oIni.SaveData(INI_SECTION_FINDER_STRATEGIES, INI_ITEM_STRATEGIES_COUNT, tSettings.nNumStrategiesToTest)
        For nStrat = 0 To tSettings.nNumStrategiesToTest - 1
            oIni.SaveData(INI_SECTION_FINDER_STRATEGIES, INI_ITEM_STRATEGY & CStr(nStrat), tSettings.asStrategiesToTest(nStrat))
        Next

        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the rank-by codes offered in the settings dialog; RankResults matches sRankBy against
    ''' these same strings, and entry 0 is the LoadSettings default.
    ''' </summary>
    Private Sub SetupStatFields(ByRef asRankFields() As String)
        ReDim asRankFields(NUM_STAT_FIELDS - 1)

        asRankFields(0) = "PPT*NT"
        asRankFields(1) = "NT"
        asRankFields(2) = "NL"
        asRankFields(3) = "NS"
        asRankFields(4) = "HR"
        asRankFields(5) = "APR"
        asRankFields(6) = "PPT"
        asRankFields(7) = "P%"
    End Sub

    ''' <summary>
    ''' Uses the chosen timeframe's base periodicity to get the chart's data provider, builds the
    ''' test dates and splits them into bins. For each strategy it loads orders and computes per-bin
    ''' and whole-range statistics, then ranks them. If there are no dates or bins it exits before
    ''' atResults is allocated.
    ''' </summary>
    Private Sub CalculateResults(ByRef tRunResults As TypeHotStrategyFinderRunResults)
        Dim oOriginalData() As COrderData
        Dim oFilteredData() As COrderData
        Dim oRestoreData() As COrderData
        Dim nBin As Integer
        Dim nStrategy As Integer
        Dim obINSDP As CNSDPBase
        Dim oOrders As COrders
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim oReportPeriod As CPeriod

        oReportPeriod = CPortfolioSimulation.GetPeriod(mtSettings.nPeriodicity, mtSettings.nCompression, maoPeriods)

        If (oReportPeriod IsNot Nothing) Then
            nPeriodicity = oReportPeriod.BasePeriodicity
            nCompression = oReportPeriod.BaseCompression
        Else
            nPeriodicity = mtSettings.nPeriodicity
            nCompression = mtSettings.nCompression
        End If

        ' The chart object must also implement INSChart; otherwise the cast throws.
        obINSDP = CType(moStrategyFinderChart, INSChart).DPEx(nPeriodicity, nCompression)

        Call GetTestPeriodDates(obINSDP, tRunResults)
        Call CreateDates(obINSDP, tRunResults)

        If (tRunResults.adDate Is Nothing) Then Exit Sub

        tRunResults.atBins = CreateBins(tRunResults.adDate)

        If (tRunResults.atBins Is Nothing) Then Exit Sub

        ' One entry per strategy; abPlot starts all False until RankResults marks the top
        ' strategies.
        ReDim tRunResults.atResults(mtSettings.nNumStrategiesToTest - 1)
        ReDim tRunResults.abPlot(mtSettings.nNumStrategiesToTest - 1)

        ReDim tRunResults.afBinMinValues(mtSettings.nNumBins - 1)
        ReDim tRunResults.afBinMaxValues(mtSettings.nNumBins - 1)

        ' One COrders object serves every strategy: the first call opens the strategy's orders
        ' table and later calls switch to the next strategy's table.
        oOrders = New COrders(goDBResults)
        oOrders.BTFilterDisabled = True

        For nStrategy = 0 To mtSettings.nNumStrategiesToTest - 1
            ReDim tRunResults.atResults(nStrategy).atBinStats(mtSettings.nNumBins - 1)
            tRunResults.atResults(nStrategy).sStrategy = mtSettings.asStrategiesToTest(nStrategy)

            If (nStrategy = 0) Then
                oOrders.InitializeDB(mtSettings.asStrategiesToTest(nStrategy), String.Empty)
            Else
                oOrders.ChangeOrdersTable(mtSettings.asStrategiesToTest(nStrategy))
            End If

            oOrders.LoadOrders(mtSettings.nPeriodicity, mtSettings.nCompression)

            If (oOrders.OrderData IsNot Nothing) Then
                ' Array.Clone keeps the full order set, because each bin replaces OrderData with a
                ' filtered subset and the original is restored after every bin.
                oOriginalData = oOrders.OrderData.Clone

                For nBin = 0 To tRunResults.atBins.Length - 1
                    oFilteredData = oOrders.FilterOrderData(tRunResults.atBins(nBin).dDateBegin, tRunResults.atBins(nBin).dDateEnd, mtSettings.nTradeType)
                    oOrders.OrderData = oFilteredData
                    tRunResults.atResults(nStrategy).atBinStats(nBin).nNT = oOrders.NumberofTrades(Nothing, False, enuTradeTypes.enuBoth)
                    tRunResults.atResults(nStrategy).atBinStats(nBin).nNL = oOrders.NumberofTrades(Nothing, False, enuTradeTypes.enuLongs)
                    tRunResults.atResults(nStrategy).atBinStats(nBin).nNS = oOrders.NumberofTrades(Nothing, False, enuTradeTypes.enuShorts)
                    tRunResults.atResults(nStrategy).atBinStats(nBin).fHR = Math.Round(oOrders.AverageHitRate(Nothing, False, enuTradeTypes.enuBoth), 2)
                    tRunResults.atResults(nStrategy).atBinStats(nBin).fAPR = Math.Round(oOrders.AverageAPROffProfitPct(Nothing, False, enuTradeTypes.enuBoth), 2)
                    tRunResults.atResults(nStrategy).atBinStats(nBin).fPPT = Math.Round(oOrders.AverageNetProfit(Nothing, False, enuTradeTypes.enuBoth), 2)
                    tRunResults.atResults(nStrategy).atBinStats(nBin).fPPercent = Math.Round(oOrders.AverageNetProfitPct(Nothing, False, enuTradeTypes.enuBoth), 2)
                    ' PPT*NT is the rounded average profit times the trade count, for example
                    ' 12.35 × 4 = 49.4.
                    tRunResults.atResults(nStrategy).atBinStats(nBin).fPPTNT = Math.Round(tRunResults.atResults(nStrategy).atBinStats(nBin).fPPT * tRunResults.atResults(nStrategy).atBinStats(nBin).nNT, 2)

                    oOrders.OrderData = oOriginalData
                Next nBin
            End If

            ' Bin 0 holds the newest dates, so the whole range runs from the last bin's begin
            ' (oldest) to bin 0's end (newest).
            oRestoreData = oOrders.FilterOrderData(tRunResults.atBins(tRunResults.atBins.Length - 1).dDateBegin, tRunResults.atBins(0).dDateEnd, mtSettings.nTradeType)

            oOrders.OrderData = oRestoreData
            tRunResults.atResults(nStrategy).tCumulativeStats.nNT = oOrders.NumberofTrades(Nothing, False, enuTradeTypes.enuBoth)
            tRunResults.atResults(nStrategy).tCumulativeStats.nNL = oOrders.NumberofTrades(Nothing, False, enuTradeTypes.enuLongs)
            tRunResults.atResults(nStrategy).tCumulativeStats.nNS = oOrders.NumberofTrades(Nothing, False, enuTradeTypes.enuShorts)
            tRunResults.atResults(nStrategy).tCumulativeStats.fHR = Math.Round(oOrders.AverageHitRate(Nothing, False, enuTradeTypes.enuBoth), 2)
            tRunResults.atResults(nStrategy).tCumulativeStats.fAPR = Math.Round(oOrders.AverageAPROffProfitPct(Nothing, False, enuTradeTypes.enuBoth), 2)
            tRunResults.atResults(nStrategy).tCumulativeStats.fPPT = Math.Round(oOrders.AverageNetProfit(Nothing, False, enuTradeTypes.enuBoth), 2)
            tRunResults.atResults(nStrategy).tCumulativeStats.fPPercent = Math.Round(oOrders.AverageNetProfitPct(Nothing, False, enuTradeTypes.enuBoth), 2)
            tRunResults.atResults(nStrategy).tCumulativeStats.fPPTNT = Math.Round(tRunResults.atResults(nStrategy).tCumulativeStats.fPPT * tRunResults.atResults(nStrategy).tCumulativeStats.nNT, 2)

            ' Progress by strategies done: after the 2nd of 4 strategies it is (2 / 4) × 100 = 50.
            mnCalculationProgress = ((nStrategy + 1) / mtSettings.nNumStrategiesToTest) * 100
            Call UpdateProgress()
        Next nStrategy

        oOrders.Dispose()

        Call RankResults(tRunResults)

    End Sub

    ''' <summary>
    ''' Puts each strategy-and-bin value in a table, ranks the strategies within each bin by
    ''' descending value (equal values share a rank), then averages each strategy's ranks over the
    ''' bins. The lowest average gets overall rank 1, and the first nPlotTop strategies are marked
    ''' for plotting. Per-bin maximum and minimum values are stored for the chart.
    ''' </summary>
    Private Sub RankResults(ByRef tRunResults As TypeHotStrategyFinderRunResults)
        Dim nStrategy As Integer
        Dim nBin As Integer

        Dim fValue As Single
        Dim fLastValue As Single
        Dim fAvgRank As Single
        Dim fAVGTot As Single
        Dim nCurrStrat As Integer

        Dim nRank As Integer

        Dim oActView As DataView
        Dim oAVGView As DataView

        Dim oDataColumn(1) As DataColumn
        Dim oDataTable As DataTable
        Dim oAVGTable As DataTable
        Dim oDataRow As DataRow

        If (tRunResults.atResults Is Nothing) Then Exit Sub

        oDataTable = New DataTable()
        oDataTable.Columns.Add("Index", System.Type.GetType("System.Int32"))
        oDataTable.Columns.Add("Bin", System.Type.GetType("System.Int32"))
        oDataTable.Columns.Add("BinValue", System.Type.GetType("System.Single"))
        oDataTable.Columns.Add("Rank", System.Type.GetType("System.Single"))
        ' The composite key (Index, Bin) allows each strategy-and-bin pair only once.
        With oDataTable
            oDataColumn(0) = .Columns("Index")
            oDataColumn(1) = .Columns("Bin")
            .PrimaryKey = oDataColumn
        End With

        oAVGTable = New DataTable()
        oAVGTable.Columns.Add("Index", System.Type.GetType("System.Int32"))
        oAVGTable.Columns.Add("Rank", System.Type.GetType("System.Single"))
        oAVGTable.Columns.Add("RankAvg", System.Type.GetType("System.Single"))
        With oAVGTable
            ReDim oDataColumn(0)
            oDataColumn(0) = .Columns("Index")
            .PrimaryKey = oDataColumn
        End With

        For nStrategy = 0 To mtSettings.nNumStrategiesToTest - 1
            ReDim tRunResults.atResults(nStrategy).afBinStatValues(mtSettings.nNumBins - 1)
            For nBin = 0 To mtSettings.nNumBins - 1
                oDataRow = oDataTable.NewRow
                oDataRow("Index") = nStrategy
                oDataRow("Bin") = nBin

                ' Option Compare Text makes these string matches case-insensitive.
                Select Case mtSettings.sRankBy

                    Case "PPT*NT" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).fPPTNT
                    Case "NT" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).nNT
                    Case "NL" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).nNL
                    Case "NS" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).nNS
                    Case "HR" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).fHR
                    Case "APR" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).fAPR
                    Case "PPT" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).fPPT
                    Case "P%" : fValue = tRunResults.atResults(nStrategy).atBinStats(nBin).fPPercent
                End Select

                oDataRow("BinValue") = fValue
                oDataRow("Rank") = CShort(0)
                oDataTable.Rows.Add(oDataRow)
                tRunResults.atResults(nStrategy).afBinStatValues(nBin) = fValue
            Next nBin
        Next nStrategy

        mnRankProgress = 30
        Call UpdateProgress()

        oActView = New DataView(oDataTable)
        ' Sorting by bin and then descending value puts the best value first in each bin's
        ' filtered view.
        oActView.Sort = "[Bin] Asc, [BinValue] Desc"

        For nBin = 0 To mtSettings.nNumBins - 1
            oActView.RowFilter = "[Bin] = " & CStr(nBin)
            For nStrategy = 0 To oActView.Count - 1
                ' A value within 0.0001 of the previous row's value takes the same rank; otherwise
                ' the rank is the row position plus 1, so values 50, 50, 30 rank 1, 1, 3.
                If ((nStrategy = 0) Or (Math.Abs(fLastValue - CSng(oActView(nStrategy)("BinValue"))) > 0.0001F)) Then
                    oActView(nStrategy)("Rank") = nStrategy + 1
                    fLastValue = CSng(oActView(nStrategy)("BinValue"))
                    nRank = nStrategy + 1
                Else
                    oActView(nStrategy)("Rank") = nRank
                End If

                ' The first row of a bin is its maximum and the last its minimum; with a single
                ' strategy only the maximum is written, because the first branch wins.
                If (nStrategy = 0) Then
                    nCurrStrat = CInt(oActView(nStrategy)("Index"))
                    tRunResults.afBinMaxValues(nBin) = CSng(oActView(nStrategy)("BinValue"))
                ElseIf (nStrategy = oActView.Count - 1) Then
                    nCurrStrat = CInt(oActView(nStrategy)("Index"))
                    tRunResults.afBinMinValues(nBin) = CSng(oActView(nStrategy)("BinValue"))
                End If
            Next nStrategy
        Next nBin

        mnRankProgress = 50
        Call UpdateProgress()

        ' The average divides the summed ranks by nNumBins: ranks 1, 3 and 2 over three bins
        ' average 2.0.
        For nStrategy = 0 To mtSettings.nNumStrategiesToTest - 1
            oActView.RowFilter = "[Index] = " & CStr(nStrategy)
            For nBin = 0 To oActView.Count - 1
                fAVGTot += CSng(oActView(nBin)("Rank"))
            Next nBin
            fAvgRank = fAVGTot / mtSettings.nNumBins
            oDataRow = oAVGTable.NewRow
            oDataRow("Index") = nStrategy
            oDataRow("RankAvg") = fAvgRank
            oDataRow("Rank") = CShort(0)
            oAVGTable.Rows.Add(oDataRow)
            fAVGTot = 0
        Next nStrategy

        mnRankProgress = 80
        Call UpdateProgress()

        oAVGView = New DataView(oAVGTable)
        ' Ascending order puts the lowest average rank, the most consistent top placer, first.
        oAVGView.Sort = "[RankAvg] Asc"

        For nBin = 0 To oAVGView.Count - 1
            nCurrStrat = CInt(oAVGView(nBin)("Index"))
            tRunResults.atResults(nCurrStrat).nRank = nBin + 1
            ' With nPlotTop 4, positions 0 to 3 in the sorted view are marked for plotting.
            If (nBin <= mtSettings.nPlotTop - 1) Then
                tRunResults.abPlot(nCurrStrat) = True
            End If
        Next nBin

        mnRankProgress = 100
        Call UpdateProgress()

    End Sub

    ''' <summary>
    ''' Works out backtest and forward-test dates from the engine's analyze settings. A floating
    ''' backtest ends at dBTEndDate and starts nLenBT-1 bars earlier, so both ends count: 100 bars
    ''' start 99 bars back. The forward test runs nLenFT bars past the end. A fixed backtest uses
    ''' its stored dates and projects to now.
    ''' </summary>
    Private Sub GetTestPeriodDates(ByVal oDP As CNSDPBase, ByRef tRunResults As TypeHotStrategyFinderRunResults)
        Dim dateTestStart As DateTime
        Dim dateTestEnd As DateTime
        Dim dateProjection As DateTime
        Dim oAnalyzePeriod As CPeriod
        Dim oTradePeriod As INSTradePeriodPC
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim tSettings As TypeAnalyzeSettings

        oAnalyzePeriod = CPortfolioSimulation.GetPeriod(mtSettings.nPeriodicity, mtSettings.nCompression, maoPeriods)

        If (oAnalyzePeriod IsNot Nothing) Then
            nPeriodicity = oAnalyzePeriod.BasePeriodicity
            nCompression = oAnalyzePeriod.BaseCompression
        Else
            nPeriodicity = mtSettings.nPeriodicity
            nCompression = mtSettings.nCompression
        End If

        ' The analyze settings are looked up with the configured timeframe, while the trade period
        ' uses the base periodicity and compression found above.
        Call moSignalWatch.GetAnalyzeSettings(mtSettings.nPeriodicity, mtSettings.nCompression, tSettings)

        oTradePeriod = oDP.TradePeriod(nPeriodicity, nCompression)

        If (tSettings.bFloatingBacktest = True) Then
            dateTestStart = oTradePeriod.DateBarsAfter(tSettings.dBTEndDate, -(tSettings.nLenBT - 1))
            dateTestEnd = tSettings.dBTEndDate
            dateProjection = oTradePeriod.DateBarsAfter(dateTestEnd, tSettings.nLenFT)
        Else
            dateTestStart = tSettings.dBTFixedStartDate
            dateTestEnd = tSettings.dBTFixedEndDate
            dateProjection = Now()
        End If

        tRunResults.dBTStartDate = dateTestStart
        tRunResults.dBTEndDate = dateTestEnd

        ' The forward test starts where the backtest ends, so the two ranges share that date.
        tRunResults.dFTStartDate = dateTestEnd
        tRunResults.dFTEndDate = dateProjection
    End Sub

    ''' <summary>
    ''' Chooses the range for the test-period setting: backtest start to end, forward test from
    ''' backtest end to forward end, or both from backtest start to forward end. Dates outside the
    ''' data are replaced by its bounds and snapped to trade dates, then adDate is filled with every
    ''' trade date in between, both ends included.
    ''' </summary>
    Private Sub CreateDates(ByVal oDP As CNSDPBase, ByRef tRunResults As TypeHotStrategyFinderRunResults)
        Dim dStartDate As DateTime
        Dim dEndDate As DateTime
        Dim dCurr As DateTime
        Dim dMin As DateTime
        Dim dMax As DateTime
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim oTradePeriod As INSTradePeriodPC
        Dim nNumDates As Integer
        Dim nDate As Integer
        Dim oPeriod As CPeriod

        If (oDP Is Nothing) Then Exit Sub

        oPeriod = CPortfolioSimulation.GetPeriod(mtSettings.nPeriodicity, mtSettings.nCompression, maoPeriods)

        If (oPeriod IsNot Nothing) Then
            nPeriodicity = oPeriod.BasePeriodicity
            nCompression = oPeriod.BaseCompression
        Else
            nPeriodicity = mtSettings.nPeriodicity
            nCompression = mtSettings.nCompression
        End If

        goProcess.ProcessMajor = TL("Creating date range for strategy finder report.")

        Select Case mtSettings.nTestPeriod

            Case enuSimulationPeriod.enuBackTest
                dStartDate = tRunResults.dBTStartDate
                dEndDate = tRunResults.dBTEndDate

            Case enuSimulationPeriod.enuForwardTest
                dStartDate = tRunResults.dBTEndDate
                dEndDate = tRunResults.dFTEndDate

            Case enuSimulationPeriod.enuBoth
                dStartDate = tRunResults.dBTStartDate
                dEndDate = tRunResults.dFTEndDate
        End Select

        oTradePeriod = oDP.TradePeriod(nPeriodicity, nCompression)

        oTradePeriod.GetDateBounds(dMin, dMax)

        If (oTradePeriod.IsValidDate(dStartDate) = False) Then
            dStartDate = dMin
        End If
        If (oTradePeriod.IsValidDate(dEndDate) = False) Then
            dEndDate = dMax
        End If

        dStartDate = oTradePeriod.MakeTradeDate(dStartDate)
        dEndDate = oTradePeriod.MakeTradeDate(dEndDate)

        ' Bars between plus one counts both ends: 9 bars between gives 10 dates.
        nNumDates = oTradePeriod.NumTradeBarsBetween(dStartDate, dEndDate) + 1

        ' Leaves adDate as Nothing, which CalculateResults checks before building bins.
        If (nNumDates <= 0) Then Exit Sub

        ReDim tRunResults.adDate(nNumDates - 1)

        dCurr = dStartDate
        ' nDate is still its default 0 here, so the start date goes in the first slot.
        tRunResults.adDate(nDate) = dCurr

        nDate = 1

        ' Each step moves to the next trade date until the end date is reached, filling the array
        ' in order.
        While (dCurr < dEndDate)
            dCurr = oTradePeriod.NextTradeDate(dCurr)
            tRunResults.adDate(nDate) = dCurr
            nDate = nDate + 1
        End While

        goProcess.ProcessMajor = TL("Done.")

    End Sub

    ''' <summary>
    ''' Splits the dates into nNumBins bins by integer division, walking back from the newest date,
    ''' so bin 0 is the latest period. A bin closes when nDatesPerBin dates are counted or index 0
    ''' is reached; its begin date becomes the next bin's end, so adjacent bins share a boundary
    ''' date. Dates left over by the division, at the oldest end, fall in no bin.
    ''' </summary>
    Private Function CreateBins(ByVal adDate() As DateTime) As TypeHotStrategyFinderBin()
        Dim nDate As Integer
        Dim nBin As Integer
        Dim nDatesPerBin As Integer
        Dim nDatesCurrBin As Integer
        Dim dCurrEndDate As DateTime
        Dim atBins() As TypeHotStrategyFinderBin

        nDatesPerBin = (adDate.Length \ mtSettings.nNumBins)

        ' With fewer dates than bins, each bin would be empty, so the function returns its default
        ' Nothing.
        If (nDatesPerBin <= 0) Then Exit Function

        ReDim atBins(mtSettings.nNumBins - 1)
        ' Arrays are reference types, so filling atBins below also fills the array already
        ' assigned as the return value.
        CreateBins = atBins

        dCurrEndDate = adDate(adDate.Length - 1)
        For nDate = adDate.Length To 0 Step -1
            If (nDatesCurrBin >= nDatesPerBin) Or (nDate = 0) Then
                atBins(nBin).dDateBegin = adDate(nDate)
                atBins(nBin).dDateEnd = dCurrEndDate

                dCurrEndDate = adDate(nDate)

                nDatesCurrBin = 0
                nBin = nBin + 1
            End If

            nDatesCurrBin = nDatesCurrBin + 1

            If (nBin >= mtSettings.nNumBins) Then Exit For

        Next nDate
    End Function

#End Region
#Region "Save / Load"
    ''' <summary>
    ''' Keeps the results as a single row: it edits the first row if one exists, or adds one, then
    ''' writes the packed data into "ResultsData".
    ''' </summary>
    Private Sub SaveResults(ByVal tRunResults As TypeHotStrategyFinderRunResults)
        Dim rs As dao.Recordset
        Dim sSQL As String

        sSQL = "Select * From [" & SQLFixup(STRATEGY_FINDER_RESULTS_TABLE) & "]"

        rs = goDBResults.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset)

        If (rs.EOF = True) Then
            rs.AddNew()
        Else
            rs.Edit()
        End If

        Call SaveResultsDataToBinary(tRunResults, rs.Fields("ResultsData"))

        rs.Update(dao.UpdateTypeEnum.dbUpdateRegular, False)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Serializes the results into memory, clears the field, then appends the bytes in CHUNK_SIZE
    ''' blocks. The last block is shortened, so 40000 bytes are written as 16384, 16384 and 7232.
    ''' </summary>
    Private Sub SaveResultsDataToBinary(ByVal tRunResults As TypeHotStrategyFinderRunResults, ByVal oField As dao.Field)
        Dim memStream As MemoryStream
        Dim binWriter As BinaryWriter
        Dim anData As Byte()
        Dim nChunkSize As Integer

        nChunkSize = CHUNK_SIZE

        memStream = New MemoryStream()
        binWriter = New BinaryWriter(memStream)
        tRunResults.ToBinary(binWriter)

        memStream.Position = 0

        ' Clearing the field first makes AppendChunk start from empty instead of adding to the
        ' previous run's data.
        oField.Value = Nothing

        While (memStream.Position < memStream.Length)
            If (memStream.Position + nChunkSize > memStream.Length) Then
                nChunkSize = memStream.Length - memStream.Position
            End If
            ReDim anData(nChunkSize - 1)
            memStream.Read(anData, 0, nChunkSize)
            oField.AppendChunk(anData)
        End While

        memStream.Close()
    End Sub

    ''' <summary>
    ''' Removes every results row; without a results database it does nothing.
    ''' </summary>
    Private Sub ClearResults()
        Dim sSQL As String

        If (goDBResults Is Nothing) Then Exit Sub

        sSQL = "Delete From [" & SQLFixup(STRATEGY_FINDER_RESULTS_TABLE) & "]"

        goDBResults.Execute(sSQL)
    End Sub

    ''' <summary>
    ''' Loads the first row's packed results, or builds fresh results with only test dates when the
    ''' table is empty or there is no database.
    ''' </summary>
    Private Sub LoadResults(ByRef tRunResults As TypeHotStrategyFinderRunResults)
        Dim sSQL As String
        Dim rs As dao.Recordset

        If (goDBResults Is Nothing) Then Exit Sub

        sSQL = "Select * From [" & SQLFixup(STRATEGY_FINDER_RESULTS_TABLE) & "]"

        rs = goDBResults.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset)

        If (rs.EOF = False) Then
            Call GetResultsData(rs.Fields("ResultsData"), tRunResults)
        Else
            GetFreshResults(tRunResults)
        End If

        rs.Close()
    End Sub

    ''' <summary>
    ''' Reads the whole field in one GetChunk call of FieldSize bytes and unpacks it with
    ''' FromBinary, which must read back the layout ToBinary wrote. A null field gives fresh
    ''' results.
    ''' </summary>
    Private Sub GetResultsData(ByVal oDataField As dao.Field, ByRef tRunResults As TypeHotStrategyFinderRunResults)
        Dim memStream As MemoryStream
        Dim binReader As BinaryReader
        Dim nDataLength As Integer
        Dim anData() As Byte = Nothing

        If (IsDBNull(oDataField.Value) Or oDataField.Value Is Nothing) Then
            GetFreshResults(tRunResults)
            Exit Sub
        End If

        nDataLength = oDataField.FieldSize

        anData = oDataField.GetChunk(0, nDataLength)

        memStream = New MemoryStream(anData)
        binReader = New BinaryReader(memStream)
        tRunResults.FromBinary(binReader)
        binReader.Close()

    End Sub

    ''' <summary>
    ''' Replaces tRunResults with a new record that holds only the backtest and forward-test dates;
    ''' its bins and results stay empty until a run.
    ''' </summary>
    Private Sub GetFreshResults(ByRef tRunResults As TypeHotStrategyFinderRunResults)
        Dim oReportPeriod As CPeriod
        Dim oDP As CNSDPBase
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short

        oReportPeriod = CPortfolioSimulation.GetPeriod(mtSettings.nPeriodicity, mtSettings.nCompression, maoPeriods)

        If (oReportPeriod IsNot Nothing) Then
            nPeriodicity = oReportPeriod.BasePeriodicity
            nCompression = oReportPeriod.BaseCompression
        Else
            nPeriodicity = mtSettings.nPeriodicity
            nCompression = mtSettings.nCompression
        End If

        tRunResults = New TypeHotStrategyFinderRunResults
        oDP = CType(moStrategyFinderChart, INSChart).DPEx(nPeriodicity, nCompression)
        Call GetTestPeriodDates(oDP, tRunResults)
    End Sub

    ''' <summary>
    ''' Rewrites the base profile's strategy section so only strategies marked for plotting stay
    ''' enabled, and sets Best Strategy to an empty string. Without a ranked run, abPlot is Nothing
    ''' and nothing changes.
    ''' </summary>
    Private Sub UpdateProfile(ByVal tRunResults As TypeHotStrategyFinderRunResults)
        Dim nStrat As Integer
        Dim oIni As CIni

        If (tRunResults.abPlot Is Nothing) Then Exit Sub

        oIni = New CIni(msBaseProfileINI, "INI")
        oIni.DeleteSection(INI_SECT_STRATEGIES)

        For nStrat = 0 To mtSettings.nNumStrategiesToTest - 1
            If (tRunResults.abPlot(nStrat) = True) Then
                oIni.SaveData(INI_SECT_STRATEGIES, tRunResults.atResults(nStrat).sStrategy, True)
            End If
        Next

        oIni.SaveData(INI_SECT_GENERAL, INI_ITEM_BEST_STRATEGY, "")
        oIni.Dispose()
    End Sub

#End Region
#Region "Utility Functions"
    ''' <summary>
    ''' Sums the four phase values into the 0 to 400 range: load 100, analysis 100, calculation 50
    ''' and rank 0 give 250.
    ''' </summary>
    Private Sub UpdateProgress()
        Dim nCalculatedProgress As Integer
        nCalculatedProgress = mnLoadProgress + mnAnalysisProgress + mnCalculationProgress + mnRankProgress

        If Not (moProgress Is Nothing) Then
            moProgress.UpdateProgress(nCalculatedProgress)
        End If
    End Sub

    ''' <summary>
    ''' Reads one check flag per strategy from the dialog-selection section, defaulting to False;
    ''' with no strategies the output array is left unchanged.
    ''' </summary>
    Private Sub LoadStrategySelections(ByVal atStrategyInfo() As TypeStrategyRecord, _
                                       ByRef abStrategySelected() As Boolean)
        Dim nStrategy As Integer
        Dim oProfile As CIni

        If atStrategyInfo Is Nothing Then Return
        If (atStrategyInfo.Length <= 0) Then Return

        oProfile = New CIni(msBaseProfileINI, "INI")

        ReDim abStrategySelected(atStrategyInfo.Length - 1)

        For nStrategy = 0 To atStrategyInfo.Length - 1
            abStrategySelected(nStrategy) = oProfile.LoadData(INI_SECT_HSF_STRATEGIES, atStrategyInfo(nStrategy).sName, False)
        Next

        oProfile.Dispose()
    End Sub

    ''' <summary>
    ''' Expects "Strategy" and "Test" columns from the settings dialog and writes each row's flag
    ''' under the strategy's name.
    ''' </summary>
    Private Sub SaveStrategySelections(ByVal dtStrategies As DataTable)
        Dim nStrategy As Integer
        Dim nNumStrategies As Integer
        Dim oProfile As CIni

        If dtStrategies Is Nothing Then Return
        If (dtStrategies.Rows.Count <= 0) Then Return

        oProfile = New CIni(msBaseProfileINI, "INI")

        nNumStrategies = dtStrategies.Rows.Count

        For nStrategy = 0 To nNumStrategies - 1
            oProfile.SaveData(INI_SECT_HSF_STRATEGIES, CStr(dtStrategies.Rows(nStrategy)("Strategy")), CBool(dtStrategies.Rows(nStrategy)("Test")))
        Next

        oProfile.Dispose()
    End Sub

    ''' <summary>
    ''' Sets each name in the matStrategies field to False in the Strategies section of the given
    ''' profile file.
    ''' </summary>
    Private Sub DisableAllStrategies(ByVal atStrategyInfo() As TypeStrategyRecord, ByVal sProfile As String)
        Dim nStrategy As Integer
        Dim oProfile As CIni

        oProfile = New CIni(sProfile, "INI")

        For nStrategy = 0 To matStrategies.Length - 1
            oProfile.SaveData(INI_SECT_STRATEGIES, matStrategies(nStrategy).sName, False)
        Next

        oProfile.Dispose()
    End Sub

    ''' <summary>
    ''' Stored results whose strategy count or bin count differs from the settings are deleted and
    ''' replaced by fresh ones; the strategy check runs first, and missing arrays pass both checks.
    ''' </summary>
    Private Sub EnsureResults()
        'Check amount of strategites in profile vs. results...
        'Check the number of bins in profile vs. results

        If (Not mtRunResults.atResults Is Nothing) Then
            If (mtSettings.nNumStrategiesToTest <> mtRunResults.atResults.Length) Then
                ClearResults()
                GetFreshResults(mtRunResults)
                Exit Sub
            End If
        End If

        If (Not mtRunResults.atBins Is Nothing) Then
            If (mtSettings.nNumBins <> mtRunResults.atBins.Length) Then
                ClearResults()
                GetFreshResults(mtRunResults)
                Exit Sub
            End If
        End If

    End Sub

#End Region

End Class
