Imports MelveNo
Imports Xunit

' The program's self tests (CTesting) in the running program: each control of the chart options of the strategy
' template (the default template's copy) set, the options closed and opened again, and the value read back.
Partial Public Class StartTests

    <Fact>
    Public Sub T_SelfTestChartOptionsKeepEachControlsValue()
        Dim lNumTests, lNumFailed As Integer
        Call New CTesting().TestChartOptions(False, lNumTests, lNumFailed, CChartTemplateMgr.STRATEGY_TEMPLATE)
        ' an error it logs ends it after the template's own two clone/save checks
        Assert.True(lNumTests > 2)
        Assert.Equal(0, lNumFailed)
    End Sub

End Class
