Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports OTUtility2016.modUtilityMain
Imports Xunit

' The Date Advance and Patterns toolbars' buttons in the running program (on the program StartTests starts)
Public Class ToolbarCommandTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Sub Raise(ByVal oSource As Object, ByVal sOnEvent As String, ByVal oArgs As EventArgs)
        oSource.GetType().GetMethod(sOnEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oSource, {oArgs})
    End Sub

    Private Shared Function ToolbarControl(ByVal sForm As String, ByVal sControl As String) As Control
        Return Application.OpenForms.Cast(Of Form).First(Function(f) f.Name = sForm).Controls.Find(sControl, True)(0)
    End Function

    ' In a lab session the button moves the market date to the next bar (a Friday's next is the Monday)
    <Fact>
    Public Sub AdvanceDateButtonMovesTheLabMarketDateABar()
        goGlobals.LabMarketDate = #1/8/2021#
        goGlobals.LabModeBegin = True
        Try
            OTToolbars2016.modMain.goToolBars.Activate("Date Advance", 400)
            Raise(ToolbarControl("frmTBAdvanceDate", "cmdAdvance"), "OnClick", EventArgs.Empty)
            Assert.Equal(#1/11/2021#, goGlobals.LabMarketDate)
            Assert.Equal("01/11/2021", ToolbarControl("frmTBAdvanceDate", "txtDate").Text)
        Finally
            goGlobals.LabModeBegin = False
        End Try
    End Sub

    ' A power button has the open charts plotted again over their data read again (a bar added to the file shows)
    <Fact>
    Public Sub PatternPowerButtonReloadsTheCharts()
        goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "P" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
        Dim sFile As String = IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQP.csv")
        IO.File.WriteAllLines(sFile, {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQP', 'US', 'NYSE', 1)")
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQP", enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
        Dim frm As frmChart = StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQP")
        Assert.Equal(2, frm.Chart.DP.NumRec)
        IO.File.AppendAllLines(sFile, {"01/07/2021,11.75,12.5,11,12,1200,0"})
        OTToolbars2016.modMain.goToolBars.Activate("Patterns", 400)
        CType(ToolbarControl("frmTBPatternPower", "chkPower3"), CheckBox).Checked = True
        Assert.Equal(3, frm.Chart.DP.NumRec)
    End Sub

End Class
