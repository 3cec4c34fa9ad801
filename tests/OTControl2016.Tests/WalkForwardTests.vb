Imports System.Windows.Forms
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Imports Xunit

' The walk-forward and signal-watch engines as the program's start sets them, reached through the control objects'
' ProgIds: a profile with a symbol's bars and a strategy, walked forward a bar at a time in the lab.
Public Class WalkForwardTests

    Private Shared moMain As MelveNo.mdiMain

    ' The program started once; a new profile of its own (File > New's command) holding the symbol sSymbol
    Friend Shared Function StartWithProfile(ByVal sSymbol As String) As String
        If moMain Is Nothing Then moMain = MelveNo.modStart.StartProgram()
        Dim sName As String = "W" & Guid.NewGuid.ToString("N").Substring(0, 8)
        goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, sName, enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
        goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('" & sSymbol & "', 'US', 'NYSE', 1)")
        Return sName
    End Function

    Private Class Watcher
        Implements INSAnalyzeNotify
        Public ReadOnly Votes As New List(Of String)
        Public ReadOnly Property Name As String Implements INSAnalyzeNotify.Name
            Get
                Return "Watcher"
            End Get
        End Property
        Public Sub NotifyVote(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, sProfile As String, sStrategy As String, nCurrentSignal As Integer, nCurrentAdv As Short, nPreviousSignal As Integer, nPreviousAdv As Short, nCurrentSignalOP As Integer, nPreviousSignalOP As Integer, nCurrentSignalEnum As enuSignals, nPrevSignalEnum As enuSignals) Implements INSAnalyzeNotify.NotifyVote
            Votes.Add(sSymbol & " " & sStrategy & " " & nCurrentSignalEnum.ToString())
        End Sub
        Public Sub NotifyPattern(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
        End Sub
        Public Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle
        End Sub
    End Class

    ' Bars falling then rising (weekdays from 1/5/2015) and a strategy of one dual moving average block (2 and 4 bars),
    ' whose long signal falls on the eighth bar (1/14/2015): the lab's walk forward sees no signal before that date and
    ' the long from it on; the signal watch hears the long vote.
    <Fact>
    Public Sub WalkForwardInTheLabFindsTheStrategysSignalOnItsBar_AndTheSignalWatchReportsIt()
        Dim afClose() As Single = {10, 9, 8, 7, 6, 5, 6, 7, 8, 9, 10, 11}
        Dim asLines As New List(Of String) From {"Date,Open,High,Low,Close,Volume,OpenInt"}
        Dim dDay As Date = #1/5/2015#
        For Each f As Single In afClose
            asLines.Add(dDay.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "," & f & "," & f & "," & f & "," & f & ",1000,0")
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        IO.File.WriteAllLines(IO.Path.Combine(modAppUtils.AppPath(), "QQW.csv"), asLines)
        Dim oBlock As New CSystemBlock With {.Name = "Dual SMA", .UniqueID = "A", .ProgId = GetType(OTTurtle2016.CTurtleDualSMA).FullName}
        oBlock.Parameters.AddRange({2, 4})
        Dim oStrategy As New CStrategyMain With {.Name = "WF SMA", .Threshold = 1}
        oStrategy.GetVotingTree().AddChild(New CVotingTree(oBlock))
        Dim sProfile As String = StartWithProfile("QQW")
        CType(goVote, CStrategyManager).AddStrategy(oStrategy)
        Using oIni As New CIni(goProfile.ProfileDatabase, "INI")
            oIni.SaveData("Strategies", "WF SMA", True)
        End Using

        Assert.True(OTOmniPilotLanguage2016._CMisc.StartOT())
        Dim oWalk As IOTWalkForward = OTOmniPilotLanguage2016.modMain.goWalkForward
        Dim oWatch As IOTSignalWatch = OTOmniPilotLanguage2016.modMain.goSignalWatch
        Assert.True(oWalk.OpenProfile(sProfile))
        Dim oWatcher As New Watcher
        oWatch.SubscribeAnalyzeNotification(oWatcher, oWatcher.Name)
        oWalk.SetModeLab(#1/5/2015#, 10000)
        Dim dFirstLong As Date
        Do
            Dim dDate As Date = oWalk.AdvanceBar()
            If dFirstLong = Date.MinValue AndAlso CType(oWalk.GetFLField("QQW", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, "WF SMA", enuPeriodicity.enuPeriodDaily, 1, "Signal", False), enuSignals) = enuSignals.enuSignalsLong Then dFirstLong = dDate
            If dDate >= #1/20/2015# Then Exit Do
        Loop
        Assert.Equal(#1/14/2015#, dFirstLong)
        Assert.Equal(11.0F, CSng(oWalk.GetFLField("QQW", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, "", enuPeriodicity.enuPeriodDaily, 1, "Close", False)))
        Assert.Contains("QQW WF SMA enuSignalsLong", oWatcher.Votes)
        Assert.Equal(enuMode.LAB_MODE, oWatch.Mode)
        oWalk.SetModeReal()
    End Sub

End Class
