Imports DrasaDex
Imports OTUtility2016
Imports OTProcess2016

' The running program's signal watch behind CCTRLSignalWatch (DrasaDex.modMain.goOTSignalWatch, set at the program's
' start): the program's state, profile, trade dates and settings, and the votes of each analysis reported to the
' subscribers.
Public Class CSignalWatch
    Implements IOTSignalWatch

    ''' <summary>
    ''' Shared, so the Shared NotifyVote reaches subscribers whatever instance took them. Keyed by
    ''' subscriber name.
    ''' </summary>
    Private Shared ReadOnly mcolNotify As New Dictionary(Of String, INSAnalyzeNotify)
    ''' <summary>
    ''' Every profile, mode, bar and chart request here goes through this engine, which runs
    ''' commands through the program's queue.
    ''' </summary>
    Private ReadOnly moWalkForward As New CWalkForward
    ''' <summary>
    ''' Chart bars, chart date and list visibility are only kept and returned here. They start at 0,
    ''' Date.MinValue and True.
    ''' </summary>
    Private mnChartBars As Short
    Private mdChartDate As Date
    Private mbFLVisible As Boolean = True

    ' A vote of the analysis to every subscriber
    Friend Shared Sub NotifyVote(ByVal t As tSymbol, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrent As enuSignals, ByVal nPrevious As enuSignals)
        ' Each vote goes out as daily bars with compression 1. The current and previous signals
        ' fill every signal pair of the call, and the other slots get 0.
        For Each oNotify As INSAnalyzeNotify In mcolNotify.Values
            oNotify.NotifyVote(t.sSymbol, t.sCountry, t.sExchange, t.nSymbolType, enuPeriodicity.enuPeriodDaily, 1, sProfile, sStrategy, nCurrent, 0, nPrevious, 0, nCurrent, nPrevious, nCurrent, nPrevious)
        Next
    End Sub

    Public Sub SubscribeAnalyzeNotification(ByVal oNotify As INSAnalyzeNotify, ByVal sName As String) Implements IOTSignalWatch.SubscribeAnalyzeNotification
        ' Subscribing again under a name already used replaces the earlier subscriber and raises
        ' no error.
        mcolNotify(sName) = oNotify
    End Sub

    Public ReadOnly Property AppPath() As String Implements IOTSignalWatch.AppPath
        Get
            Return modAppUtils.AppPath()
        End Get
    End Property

    Public ReadOnly Property Version() As Short Implements IOTSignalWatch.Version
        Get
            ' Only the assembly's major version number is reported.
            Return CShort(GetType(CSignalWatch).Assembly.GetName().Version.Major)
        End Get
    End Property

    Public ReadOnly Property Initialized() As Boolean Implements IOTSignalWatch.Initialized
        Get
            Dim bInitialized, bExisting As Boolean
            ' The engine sets both flags through ByRef. It reports not initialized when the
            ' globals are missing or the mode is still en_Init; the second flag is ignored here.
            moWalkForward.OTStatus(bInitialized, bExisting)
            Return bInitialized
        End Get
    End Property

    Public ReadOnly Property CommandCount() As Integer Implements IOTSignalWatch.CommandCount
        Get
            Return goOTProcessCallback.ProcessSymbolCmdCount()
        End Get
    End Property

    Public Property Mode() As enuMode Implements IOTSignalWatch.Mode
        Get
            ' Reading gives the global mode directly. Setting goes through the engine's
            ' mode-change command, which is queued and processed at once, and does not write
            ' goGlobals.Mode.
            Return goGlobals.Mode
        End Get
        Set(ByVal value As enuMode)
            moWalkForward.ChangeMode(value)
        End Set
    End Property

    Public ReadOnly Property Periodicity() As enuPeriodicity Implements IOTSignalWatch.Periodicity
        Get
            Return goGlobals.MainPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short Implements IOTSignalWatch.Compression
        Get
            Return goGlobals.MainCompression
        End Get
    End Property

    Public ReadOnly Property ProfileDate() As Date Implements IOTSignalWatch.ProfileDate
        Get
            ' The profile date is the program's current date, OT_Now, which ProfileDate shares
            ' with GetMarketDate and GetField.
            Return goGlobals.OT_Now
        End Get
    End Property

    Public Property ChartBars() As Short Implements IOTSignalWatch.ChartBars
        Get
            Return mnChartBars
        End Get
        Set(ByVal value As Short)
            mnChartBars = value
        End Set
    End Property

    Public Property ChartDate() As Date Implements IOTSignalWatch.ChartDate
        Get
            Return mdChartDate
        End Get
        Set(ByVal value As Date)
            mdChartDate = value
        End Set
    End Property

    Public Property FLVisible() As Boolean Implements IOTSignalWatch.FLVisible
        Get
            Return mbFLVisible
        End Get
        Set(ByVal value As Boolean)
            mbFLVisible = value
        End Set
    End Property

    ' The list analysed: the focus list ("" as the profile names it)
    Public ReadOnly Property FLList() As String Implements IOTSignalWatch.FLList
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property ProcessIsCancellable() As Boolean Implements IOTSignalWatch.ProcessIsCancellable
        Get
            Return goProcess.ProcessIsCancelable
        End Get
    End Property

    Public ReadOnly Property SymbolExists(ByVal sSymbol As String) As Boolean Implements IOTSignalWatch.SymbolExists
        Get
            ' The focus list is read fresh on each call. The symbol match ignores case, so "abc"
            ' counts as present when "ABC" is listed, and an empty list gives False.
            Dim atSymbols() As tSymbol = {}
            goProfile.GetProfileListSymbols("", atSymbols)
            Return atSymbols.Any(Function(t) String.Compare(t.sSymbol, sSymbol, True) = 0)
        End Get
    End Property

    ' A bar field of the symbol's last bar as of the market date
    Public ReadOnly Property GetField(ByVal sSymbol As String, ByVal sField As String) As Object Implements IOTSignalWatch.GetField
        Get
            ' Country, exchange and strategy are passed empty, and the profile's symbol type and
            ' main periodicity are used. The field name is read by late binding from the last bar
            ' up to the current date, so sField must name a property of the bars object.
            Return moWalkForward.GetFLField(sSymbol, "", "", goProfile.SymbolTypeEnum, "", goGlobals.MainPeriodicity, goGlobals.MainCompression, sField, False)
        End Get
    End Property

    Public Property IniFile(ByVal sFile As String, ByVal sSection As String, ByVal sItem As String) As String Implements IOTSignalWatch.IniFile
        Get
            ' The ini file is opened for each read and each write and disposed at once. A missing
            ' item reads as "".
            Using oIni As New CIni(sFile, "INI")
                Return oIni.LoadData(sSection, sItem, "")
            End Using
        End Get
        Set(ByVal value As String)
            Using oIni As New CIni(sFile, "INI")
                oIni.SaveData(sSection, sItem, value)
            End Using
        End Set
    End Property

    Public ReadOnly Property LastDPDate(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date Implements IOTSignalWatch.LastDPDate
        Get
            Dim oDP As IOTDP = moWalkForward.GetDPEx(sSymbol, "", "", goProfile.SymbolTypeEnum, nPeriodicity, nCompression)
            ' GetDPEx hands back a copy of the bars. A symbol with no bars gives Date.MinValue
            ' rather than an error.
            Return If(oDP.NumRec > 0, oDP.Date(oDP.NumRec - 1), Date.MinValue)
        End Get
    End Property

    ' bWait and bHidden: the command runs at once and opens no window of its own
    Public Function OpenProfile(ByVal sProfileName As String, ByVal bWait As Boolean, ByVal bHidden As Boolean) As Boolean Implements IOTSignalWatch.OpenProfile
        ' The result is True only when the engine's profile name afterwards matches sProfileName,
        ' ignoring case.
        Return moWalkForward.OpenProfile(sProfileName)
    End Function

    Public Sub CloseProfile() Implements IOTSignalWatch.CloseProfile
        moWalkForward.CloseProfile()
    End Sub

    ' The scan lists of the profile (their symbols in its DynamicScanSymbols table)
    Public Function GetProfileLists(ByVal sProfileName As String) As String() Implements IOTSignalWatch.GetProfileLists
        Dim colLists As New List(Of String)
        ' The database opens outside the Try, so a missing profile file raises an error to the
        ' caller. Only the query is guarded.
        Dim oDB As dao.Database = goDBEngine().OpenDatabase(modAppUtils.AppPath() & "\PROFILES\" & sProfileName & ".otp")
        Try
            Dim rs As dao.Recordset = oDB.OpenRecordset("SELECT DISTINCT [List] FROM [DynamicScanSymbols]")
            Do While Not rs.EOF
                colLists.Add(CStr(rs.Fields("List").Value))
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            ' A profile that never ran a scan has no such table
        End Try
        ' Closed after the Try whether or not the table was found, so a profile without scans
        ' returns an empty array.
        oDB.Close()
        Return colLists.ToArray()
    End Function

    Public Sub GetAnalyzeSettings(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings) Implements IOTSignalWatch.GetAnalyzeSettings
        ' The settings come from the default trade period for the periodicity and compression
        ' asked for.
        goProfile.GetAnalyzeSettings(CProfile.GetDefaultTP(nPeriodicity, nCompression), nPeriodicity, nCompression, tSettings)
    End Sub

    Public Function GetMarketDate(ByVal oTradePeriod As INSTradePeriodPC) As Date Implements IOTSignalWatch.GetMarketDate
        ' The caller's own trade period sets the market date for the current date.
        Return oTradePeriod.MakeTradeDate(goGlobals.OT_Now)
    End Function

    ' The charts draw the signals of the program's own analysis; one handed in from outside has no place on them
    Public Sub AddSignalToChart(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dSigDate As Date, ByVal nSignal As enuSignals) Implements IOTSignalWatch.AddSignalToChart
    End Sub

    Public Function AddSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IOTSignalWatch.AddSymbol
        ' A symbol already in the list, in any letter case, is not added again and gives False.
        If SymbolExists(sSymbol) Then Return False
        ' The values go in as query parameters, and the symbol type is stored as its integer
        ' value.
        Dim oCmd As dao.QueryDef = goGlobals.gdbProfile.CreateQueryDef("", "INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES (p1, p2, p3, p4)")
        oCmd.Parameters("p1").Value = sSymbol : oCmd.Parameters("p2").Value = sCountry : oCmd.Parameters("p3").Value = sExchange : oCmd.Parameters("p4").Value = CInt(nSymbolType)
        oCmd.Execute()
        Return True
    End Function

    Public Function MakeTradeDate(ByVal dDate As Date) As Date Implements IOTSignalWatch.MakeTradeDate
        ' Like PrevTradeDate and NextTradeDate, this uses the default trade period of the main
        ' periodicity and compression, which PeriodicityCompression sets.
        Return CProfile.GetDefaultTP(goGlobals.MainPeriodicity, goGlobals.MainCompression).MakeTradeDate(dDate)
    End Function

    Public Function PrevTradeDate(ByVal dDate As Date) As Date Implements IOTSignalWatch.PrevTradeDate
        Return CProfile.GetDefaultTP(goGlobals.MainPeriodicity, goGlobals.MainCompression).PrevTradeDate(dDate)
    End Function

    Public Function NextTradeDate(ByVal dDate As Date) As Date Implements IOTSignalWatch.NextTradeDate
        Return CProfile.GetDefaultTP(goGlobals.MainPeriodicity, goGlobals.MainCompression).NextTradeDate(dDate)
    End Function

    Public Sub CloseCharts() Implements IOTSignalWatch.CloseCharts
        ' Every open MDI child of the main window is closed, not just chart windows.
        moWalkForward.CloseAllCharts()
    End Sub

    ' The analysis always runs over the whole focus list: no list filter to set
    Public Sub DisableFLFilter(ByVal nNumProfiles As Integer, ByRef asProfiles() As String) Implements IOTSignalWatch.DisableFLFilter
    End Sub

    Public Sub EnableFLFilter(ByVal nNumProfiles As Integer, ByRef asProfiles() As String) Implements IOTSignalWatch.EnableFLFilter
    End Sub

    ' Real-time fields come from a data feed, which this program has none of
    Public Function GetRTField(ByVal sSymbol As String, ByVal nFieldID As enuField) As String Implements IOTSignalWatch.GetRTField
        Return ""
    End Function

    Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTSignalWatch.PeriodicityCompression
        ' The globals change directly. Periodicity, Compression, GetField and the trade-date
        ' functions use the new values from the next call on.
        goGlobals.MainPeriodicity = nPeriodicity
        goGlobals.MainCompression = nCompression
    End Sub

    Public Sub ReplaceChart(ByVal sSymbol As String, ByVal bRequireInProfile As Boolean, ByVal bAddIfNotInProfile As Boolean) Implements IOTSignalWatch.ReplaceChart
        If Not SymbolExists(sSymbol) Then
            ' Single-line If with a nested If after Else. A missing symbol is added when asked;
            ' otherwise bRequireInProfile stops here. With both False, the chart still opens for a
            ' symbol not in the list.
            If bAddIfNotInProfile Then AddSymbol(sSymbol, "", "", goProfile.SymbolTypeEnum) Else If bRequireInProfile Then Exit Sub
        End If
        ' The quick chart is set through a command that the engine queues and processes at once.
        CWalkForward.RunCommand(enuCommandId.enuFL_SetQuickChart, sSymbol)
    End Sub

    ' Each profile opened in turn, its to-do run with the ticked jobs
    Public Sub RunAutoMode(ByVal nNumProfiles As Integer, ByRef asProfiles() As String, ByVal nCollectData As IOTSignalWatch.enuCheckState, ByVal nUpdatePortfolio As IOTSignalWatch.enuCheckState, ByVal nAnalyze As IOTSignalWatch.enuCheckState, ByVal nOptionAsNeeded As IOTSignalWatch.enuCheckState) Implements IOTSignalWatch.RunAutoMode
        ' nNumProfiles is used as the count, so it must not exceed the array's length.
        For i As Integer = 0 To nNumProfiles - 1
            ' A profile that fails to open is skipped. Only the Checked state turns a job on:
            ' collect data maps to the download, update portfolio and analyze map to their jobs,
            ' and the to-do waits for the queue each time.
            If moWalkForward.OpenProfile(asProfiles(i)) Then moWalkForward.RunToDo(False, nUpdatePortfolio = IOTSignalWatch.enuCheckState.Checked, False, nCollectData = IOTSignalWatch.enuCheckState.Checked, False, False, nAnalyze = IOTSignalWatch.enuCheckState.Checked, False, False, False, False, False, True)
        Next
    End Sub

    ' The data service's settings, kept in the program's ini
    Public Sub SetDataService(ByVal sServiceID As String, ByVal sUserName As String, ByVal sPassword As String, ByVal bEndOfDay As Boolean, ByVal bIntraday As Boolean, ByVal bRealtime As Boolean, ByVal nTab As Short) Implements IOTSignalWatch.SetDataService
        ' Each setting is written under the "Data Service" section of the program's own ini.
        goGlobals.goIni.SaveData("Data Service", "ServiceID", sServiceID)
        goGlobals.goIni.SaveData("Data Service", "UserName", sUserName)
        goGlobals.goIni.SaveData("Data Service", "EndOfDay", bEndOfDay)
        goGlobals.goIni.SaveData("Data Service", "Intraday", bIntraday)
        goGlobals.goIni.SaveData("Data Service", "Realtime", bRealtime)
    End Sub

    ' The charts draw with the program's own chart settings
    Public Sub SetupChart(ByVal sFont As String, ByVal fFontSize As Single, ByVal nChartType As enuChartType, ByVal nColorScheme As enuChartColorScheme, ByVal lWidth As Integer, ByVal lHeight As Integer) Implements IOTSignalWatch.SetupChart
    End Sub

    Public Sub MainChartDetails(ByRef oWindowInfo As IWindowInfo) Implements IOTSignalWatch.MainChartDetails
        ' The main chart and the main window both report the program's one main window.
        oWindowInfo = goMainWindow
    End Sub

    Public Sub MainWindowDetails(ByRef oWindowInfo As IWindowInfo) Implements IOTSignalWatch.MainWindowDetails
        oWindowInfo = goMainWindow
    End Sub

    Public Sub CancelProcess() Implements IOTSignalWatch.CancelProcess
        ' The cancel goes straight to the running process; ProcessIsCancellable tells whether it
        ' can take it.
        goProcess.CancelProcess()
    End Sub

    Public Sub CloseOT() Implements IOTSignalWatch.CloseOT
        ' The exit is only queued by the engine, so this call returns before the program closes.
        moWalkForward.CloseOT(enumShutdownMethod.enuPostMessageQuit)
    End Sub

End Class
