Imports DrasaDex
Imports OTVBA2016
Imports Xunit

Public Class FormulaTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "otlanguage_tests.log")
    End Sub

    ' Seven daily stock bars closing 10 12 14 12 10 12 14, each fRange above and below the close.
    Private Shared Function MakeDP(Optional ByVal fRange As Single = 0) As CNSDPBase
        Dim afC() As Single = {10, 12, 14, 12, 10, 12, 14}
        Dim oDP As New CNSDPBase
        oDP.Initialize("TEST", "", "", enuSymbolType.enuSymbolTypeStock, 0.01, Nothing, Nothing, Nothing, Nothing, Nothing)
        oDP.SetPriceArr(7, afC, afC.Select(Function(f) f + fRange).ToArray(), afC.Select(Function(f) f - fRange).ToArray(), afC, New Single() {1, 1, 1, 1, 1, 1, 1}, Enumerable.Range(0, 7).Select(Function(i) #1/5/2015#.AddDays(i)).ToArray(), Nothing)
        Return oDP
    End Function

    <Fact>
    Public Sub Formula_CountsCrossingsOfTheAverage()
        ' SMA(3) from bar 2: 12, 12.67, 12, 11.33, 12; the close falls under it at bar 3 and rises over
        ' it at bar 5, so three bars back from bar 5 hold two crossings, from bar 6 one.
        Dim oFormula As New CVBAIndicator("MACrossOverCount(3, 3)", True), afLong(), afShort() As Single
        Assert.Equal("", oFormula.CompileError)
        Assert.True(oFormula.GetEntryFilterData(MakeDP(), New OTIndi2016.CIndicatorLib, afLong, afShort, False))
        Assert.Equal(2.0F, afLong(5))
        Assert.Equal(1.0F, afLong(6))
    End Sub

    <Fact>
    Public Sub Formula_MaximumAndMinimumReadTheHighsAndLows()
        ' Over bars 0 to 2 the highest high is 14 + 1 and the lowest low 10 - 1.
        Dim afLong(), afShort() As Single
        Assert.True(New CVBAIndicator("Maximum(3)", True).GetEntryFilterData(MakeDP(1), New OTIndi2016.CIndicatorLib, afLong, afShort, False))
        Assert.Equal(15.0F, afLong(2))
        Assert.True(New CVBAIndicator("Minimum(3)", True).GetEntryFilterData(MakeDP(1), New OTIndi2016.CIndicatorLib, afLong, afShort, False))
        Assert.Equal(9.0F, afLong(2))
    End Sub

    <Fact>
    Public Sub Formula_UnknownFunctionIsReported()
        Dim oFormula As New CVBAIndicator("NoSuchFunction(3)", True), afLong(), afShort() As Single
        Assert.Contains("NoSuchFunction", oFormula.CompileError)
        Assert.False(oFormula.GetEntryFilterData(MakeDP(), New OTIndi2016.CIndicatorLib, afLong, afShort, False))
    End Sub

    <Fact>
    Public Sub Formula_FunctionThatCannotComputeFailsTheFormula()
        ' The COT index needs a futures contract; on a stock the function raises the failure flag.
        Dim oFormula As New CVBAIndicator("COTIndex(26)", True), afLong(), afShort() As Single
        Assert.Equal("", oFormula.CompileError)
        Assert.False(oFormula.GetEntryFilterData(MakeDP(), New OTIndi2016.CIndicatorLib, afLong, afShort, False))
    End Sub

    ' A project's compile (041's quick indicators) names the script and the line of its error.
    <Fact>
    Public Sub ProjectCompile_ReportsTheScriptAndLineOfAnError()
        CIDE.SaveScript(enumVBAScriptType.enuQuickIndicator, "", "BadQI", "#Indicator" & vbNewLine & vbNewLine & "Dim fValue As Single" & vbNewLine & vbNewLine & "fValue = Close * NoSuchValue" & vbNewLine & "Return fValue", True)
        Dim sLog As String = ""
        Try
            Assert.False(CIDE.GetInstance().Compile(enuVBACompileProject.enuCompileQuickIndicators, "", False, False, False, True, Nothing, sLog))
        Finally
            CIDE.GetInstance().DeleteScript("BadQI", enumVBAScriptType.enuQuickIndicator, "", False)
        End Try
        Assert.StartsWith("BadQI: Line 5: ", sLog)
        Assert.Contains("NoSuchValue", sLog)
    End Sub
End Class
