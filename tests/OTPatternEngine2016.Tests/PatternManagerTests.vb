Imports DrasaDex
Imports OTPatternEngine2016
Imports Xunit

Public Class PatternManagerTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTPatternEngine2016.Tests.log")
    End Sub

    ' 25 daily bars trading 99 to 101, a gap of 3% up at bar 12 (to 104 - 106), and a doji last.
    Private Shared Function MakeBars() As COTDPBase
        Dim n As Integer = 25
        Dim afO(n - 1), afH(n - 1), afL(n - 1), afC(n - 1), afV(n - 1), afOI(n - 1) As Single
        Dim adD(n - 1) As Date
        For i As Integer = 0 To n - 1
            Dim fBase As Single = If(i < 12, 99, 104)
            afL(i) = fBase : afH(i) = fBase + 2 : afO(i) = fBase + 0.5F : afC(i) = fBase + 1.5F : afV(i) = 1000
            adD(i) = #1/5/2015#.AddDays(i)
        Next
        afO(n - 1) = 105 : afC(n - 1) = 105.05F
        Dim oDP As New COTDPBase
        oDP.SetPriceArr(n, afO, afH, afL, afC, afV, adD, afOI)
        Return oDP
    End Function

    ' The engine as the program makes it loads the pattern libraries by namespace and finds the gap.
    <Fact>
    Public Sub ManagerFindsTheLibraryPatternOnTheBars()
        Dim oLib As New CPatternEngineLib
        Dim colSDK As SortedList = Nothing
        modMain.goPatternMgr.GetSDKCollections(colSDK)
        Assert.Equal("VallaLor.CPatternGap", colSDK("CPatternGap"))
        Assert.Equal("OTPatternsThree2016.CPatternGap3", colSDK("CPatternGap3"))

        Dim atFound() As TypePatternInfo = modMain.goPatternMgr.FindPatterns(MakeBars()).GetPatternCollection()
        Dim tGap As TypePatternInfo = Array.Find(atFound, Function(t) t.sPattern = "CPatternGap")
        Assert.Equal(#1/17/2015#, tGap.dDate)
        Assert.Equal(enuPatternDirection.enuLongCurrent, tGap.nDirection)
        Assert.Equal(enuPatternPower.enuPatternPower2, tGap.nStrength)
        Assert.Equal(enuPatternPower.enuPatternPower3, Array.Find(atFound, Function(t) t.sPattern = "CPatternGap3").nStrength)
    End Sub

    ' Power N keeps the patterns of strength N and above, Off none; the final one is the latest kept.
    <Fact>
    Public Sub PatternPowerFiltersTheFinalPattern()
        Dim oLib As New CPatternEngineLib
        Dim oInfo As CPatternInfo = modMain.goPatternMgr.FindPatterns(MakeBars())
        Assert.Equal("Doji", oInfo.FinalPattern(enuPatternPower.enuPatternPower1))
        Assert.Equal(enuPatternPower.enuPatternPower3, oInfo.FinalStrength(enuPatternPower.enuPatternPower2))
        Assert.Equal("", oInfo.FinalPattern(enuPatternPower.enuPatternPower4))
        Assert.Equal("", oInfo.FinalPattern(enuPatternPower.enuPatternPowerOff))
    End Sub

End Class
