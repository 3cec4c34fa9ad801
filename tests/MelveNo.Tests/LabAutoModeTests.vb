Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports OTUtility2016.modUtilityMain
Imports Xunit

' Mode > Lab's start dialog and Mode > Auto's timer window in the running program (on the program StartTests starts)
Public Class LabAutoModeTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Private Shared Sub RunCommand(ByVal nCommand As enuCommandId, ByVal vParam As Object)
        goOTProcessCallback.CmdRequest(nCommand, vParam, enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
    End Sub

    ' Cancel in the lab's start dialog keeps the mode as it was
    <Fact>
    Public Sub CancelInTheLabStartDialogKeepsTheMode()
        RunCommand(enuCommandId.enuModeChange, enuMode.REAL_MODE)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmLabmodeBegin" AndAlso f.Visible)
                                 If frm IsNot Nothing Then CType(frm.Controls("cmdCancel"), Button).PerformClick()
                             End Sub
        tmr.Start()
        RunCommand(enuCommandId.enuModeChange, enuMode.LAB_MODE)
        tmr.Dispose()
        Assert.Equal(enuMode.REAL_MODE, goGlobals.Mode)
        Assert.False(goGlobals.LabModeBegin)
    End Sub

    ' Once the event's time has come the timer's tick runs the usual to-do (the charts' data read again: a bar added to
    ' the file shows); closing the window goes back to Real
    <Fact>
    Public Sub AutoModeTimerRunsTheToDoWhenItsTimeHasCome_AndClosingItLeavesAutoMode()
        RunCommand(enuCommandId.enuNewProfile, "A" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Dim sFile As String = IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQA.csv")
        IO.File.WriteAllLines(sFile, {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        goGlobals.gdbProfile.Execute("INSERT INTO [FocusList] ([Symbol], [Country], [ExchangeName], [Type]) VALUES ('QQA', 'US', 'NYSE', 1)")
        RunCommand(enuCommandId.enuFL_SetQuickChart, "QQA")
        RunCommand(enuCommandId.enuModeChange, enuMode.AUTO_MODE)
        Dim frmTimer As frmAutoTimer = Application.OpenForms.OfType(Of frmAutoTimer).Single()
        Dim frm As frmChart = StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQA")
        IO.File.AppendAllLines(sFile, {"01/07/2021,11.75,12.5,11,12,1200,0"})
        goOTProcessCallback.GetType().GetField("mdAutoModeTarget", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(goOTProcessCallback, Now.AddMinutes(-1))
        Dim tmrAuto As Timer = CType(GetType(frmAutoTimer).GetProperty("tmrAuto", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frmTimer), Timer)
        GetType(Timer).GetMethod("OnTick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tmrAuto, {EventArgs.Empty})
        Assert.Equal(3, frm.Chart.DP.NumRec)
        frmTimer.Close()
        Assert.Equal(enuMode.REAL_MODE, goGlobals.Mode)
    End Sub

End Class
