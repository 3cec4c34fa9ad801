Imports DrasaDex
Imports OTStrategyWizard2016
Imports Xunit

Public Class WizardTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTStrategyWizard2016.Tests.log")
    End Sub

    ' A custom value list that is not the last parameter carries over to the next one like a range does.
    <Fact>
    Public Sub ExhaustiveSearchVisitsEveryCombination()
        Dim aoParam() As CParam = {
            New CParam With {.asParam = {"Trend", "MA", "Period"}, .nMethod = enuOptimizationMethod.enuCustom, .sCustomValues = "5,7,9", .fMin = 0, .fMax = 2, .fIncrement = 1},
            New CParam With {.asParam = {"Trend", "MA", "Weight"}, .nMethod = enuOptimizationMethod.enuLinear, .fMin = 1, .fMax = 2, .fIncrement = 1}}
        Dim oMgr As New OTVotingEngine2016.CStrategyManager
        Dim oSearch As New COptimizerExhaustive
        Dim colSeen As New List(Of String)
        oSearch.Initialize(aoParam, oMgr)
        Do
            colSeen.Add(aoParam(0).fValue & "/" & aoParam(1).fValue)
        Loop While oSearch.SelectNewParameters(aoParam, oMgr, colSeen.Count, 6) AndAlso colSeen.Count < 20
        Assert.Equal({"5/1", "7/1", "9/1", "5/2", "7/2", "9/2"}, colSeen.ToArray)
    End Sub

    ' The licence check refuses, so the option to name the output file automatically is not offered.
    <Fact>
    Public Sub AutoNameOptionStaysBehindTheLicence()
        Using oForm As New Form
            Dim oCtl As New ctlOutputSettings
            oForm.Controls.Add(oCtl)
            oForm.Show()
            Dim oOption As Control = oCtl.Controls.Find("chkAutomatic", True)(0)
            Assert.True(oOption.Visible)
            oCtl.Initialize("Strategy Wizard", "Trend", "Test1", "out.txt", False, False)
            Assert.False(oOption.Visible)
        End Using
    End Sub
End Class
