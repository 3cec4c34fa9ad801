Imports System.IO
Imports DrasaDex
Imports OTVotingEngine2016
Imports Xunit

' The voting engine as the program uses it: plug-ins found in a Plugins folder, strategies voting
' with their systems on bars made here, saved and loaded through the strategy manager.
Public Class VotingEngineTests

    ''' <summary>
    ''' Because this is a shared initializer, it runs before the first test instance is built, so
    ''' every test here sees the plug-ins already loaded, including tests that never read msPlugins.
    ''' </summary>
    Private Shared ReadOnly msPlugins As String = LayOutPlugins()

    ' The program's Plugins folder with the plug-in libraries 005, 001, 025 and 042 in it.
    Private Shared Function LayOutPlugins() As String
        ' The GUID-named parent keeps each run apart, so File.Copy never meets a file left from an
        ' earlier run. It also holds the Strategies folder the save-and-load test writes.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "ve-tests-" & Guid.NewGuid().ToString("N"), "Plugins")
        Directory.CreateDirectory(sFolder)
        For Each sDll As String In {"OTTurtle2016.dll", "OTPairTrader2016.dll", "OTRS12016.dll", "OTMoneyZoneTwo2016.dll"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plugin-src", sDll), Path.Combine(sFolder, sDll))
        Next
        ' The count returned here is not checked; the loader test checks the empty case instead.
        CVotingEngineLib.LoadPlugins(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' Open, high, low and close all take the same closes, and the dates run one day apart from
    ''' 1/5/2015. For example, 12 closes give bars 0 to 11.
    ''' </summary>
    Private Shared Function MakeDP(afClose() As Single) As CNSDPBase
        Dim adDate(afClose.Length - 1) As Date
        For i As Integer = 0 To afClose.Length - 1 : adDate(i) = #1/5/2015#.AddDays(i) : Next
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(afClose.Length, afClose, afClose, afClose, afClose, Nothing, adDate, Nothing)
        Return oDP
    End Function

    ''' <summary>
    ''' Each signal is written as a letter and its bar, space-separated, so a long at bar 7 gives
    ''' "L7". Any kind other than long or short gives "X", and no signals give "".
    ''' </summary>
    Private Shared Function Recs(oSignals As CSignalsBase) As String
        Dim s As String = ""
        For i As Integer = 0 To oSignals.NumSignals - 1
            Dim n As enuSignals = oSignals.Signal(i).nSignal
            s &= If(n = enuSignals.enuSignalsLong, "L", If(n = enuSignals.enuSignalsShort, "S", "X")) & oSignals.Signal(i).nRec & " "
        Next
        Return s.Trim
    End Function

    ''' <summary>
    ''' UniqueID is the key under which the tree collection later finds this block.
    ''' </summary>
    Private Shared Function DualSMABlock(sID As String) As CVotingTree
        Dim oBlock As New CSystemBlock With {.Name = "Dual SMA " & sID, .UniqueID = sID, .ProgId = "OTTurtle2016.CTurtleDualSMA"}
        oBlock.Parameters.AddRange({2, 4})
        Return New CVotingTree(oBlock)
    End Function

    ''' <summary>
    ''' Closes fall to 5 and then rise. At bar 6 the 2-bar mean (5+6)/2=5.5 is below the 4-bar mean
    ''' (7+6+5+6)/4=6. At bar 7, (6+7)/2=6.5 is above (6+5+6+7)/4=6, so the cross is at bar 7.
    ''' </summary>
    Private Shared ReadOnly mafDownUp() As Single = {10, 9, 8, 7, 6, 5, 6, 7, 8, 9, 10, 11}

    <Fact>
    Public Sub Loader_ListsThePluginFoldersPlottables_WithTheirLibraryLicence()
        ' The "none" folder is never created, so this load finds no plug-ins.
        Assert.Equal(0, CVotingEngineLib.LoadPlugins(Path.Combine(msPlugins, "none")))
        Assert.Equal("OTTurtle2016.CTurtleDualSMA", modSDK.gcolAllSystems("Turtle Dual SMA"))
        Assert.True(modSDK.gcolAllSystemObjects.ContainsKey("Original Turtle"))
        Assert.True(modSDK.gcolAllIndicatorObjects.ContainsKey("Turtle Trade Long Indicator"))
        Assert.True(modSDK.gcolAllMethods.ContainsKey("Turtle Fixed Risk"))
        Assert.Contains(CVotingEngineLib.Libraries, Function(l) l.Name = "Turtle Trader")
        ' Every plottable carries its library's licence number, which the callers' gate checks.
        Dim oPlottable As CPlottableBase = CVotingEngineLib.CreatePlottableObject("OTTurtle2016.CTurtleDualSMA")
        Assert.IsAssignableFrom(Of CSystemBase)(oPlottable)
        ' The system and the indicator come from the same library and so share its number.
        Assert.Equal(213, oPlottable.LibraryID)
        Assert.Equal(213, CVotingEngineLib.CreateIndicatorObject("Turtle Trade Long Indicator").LibraryID)
        ' An unknown ProgId gives Nothing, not an exception.
        Assert.Null(CVotingEngineLib.CreatePlottableObject("OTTurtle2016.CNoSuchClass"))
        ' The language's plug-in functions create plottables through DrasaDex's delegate.
        Assert.IsAssignableFrom(Of CIndicatorBase)(DrasaDex.modMain.gdelCreatePlottable("OTTurtle2016.CLongTurtleInd"))
    End Sub

    ' What the menus and the language read of each plottable: its name, the systems' short names (the
    ' Systems menu's keys, which may be neither empty nor alike), and the parameter slots the language fills.
    <Fact>
    Public Sub Loader_ListsEachLibrarysPlottablesByName_AsTheMenusAndTheLanguageRead()
        Dim colByShortName As New SortedList(Of String, CSystemBase)
        For Each oSystem As CSystemBase In modSDK.gcolAllSystemObjects.Values
            Assert.NotEqual("", oSystem.ShortName)
            ' SortedList.Add throws on a key it already holds, so this also enforces that short
            ' names are unique.
            colByShortName.Add(oSystem.ShortName, oSystem)
        Next
        Assert.True(colByShortName.ContainsKey("RS1") AndAlso colByShortName.ContainsKey("Pair Bollinger On Close"))
        For Each sName As String In {"Turtle Trade Short Indicator", "Pair Trader Indicator", "Pair Trader Ratio", "Pair Correlation", "RS1 Smooth Strength", "Money Zone"}
            Assert.Equal(sName, CVotingEngineLib.CreateIndicatorObject(sName).Name)
        Next
        Assert.Equal(4, CVotingEngineLib.CreateIndicatorObject("Turtle Trade Short Indicator").NumParameters)
        Dim oRS1 As CIndicatorBase = CVotingEngineLib.CreateIndicatorObject("RS1 Smooth Strength")
        Assert.Equal(4, oRS1.NumParameters)
        Assert.Equal(254, oRS1.LibraryID)
        Assert.Equal(7, CVotingEngineLib.CreateIndicatorObject("Money Zone").NumParameters)
        Assert.Equal(233, CVotingEngineLib.CreateIndicatorObject("Pair Correlation").LibraryID)
    End Sub

    <Fact>
    Public Sub Strategy_VotesWithItsCheckedBlocks_AndKeepsThemThroughSaveAndLoad()
        ' A threshold of 2 needs both identical blocks to vote the same way on a bar.
        Dim oStrategy As New CStrategyMain With {.Name = "Two SMA", .Threshold = 2}
        oStrategy.GetVotingTree().AddChild(DualSMABlock("A"))
        oStrategy.GetVotingTree().AddChild(DualSMABlock("B"))
        Dim oDP As CNSDPBase = MakeDP(mafDownUp)
        Dim oIndicators As New OTIndi2016.CIndicatorLib

        ' Each element of the vote array is a bar. At bar 7 both blocks see the cross up and vote
        ' 1 each; at bar 6 neither votes.
        Assert.Equal(2.0F, oStrategy.Vote(oDP, oIndicators)(7))
        Assert.Equal(0.0F, oStrategy.Vote(oDP, oIndicators)(6))
        ' Signals appear only where the vote reaches the threshold, which here is bar 7 alone.
        Assert.Equal("L7", Recs(oStrategy.GetSignals(oDP, oIndicators)))

        ' The folder sits beside Plugins under this run's own parent, so the load below reads this
        ' run's save.
        CStrategyManager.StrategyFolder = Path.Combine(Path.GetDirectoryName(msPlugins), "Strategies")
        ' Block B is unchecked before saving, so the reload shows whether its checked state
        ' survives.
        CType(oStrategy.GetVotingTree().GetTreeCollection()("B"), CVotingTree).moBlock.BlockChecked = False
        Dim oManager As New CStrategyManager
        oManager.AddStrategy(oStrategy)

        ' LoadStrategies on a fresh manager returning 1 shows that AddStrategy wrote the strategy
        ' to the folder.
        Dim oLoaded As New CStrategyManager
        Assert.Equal(1, oLoaded.LoadStrategies())
        ' The unchecked block is still kept in the tree; it just does not vote.
        Assert.Equal(2, oLoaded.GetStrategy("Two SMA").GetVotingTree().GetTreeCollection().Count)
        ' One block left voting: one vote never reaches the threshold of two.
        Assert.Equal("", Recs(oLoaded.GetSignals("Two SMA", oDP, oIndicators)))
        oLoaded.GetStrategy("Two SMA").Threshold = 1
        ' With the threshold at 1, block A's single vote at bar 7 is enough.
        Assert.Equal("L7", Recs(oLoaded.GetSignals("Two SMA", oDP, oIndicators)))
    End Sub

    ' The 2/4 averages cross down on bar 7 and up again on the newest bar: the short ends there and the long begins.
    <Fact>
    Public Sub Strategy_VotesACrossoverOnTheNewestBar()
        Dim oStrategy As New CStrategyMain With {.Name = "Last Bar", .Threshold = 1}
        oStrategy.GetVotingTree().AddChild(DualSMABlock("A"))
        ' At bar 6, (10+9)/2=9.5 is above (8+9+10+9)/4=9. At bar 7, 8.5 is below (9+10+9+8)/4=9,
        ' giving S7. At bar 12, (4+12)/2=8 is above (6+5+4+12)/4=6.75, giving L12.
        Assert.Equal("S7 L12", Recs(oStrategy.GetSignals(MakeDP(New Single() {5, 6, 7, 8, 9, 10, 9, 8, 7, 6, 5, 4, 12}), New OTIndi2016.CIndicatorLib)))
    End Sub

    <Fact>
    Public Sub NeuralNetwork_LearnsXor()
        Dim oNN As New OTNeuralNetworkSolver2016.CNeuralNetworkLib
        Dim afIn(,) As Double = {{0, 0}, {0, 1}, {1, 0}, {1, 1}}
        Dim afOut(,) As Double = {{0}, {1}, {1}, {0}}
        ' The returned training error must fall below 0.02. The run checks below allow slack
        ' around the targets 1 and 0.
        Assert.True(oNN.Train(afIn, afOut, 4, 5000) < 0.02)
        Assert.True(oNN.Run({0, 1})(0) > 0.8)
        Assert.True(oNN.Run({1, 1})(0) < 0.2)
    End Sub

End Class
