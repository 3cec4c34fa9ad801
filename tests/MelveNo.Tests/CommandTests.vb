Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports OTReportingEngine2016
Imports OTUtility2016
Imports OTUtility2016.modUtilityMain
Imports Xunit

' A simulation method that trades ten shares a trade
Public Class TenShares
    Inherits CSimulationMethodBase
    Public Overrides Function CalculateInvestment(oDP As CNSDPBase, oParameters As CEquityParameters, oEquityRunDetails As CEquityRunDetails, aoEquityOrder() As CEquityOrder, dMargin As Double, aoAllEquityOrder() As CEquityOrder) As Double
        Return 10
    End Function
    Public Overrides ReadOnly Property PositionUnit As enuPositionUnit
        Get
            Return enuPositionUnit.enuShares
        End Get
    End Property
End Class

' The commands the toolbars, the menus and the To Do list send to the command processor, in the running program (on
' the program StartTests starts), each handed on to what does its job. The collection's name puts them with MenuTests.
<Collection("Edit.MenuTests")>
Public Class CommandTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Friend Shared Sub NewProfile()
        goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "K" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, False)
    End Sub

    ' The To Do toolbar's button opens the To Do list on its to-do page, as View > To Do List does
    <Fact>
    Public Sub ToDoToolbarButtonOpensTheToDoList()
        NewProfile()
        Dim sPage As String = Nothing
        EditMenuTests.Answering(New Dictionary(Of String, Action(Of Form)) From {{"To Do List", Sub(f)
                                                                                                   sPage = CType(f.Controls.OfType(Of TabControl).First().SelectedTab, TabPage).Name
                                                                                                   f.Close()
                                                                                               End Sub}},
                                Sub()
                                    OTToolbars2016.modMain.goToolbarExecute.ViewToDo()
                                    goOTProcessCallback.ProcessCommands(True, False)
                                End Sub)
        Assert.Equal("tabToDo", sPage)
    End Sub

    ' The brokerage toolbar's Elite button: the Elite account service that keeps its settings cannot be reached
    <Fact>
    Public Sub EliteButtonTellsTheAccountServiceCannotBeReached()
        Dim bTold As Boolean
        EditMenuTests.Answering(New Dictionary(Of String, Action(Of Form)) From {{"Elite Trader", Sub(f)
                                                                                                     bTold = True
                                                                                                     f.Close()
                                                                                                 End Sub}},
                                Sub()
                                    OTToolbars2016.modMain.goToolbarExecute.BrokerageViewEliteTraderSettings()
                                    goOTProcessCallback.ProcessCommands(True, False)
                                End Sub)
        Assert.True(bTold)
    End Sub

    ' The All Sessions toolbar's box sets the all-sessions choice and has the charts drawn again over their data read
    ' again (a bar added to the file shows)
    <Fact>
    Public Sub AllSessionsBoxSetsTheChoiceAndRedrawsTheCharts()
        NewProfile()
        Dim sFile As String = IO.Path.Combine(modAppUtils.AppPath(), "QQS.csv")
        IO.File.WriteAllLines(sFile, {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQS', 'US', 'NYSE', 1)")
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQS", enuProcessRequire.None)
        goOTProcessCallback.CmdRequest(enuCommandId.enuModeChange, enuMode.REAL_MODE, enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, False)
        IO.File.AppendAllLines(sFile, {"01/07/2021,11.75,12.5,11,12,1200,0"})
        goGlobals.AllSessions = False
        OTToolbars2016.modMain.goToolBars.Activate("All Sessions", 400)
        Dim chk As Control = Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = "frmTBAllSessions").Controls.Find("chkAllSessions", True)(0)
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(chk, {EventArgs.Empty})
        goOTProcessCallback.ProcessCommands(True, False)
        Assert.True(goGlobals.AllSessions)
        Assert.Equal(3, StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQS").Chart.DP.NumRec)
    End Sub

    ' The To Do list's "Run the portfolio simulation" runs the open profile's simulation (its portfolio settings: one
    ' method of ten shares a trade) over the orders its analysis saved: the back test's two trades
    <Fact>
    Public Sub ToDoRunsThePortfolioSimulationOfTheProfile()
        NewProfile()
        Dim oDB As dao.Database = goDBResults()
        oDB.Execute("CREATE TABLE [Orders_All Strategies] ([Symbol] TEXT(20), [TradeType] SHORT, [EntryDate] DATETIME, [EntryPrice] DOUBLE, [ExitDate] DATETIME, [ExitPrice] DOUBLE, [Quantity] DOUBLE, [Commission] DOUBLE, [Periodicity] SHORT, [Compression] SHORT)")
        For Each oTrade As Object() In {New Object() {enuTradeTypes.enuLongs, -60, 100, -50, 110}, New Object() {enuTradeTypes.enuShorts, -40, 120, -30, 126}}
            oDB.Execute(String.Format("INSERT INTO [Orders_All Strategies] VALUES ('QQV', {0}, #{1:MM/dd/yyyy}#, {2}, #{3:MM/dd/yyyy}#, {4}, 10, 0, 2, 1)", CInt(oTrade(0)), Today.AddDays(CInt(oTrade(1))), oTrade(2), Today.AddDays(CInt(oTrade(3))), oTrade(4)))
        Next
        Dim dtMethods As New DataTable
        dtMethods.Columns.Add("Method", GetType(String)) : dtMethods.Columns.Add("Enabled", GetType(Boolean)) : dtMethods.Columns.Add("Parameters", GetType(String))
        dtMethods.Rows.Add(GetType(TenShares).FullName, True, "")
        Using oIni As New CIni(goProfile.ProfileDatabase, "Ini")
            Call New CEquity(oDB).SaveEquityParameters(oIni, "EquityParameters", New CEquityParameters With {.nPeriodicity = enuPeriodicity.enuPeriodDaily, .nCompression = 1, .nTestPeriod = enuSimulationPeriod.enuBackTest, .dblStartingBalance = 10000, .nLeverage = 1}, dtMethods)
        End Using

        DrasaDex.modMain.goOTWalkForward.RunToDo(False, False, False, False, False, False, False, False, False, False, False, True, True)

        Dim oEquity As New CEquity(oDB), aoPlots() As CEquityRunDetails = Nothing, aoStats() As CEquityStatistics = Nothing
        Using oIni As New CIni(goProfile.ProfileDatabase, "Ini")
            oEquity.LoadEquityParameters(oIni, "EquityParameters", Nothing)
        End Using
        Assert.Equal(1, oEquity.LoadEquityResults(oDB, oEquity.SimulationMethods, aoPlots, aoStats))
        Assert.Equal(2, aoStats(0).nNumberOfTrades)
        Assert.Equal(40.0, aoStats(0).dblNetProfit, 6)
    End Sub

    ' The To Do list's Train runs the analysis's training pass: the focus-list symbol gets its strategy's signal
    <Fact>
    Public Sub ToDoTrainRunsTheAnalysisTrainingPass()
        NewProfile()
        Dim oStrategy As OTVotingEngine2016.CStrategyMain = StartTests.DualSMAOnFocusList("TRX", "Train " & goProfile.Name)

        DrasaDex.modMain.goOTWalkForward.RunToDo(False, False, False, False, False, False, False, False, False, True, False, False, True)

        Dim rs As dao.Recordset = goGlobals.gdbProfile.OpenRecordset("SELECT [Sig] FROM [FocusList_" & oStrategy.Name & "_2_1] WHERE [Symbol] = 'TRX'")
        Assert.Equal(CInt(enuSignal.OTLong), CInt(rs.Fields("Sig").Value))
    End Sub

    ' File > Import > Profile with sPath picked in its file dialog; returns how many messages it showed
    Private Shared Function ImportProfile(ByVal sPath As String) As Integer
        Dim nMessages As Integer, tDialogForm As Type = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Visible AndAlso o.Text = "Import Profile").ToArray()
                                     If Not tDialogForm.IsInstanceOfType(f) Then nMessages += 1 : f.Close() : Continue For
                                     Dim oDialog As Object = tDialogForm.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
                                     CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oDialog), ComboBox).Text = sPath
                                     CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oDialog), Button).PerformClick()
                                 Next
                             End Sub
        tmr.Start()
        EditMenuTests.MenuItem("mnuFileImportProfile").PerformClick()
        goOTProcessCallback.ProcessCommands(True, False)
        tmr.Dispose()
        Return nMessages
    End Function

    ' File > Import > Profile brings a profile file into PROFILES, where File > Open offers it; a file that is no profile
    ' is refused with a message
    <Fact>
    Public Sub ImportProfileBringsAProfileFileIntoTheProfiles()
        NewProfile()
        Dim sName As String = "I" & Guid.NewGuid.ToString("N").Substring(0, 8), sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), sName & ".otp")
        IO.File.Copy(goProfile.ProfileDatabase.Replace("\"c, "/"c), sFile)
        Assert.Equal(0, ImportProfile(sFile))
        Assert.True(IO.File.Exists(modAppUtils.AppPath() & "\PROFILES\" & sName & ".otp"))

        sFile = IO.Path.Combine(IO.Path.GetTempPath(), "J" & sName & ".otp")
        IO.File.WriteAllText(sFile, "no database")
        Assert.Equal(1, ImportProfile(sFile))
        Assert.False(IO.File.Exists(modAppUtils.AppPath() & "\PROFILES\J" & sName & ".otp"))
    End Sub

    ' Edit > Patterns opens the pattern manager tool (017's patterns; their plots on the charts stay behind its licence)
    <Fact>
    Public Sub EditPatternsOpensThePatternManagerTool()
        EditMenuTests.MenuItem("mnuEditPatterns").PerformClick()
        goOTProcessCallback.ProcessCommands(True, False)
        Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Text = "Pattern Manager Tool" AndAlso f.Visible)
        Assert.NotNull(frm)
        frm.Close()
    End Sub

    ' Tools > Initialize Realtime on a real-time profile stays behind the real-time licence: the data server takes no feed
    <Fact>
    Public Sub InitializeRealtimeStaysBehindItsLicence()
        NewProfile()
        goProfile.Create(enuProfileType.enuStocks, enuProfileMode.enuRT)
        Assert.True(goProfile.IsRTProfile)
        EditMenuTests.MenuItem("mnuToolsInitRealtime").PerformClick()
        Assert.False(OTProcess2016.modMain.goDataServer.RTInitialized)
    End Sub

End Class
