Imports System.Configuration
Imports System.IO
Imports DrasaDex
Imports OTNaneXX2016
Imports Xunit

Public Class EODNanexxTests

    ''' <summary>
    ''' When the app setting holds an absolute path, Path.Combine returns that path instead of
    ''' joining it to the base directory.
    ''' </summary>
    Private ReadOnly msFolder As String

    Public Sub New()
        modOTError.InitError(Path.GetTempPath(), "OTNaneXX2016.Tests.log")
        msFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("NanexxDataFolder"))
        ' CreateDirectory does nothing if the folder already exists, so every test's constructor
        ' can call it.
        Directory.CreateDirectory(msFolder)
    End Sub

    Private Sub WriteBars(ByVal sVendorSymbol As String, ByVal ParamArray asBars() As String)
        ' The header comes first, then one line per bar. An existing file for the symbol is
        ' overwritten.
        File.WriteAllLines(Path.Combine(msFolder, sVendorSymbol & ".csv"), {"Date,Open,High,Low,Close,Volume,OpenInt"}.Concat(asBars))
    End Sub

    Private Function Connected() As EODNanexx
        Dim oFeed As New EODNanexx()
        oFeed.Initialize("user", "password", 5, 0, 0)
        ' Every test starts from a feed whose Connect succeeded.
        Assert.True(oFeed.Connect())
        Assert.True(oFeed.Connected)
        Return oFeed
    End Function

    <Fact>
    Public Sub GetHistory_ReturnsTheDailyBarsOfTheVendorFileInTheDateRange()
        ' The file's first bar falls before the requested start, so only the last two are expected
        ' back.
        WriteBars("IBM", "2024-01-02,10,12,9,11,1000,0", "2024-01-03,11,13,10,12.5,2000,0", "2024-01-04,12,14,11,13,3000,0")
        Dim oFeed = Connected()
        Dim n As Short, ad() As Date = Nothing, afO() As Single = Nothing, afH() As Single = Nothing, afL() As Single = Nothing, afC() As Single = Nothing, afV() As Single = Nothing, afOI() As Single = Nothing

        Assert.True(oFeed.GetHistory("IBM", "NYSE", enuSymbolType.enuSymbolTypeStock, #1/3/2024#, #1/10/2024#, n, ad, afO, afH, afL, afC, afV, afOI))

        Assert.Equal(2S, n)
        Assert.Equal({#1/3/2024#, #1/4/2024#}, ad)
        Assert.Equal({12.5F, 13.0F}, afC)
        Assert.Equal({2000.0F, 3000.0F}, afV)
    End Sub

    <Fact>
    Public Sub GetHistory_UnknownSymbol_FailsAsInvalidSymbol()
        Dim oFeed = Connected()
        Dim n As Short, ad() As Date = Nothing, afO() As Single = Nothing, afH() As Single = Nothing, afL() As Single = Nothing, afC() As Single = Nothing, afV() As Single = Nothing, afOI() As Single = Nothing

        Assert.False(oFeed.GetHistory("NOFILE", "NYSE", enuSymbolType.enuSymbolTypeStock, #1/3/2024#, #1/10/2024#, n, ad, afO, afH, afL, afC, afV, afOI))
        ' The message is the symbol followed by ": Invalid symbol.".
        Assert.Equal("NOFILE: Invalid symbol.", oFeed.StatusMessage)
    End Sub

    <Fact>
    Public Sub GetContinouscontractHistory_RollsFromMarchToJuneFiveDaysBeforeTheTwentieth()
        Dim asDays = {"2024-03-13", "2024-03-14", "2024-03-15", "2024-03-18", "2024-03-19"}
        ' The Select overload with an index gives the i-th day close 80 + i in the March file and
        ' 70 + i in the June file. Open interest is 500 and 600 respectively.
        WriteBars("CLH24", asDays.Select(Function(s, i) s & ",80,81,79," & (80 + i) & ",100,500").ToArray())
        WriteBars("CLM24", asDays.Select(Function(s, i) s & ",70,71,69," & (70 + i) & ",100,600").ToArray())
        Dim oFeed = Connected()
        Dim n As Short, ad() As Date = Nothing, afO() As Single = Nothing, afH() As Single = Nothing, afL() As Single = Nothing, afC() As Single = Nothing, afV() As Single = Nothing, afOI() As Single = Nothing

        Assert.True(oFeed.GetContinouscontractHistory("CL", "US", "NYMEX", "HM", "20", "5", "", #3/13/2024#, #3/19/2024#, n, ad, afO, afH, afL, afC, afV, afOI))

        Assert.Equal(5S, n)
        Assert.Equal({#3/13/2024#, #3/14/2024#, #3/15/2024#, #3/18/2024#, #3/19/2024#}, ad)
        ' The first three closes come from the March file (80, 81, 82) and the last two from the
        ' June file at the same positions (73, 74), with no adjustment across the roll.
        Assert.Equal({80.0F, 81.0F, 82.0F, 73.0F, 74.0F}, afC)
        ' The open interest shows which file each bar was taken from.
        Assert.Equal({500.0F, 500.0F, 500.0F, 600.0F, 600.0F}, afOI)
    End Sub

End Class
