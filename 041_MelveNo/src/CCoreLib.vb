Option Strict Off
Option Explicit On

Imports OTUtility2016
Imports OTToolbars2016

' The program's command processor (CCoreLib in modGUIDs) behind goOTProcessCallback: mdiMain and the
' libraries queue commands with CmdRequest, mdiMain's timers run them through ProcessCommands.
' Members whose part is not in the build yet do nothing until it lands.
Public Class CCoreLib
    Implements IOTProcessCallback
    Implements INSGenericCallback

    Private ReadOnly moMain As mdiMain
    Private ReadOnly moQueue As New Queue(Of Object())
    Private mbFLVisible As Boolean

    Public Sub New(ByVal oMain As mdiMain)
        moMain = oMain
    End Sub

    Private Sub RunCommand(ByVal nCommand As enuCommandId, ByVal vParam As Object)
        Select Case nCommand
            Case enuCommandId.enuExit
                ' The shutdown path: status bar, chart controls, window place and chart book saved, then exit
                moMain.SaveStatusBarConfig()
                moMain.ChartControlsSave()
                moMain.SaveFormPosition()
                goChartBook.SaveBook()
                moMain.CloseVB6()
                Application.Exit()
            Case enuCommandId.enuModeChange
                ' The operating mode: menus checked, toolbars of that mode shown
                goGlobals.Mode = CType(vParam, enuMode)
                moMain.SetMenuCheckBoxes(goGlobals.Mode)
                goToolBars.Mode = goGlobals.Mode
                If goGlobals.Mode = enuMode.HOT_STRATEGY_FINDER_MODE Then ShowHotStrategyFinder()
            Case enuCommandId.enuReloadAllData, enuCommandId.enuMenuReloadData
                goChartBook.ReLoad(True, "")
            Case enuCommandId.enuCloseProfile
                CloseProfile()
            Case enuCommandId.enuOpenProfile, enuCommandId.enuSelectProfile
                ' File > Open asks for the profile (no name given); a recent-profile item names it
                Dim sProfile As String = If(TypeOf vParam Is String, CStr(vParam), AskProfileToOpen())
                If sProfile <> "" Then OpenProfile(sProfile)
            Case enuCommandId.enuNewProfile
                NewProfile(If(TypeOf vParam Is String, CStr(vParam), InputBox(TL("Name of the new profile:"), TL("New Profile"))))
            Case enuCommandId.enuFL_SetQuickChart
                QuickChart(CStr(vParam))
        End Select
    End Sub

    ' Strategy Finder mode: the hot strategy finder over the open profile, its curves on a chart of their own (over the
    ' trade days of the profile's first period) in the main window
    Private moHotStrategyFinder As CHotStrategyFinder
    Private Sub ShowHotStrategyFinder()
        If goProfile Is Nothing OrElse goVote.NumPeriods = 0 Then Exit Sub
        Dim oChart As IOTGraph = New ctlChart().Chart, anSettings() As Byte = Nothing, hWnd As IntPtr
        Dim oDP As New OTVotingEngine2016.CDP, oPeriod As CPeriod = goVote.Period(0)
        oDP.Initialize(goProfile.Name, "", "", goProfile.SymbolTypeEnum, 0.01, oPeriod, goTradePeriodMgr.DefaultTP(oPeriod.BasePeriodicity, oPeriod.BaseCompression), Nothing, Nothing, Nothing)
        CType(oChart, CChart).SetData(oDP)
        moHotStrategyFinder = New CHotStrategyFinder
        moHotStrategyFinder.Initialize(ProfilesFolder(), goProfile.Name, New OTControl2016.CCTRLSignalWatch, New CUtility, oChart, anSettings, Me, moMain.Handle, 0, 0, moMain.ClientSize.Width, moMain.ClientSize.Height, hWnd)
    End Sub

    ' The finder's results changed: its summary picture is drawn again
    Public Sub MyCallback(ByVal nID As Integer) Implements INSGenericCallback.MyCallback
        If moHotStrategyFinder IsNot Nothing Then moHotStrategyFinder.Invalidate()
    End Sub

    Private Shared Function ProfilesFolder() As String
        Return AppPath() & "\PROFILES"
    End Function

    ' The profiles (AppPath\PROFILES\<name>.otp) offered to File > Open
    Private Function AskProfileToOpen() As String
        IO.Directory.CreateDirectory(ProfilesFolder())
        Using dlg As New OpenFileDialog
            dlg.Title = TL("Open Profile")
            dlg.InitialDirectory = ProfilesFolder()
            dlg.Filter = TL("Profiles") & " (*.otp)|*.otp"
            If dlg.ShowDialog(moMain) <> DialogResult.OK Then Return ""
            Return IO.Path.GetFileNameWithoutExtension(dlg.FileName)
        End Using
    End Function

    ' The current profile's charts saved and closed, its database let go
    Private Sub CloseProfile()
        If goProfile Is Nothing Then Exit Sub
        goChartBook.SaveBook()
        goChartBook.CloseCharts()
        If goGlobals.gdbProfile IsNot Nothing Then goGlobals.gdbProfile.Close()
        goGlobals.gdbProfile = Nothing
        If goProfileIni IsNot Nothing Then goProfileIni.Dispose()
        goProfileIni = Nothing
        goProfile.Dispose()
        goProfile = Nothing : goWorld = Nothing
        moMain.Redraw()
        FLRefresh()
    End Sub

    ' Makes sName (AppPath\PROFILES\<name>.otp) the program's profile: its database, strategies, chart book, focus list and recent-profile menu
    Public Function OpenProfile(ByVal sName As String) As Boolean
        If Not IO.File.Exists(ProfilesFolder() & "\" & sName & ".otp") Then
            MsgBox(TL("The profile '%1' does not exist.", sName), MsgBoxStyle.Exclamation)
            Return False
        End If
        CloseProfile()
        goProfile = New CProfile With {.Name = sName}
        goWorld = goProfile
        goProfileIni = New CIni(goProfile.ProfileDatabase, "INI")
        goGlobals.gdbProfile = goDBEngine().OpenDatabase(goProfile.ProfileDatabase)
        goVote.LoadStrategies(goProfile.ProfileDatabase, goProfile.ProfileMode, Nothing, False)
        ' The profile's data period, the charts' main one: its end-of-day bars (no list of data periods is stored with a profile yet)
        goVote.ClearPeriods()
        goVote.AddPeriod(New CPeriod(enuPeriodicity.enuPeriodDaily, 1, enuPeriodicity.enuPeriodDaily, 1, String.Empty))
        goGlobals.MainPeriodicity = enuPeriodicity.enuPeriodDaily : goGlobals.MainCompression = 1
        moMain.AddNewProfileSelection()
        moMain.SetProfileMenuSelections()
        moMain.Redraw()
        goChartBook.LoadBook(True, "")
        FLRefresh()
        Return True
    End Function

    ' A new stock profile of end-of-day data with an empty focus list (and confirm list), then opened
    Public Function NewProfile(ByVal sName As String) As Boolean
        If sName = "" OrElse Not CProfile.ValidateProfileName(sName) Then Return False
        IO.Directory.CreateDirectory(ProfilesFolder())
        Using oProfile As New CProfile With {.Name = sName}
            oProfile.Create(enuProfileType.enuStocks, enuProfileMode.enuEOD)
            Dim oDB As dao.Database = goDBEngine().OpenDatabase(oProfile.ProfileDatabase)
            For Each sTable As String In {"FocusList", "ConfirmList"}
                oDB.Execute("CREATE TABLE [" & sTable & "] ([Symbol] TEXT(20), [Country] TEXT(50), [ExchangeName] TEXT(50), [Type] LONG)")
                oDB.Execute("CREATE INDEX [" & sTable & "_SymbolKey] ON [" & sTable & "] ([Symbol])")
            Next
            oDB.Close()
        End Using
        Return OpenProfile(sName)
    End Function

    ' The quick chart: the symbol's chart brought into view or opened, with country, exchange and type from the focus list
    Private Sub QuickChart(ByVal sSymbol As String)
        If goProfile Is Nothing OrElse sSymbol = "" Then Exit Sub
        Dim atSymbols() As tSymbol = Nothing
        Dim tSym As New tSymbol With {.sSymbol = sSymbol, .sCountry = "", .sExchange = "", .nSymbolType = goProfile.SymbolTypeEnum}
        goProfile.GetProfileListSymbols("", atSymbols)
        For Each t As tSymbol In atSymbols
            If String.Compare(t.sSymbol, sSymbol, True) = 0 Then tSym = t
        Next
        goChartBook.ViewChart(tSym.sSymbol, tSym.sCountry, tSym.sExchange, tSym.nSymbolType)
    End Sub

    Public Sub CmdRequest(ByVal nCommand As enuCommandId, ByVal vParam As Object, ByVal nRequire As enuProcessRequire) Implements IOTProcessCallback.CmdRequest
        SyncLock moQueue
            moQueue.Enqueue(New Object() {nCommand, vParam, nRequire})
        End SyncLock
    End Sub

    Public Sub ProcessCommands(ByVal bProcessAll As Boolean, ByVal bDoEvents As Boolean) Implements IOTProcessCallback.ProcessCommands
        Dim aCmd() As Object
        Do
            SyncLock moQueue
                If moQueue.Count = 0 Then Exit Do
                aCmd = moQueue.Dequeue()
            End SyncLock
            RunCommand(CType(aCmd(0), enuCommandId), aCmd(1))
        Loop While bProcessAll
    End Sub

    Public Function ProcessSymbolCmdCount() As Integer Implements IOTProcessCallback.ProcessSymbolCmdCount
        SyncLock moQueue
            Return moQueue.Count
        End SyncLock
    End Function

    Public Sub QueueAnalysis(ByVal oAnalyze As IAnalyze, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTProcessCallback.QueueAnalysis
    End Sub

    Public Function ResolveSymbolEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByRef tResolved As tSymbol) As Boolean Implements IOTProcessCallback.ResolveSymbolEx
        Return Nothing
    End Function

    Public Function LoadOTDataNET(ByVal oSymbol As INSSymbol, ByVal dDate As Date, ByVal nSymbolType As enuSymbolType, ByVal oPeriod As IPeriod, ByRef bAdjustNumRec As Boolean, ByRef dStartDate As Date) As Object Implements IOTProcessCallback.LoadOTDataNET
        Return Nothing
    End Function

    Public Sub CalculateGroupStatisticsPC(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nSymbolClass As enuSymbolClass, ByVal sRelativeSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sStrategy As String, ByVal bAllSymbols As Boolean, ByRef tSettings As TypeGroupTraderSettings, ByRef tStats As TSTATS) Implements IOTProcessCallback.CalculateGroupStatisticsPC
    End Sub

    Public Sub RunTestsAndSignals(ByVal bTests As Boolean, ByVal bSignals As Boolean, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal nRunType As Short, ByVal bDSSOnly As Boolean, ByVal nNNPass As enuNeuralNetworkPass, ByVal bFocusListOnly As Boolean, ByVal bQuiet As Boolean, ByVal bHistorical As Boolean) Implements IOTProcessCallback.RunTestsAndSignals
    End Sub

    Public Sub UpdateAllStrategyTables() Implements IOTProcessCallback.UpdateAllStrategyTables
    End Sub

    Public Sub StartupRealtime(ByVal nStartup As enuRTStartup) Implements IOTProcessCallback.StartupRealtime
    End Sub

    Public Sub InitializeTradeScopes(ByVal sTradeScope As String, ByVal bReset As Boolean, ByVal bSymbol As Boolean) Implements IOTProcessCallback.InitializeTradeScopes
    End Sub

    Public ReadOnly Property ChartDays() As Integer Implements IOTProcessCallback.ChartDays
        Get
            Return goGlobals.goIni.LoadData("Charts", "ChartDays", 365)
        End Get
    End Property

    Public Sub SetupChartControls() Implements IOTProcessCallback.SetupChartControls
    End Sub

    Public Sub UpdateChartDate() Implements IOTProcessCallback.UpdateChartDate
    End Sub

    Public Sub SetDataValuesWindow(ByVal oChart As INSChart, ByVal dDate As Date) Implements IOTProcessCallback.SetDataValuesWindow
    End Sub

    Public Sub SetCrosshairVisible(ByVal oChart As INSChart, ByVal bVisible As Boolean) Implements IOTProcessCallback.SetCrosshairVisible
    End Sub

    Public Sub ChartBookReload(ByVal bReload As Boolean, ByVal sBook As String) Implements IOTProcessCallback.ChartBookReload
        goChartBook.ReLoad(bReload, sBook)
    End Sub

    Public Sub LoadChartBooks() Implements IOTProcessCallback.LoadChartBooks
        goChartBook.LoadBook(True, "")
    End Sub

    Public Sub CloseAllCharts() Implements IOTProcessCallback.CloseAllCharts
        goChartBook.CloseCharts()
    End Sub

    Public Sub CloseFloatingCharts() Implements IOTProcessCallback.CloseFloatingCharts
    End Sub

    Public Sub EditPrintSetup() Implements IOTProcessCallback.EditPrintSetup
    End Sub

    Public Sub EditTradeplans() Implements IOTProcessCallback.EditTradeplans
    End Sub

    Public Sub ManageTemplates() Implements IOTProcessCallback.ManageTemplates
    End Sub

    Public Sub ViewDataPeriod() Implements IOTProcessCallback.ViewDataPeriod
    End Sub

    Public Property FLVisible() As Boolean Implements IOTProcessCallback.FLVisible
        Get
            Return mbFLVisible
        End Get
        Set(ByVal bVisible As Boolean)
            mbFLVisible = bVisible
        End Set
    End Property

    Public Sub FLSetFocus() Implements IOTProcessCallback.FLSetFocus
    End Sub

    Public Sub FLRefresh() Implements IOTProcessCallback.FLRefresh
        For Each oForm As Form In Application.OpenForms
            If TypeOf oForm Is frmFocusList Then CType(oForm, frmFocusList).RefreshList()
        Next
    End Sub

    Public Function FLActiveListId() As String Implements IOTProcessCallback.FLActiveListId
        Return Nothing
    End Function

    Public Function frmFocusListSymbolExists(ByVal sSymbol As String, ByVal bAdd As Boolean, ByVal sList As String) As Boolean Implements IOTProcessCallback.frmFocusListSymbolExists
        Return Nothing
    End Function

    Public Sub frmFocusListRefreshRow(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTProcessCallback.frmFocusListRefreshRow
    End Sub

    Public Sub frmFocusListDataChanged() Implements IOTProcessCallback.frmFocusListDataChanged
    End Sub

    Public Sub frmFocusListDataChangedSetup() Implements IOTProcessCallback.frmFocusListDataChangedSetup
    End Sub

    Public Sub frmFocusListApplyChartOptions() Implements IOTProcessCallback.frmFocusListApplyChartOptions
    End Sub

    Public Sub frmFocusListApplyPlotOptions() Implements IOTProcessCallback.frmFocusListApplyPlotOptions
    End Sub

    Public Sub frmFocusListCheckKeyDown(ByVal nKeyCode As Integer, ByVal nShift As Integer) Implements IOTProcessCallback.frmFocusListCheckKeyDown
    End Sub

    Public Sub frmFocusListDateOfSignals(ByVal dDate As Date) Implements IOTProcessCallback.frmFocusListDateOfSignals
    End Sub

    Public Sub frmFocusListUpdateSymbolFilter(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTProcessCallback.frmFocusListUpdateSymbolFilter
    End Sub

    Public Sub frmFocusListUpdateTimeframeSignals() Implements IOTProcessCallback.frmFocusListUpdateTimeframeSignals
    End Sub

    Public Property mdiWindowState() As System.Windows.Forms.FormWindowState Implements IOTProcessCallback.mdiWindowState
        Get
            Return moMain.WindowState
        End Get
        Set(ByVal nState As FormWindowState)
            moMain.WindowState = nState
        End Set
    End Property

    Public Sub AutoModeTimerTick() Implements IOTProcessCallback.AutoModeTimerTick
    End Sub

    Public Sub AutoModeTimerFormClosed() Implements IOTProcessCallback.AutoModeTimerFormClosed
    End Sub

    Public Function Edition(ByVal bLong As Boolean) As String Implements IOTProcessCallback.Edition
        Return If(goSecurity.OTXpress, "Xpress", "")
    End Function

    Public Function FormatSubscriptionsInfo() As String Implements IOTProcessCallback.FormatSubscriptionsInfo
        Return ""
    End Function

    Public Sub ShowRegistration() Implements IOTProcessCallback.ShowRegistration
    End Sub

    Public Sub ShowRepairForm() Implements IOTProcessCallback.ShowRepairForm
    End Sub

    Public Sub ShowDeleteProfile() Implements IOTProcessCallback.ShowDeleteProfile
    End Sub

    Public Sub SubmitLogs() Implements IOTProcessCallback.SubmitLogs
    End Sub

    Public Sub ImportPriorSettings(ByVal bQuiet As Boolean) Implements IOTProcessCallback.ImportPriorSettings
    End Sub

    Public Function ValidProfileToImport(ByVal sPath As String, ByVal bShowError As Boolean) As Boolean Implements IOTProcessCallback.ValidProfileToImport
        Return Nothing
    End Function

    Public Sub ImportSymbols(ByVal sPath As String, ByVal nList As enuScanList, ByVal sListName As String) Implements IOTProcessCallback.ImportSymbols
    End Sub

End Class
