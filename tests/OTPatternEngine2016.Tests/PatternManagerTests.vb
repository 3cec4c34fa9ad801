Imports DrasaDex
Imports OTPatternEngine2016
Imports Xunit

' A pattern of the custom patterns library (namespace CustomPatterns), which the manager loads by name:
' a bar whose low clears the high before it; a gap of more than 2% is a power 4 pattern, a smaller one power 2.
Namespace Global.CustomPatterns
    Public Class CTestGapUp
        Inherits CPatternBase

        Public Overrides ReadOnly Property ShortName As String
            Get
                Return "GU"
            End Get
        End Property

        Public Overrides Function FindPatterns(ByVal oDP As CNSDPBase) As TypePatternResult()
            Dim colFound As New List(Of TypePatternResult)
            For i As Integer = 1 To oDP.NumRec - 1
                If oDP.Low(i) > oDP.High(i - 1) Then
                    colFound.Add(New TypePatternResult With {.nRecord = i, .nDirection = enuPatternDirection.enuLongCurrent,
                        .nStrength = If(oDP.Low(i) > oDP.High(i - 1) * 1.02F, enuPatternPower.enuPatternPower4, enuPatternPower.enuPatternPower2)})
                End If
            Next
            Return colFound.ToArray()
        End Function
    End Class
End Namespace

Public Class PatternManagerTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTPatternEngine2016.Tests.log")
    End Sub

    ' Ten daily bars rising 1 a day, with a 5% gap up at bar 3 and a 1% gap up at bar 7.
    Private Shared Function MakeBars() As COTDPBase
        Dim n As Integer = 10
        Dim afO(n - 1), afH(n - 1), afL(n - 1), afC(n - 1), afV(n - 1), afOI(n - 1) As Single
        Dim adD(n - 1) As Date
        Dim fBase As Single = 100
        For i As Integer = 0 To n - 1
            If i = 3 Then fBase += 7
            If i = 7 Then fBase += 2.5F
            afL(i) = fBase : afH(i) = fBase + 1.5F : afO(i) = fBase + 0.5F : afC(i) = fBase + 1 : afV(i) = 1000
            adD(i) = #1/5/2015#.AddDays(i)
            fBase += 1
        Next
        Dim oDP As New COTDPBase
        oDP.SetPriceArr(n, afO, afH, afL, afC, afV, adD, afOI)
        Return oDP
    End Function

    <Fact>
    Public Sub ManagerFindsTheLibraryPatternOnTheBars()
        Dim oLib As New CPatternEngineLib
        Dim colSDK As SortedList = Nothing
        modMain.goPatternMgr.GetSDKCollections(colSDK)
        Assert.Equal("CustomPatterns.CTestGapUp", colSDK("CTestGapUp"))

        Dim atFound() As TypePatternInfo = modMain.goPatternMgr.FindPatterns(MakeBars()).GetPatternCollection()
        Assert.Equal(2, atFound.Length)
        Assert.Equal("CTestGapUp", atFound(0).sPattern)
        Assert.Equal(#1/8/2015#, atFound(0).dDate)
        Assert.Equal(6, atFound(0).nBarsAgo)
        Assert.Equal(#1/12/2015#, atFound(1).dDate)
        Assert.Equal(enuPatternPower.enuPatternPower2, atFound(1).nStrength)
    End Sub

    ' Power N keeps the patterns of strength N and above, Off none; the final one is the latest kept.
    <Fact>
    Public Sub PatternPowerFiltersTheFinalPattern()
        Dim oLib As New CPatternEngineLib
        Dim oInfo As CPatternInfo = modMain.goPatternMgr.FindPatterns(MakeBars())
        Assert.Equal(enuPatternPower.enuPatternPower2, oInfo.FinalStrength(enuPatternPower.enuPatternPower1))
        Assert.Equal(enuPatternPower.enuPatternPower4, oInfo.FinalStrength(enuPatternPower.enuPatternPower3))
        Assert.Equal("GU", oInfo.FinalShortName(enuPatternPower.enuPatternPower4))
        Assert.Equal(enuPatternDirection.enuLongCurrent, oInfo.FinalDirection(enuPatternPower.enuPatternPower4))
        Assert.Equal("", oInfo.FinalPattern(enuPatternPower.enuPatternPower5))
        Assert.Equal("", oInfo.FinalPattern(enuPatternPower.enuPatternPowerOff))
    End Sub

End Class
