Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' OmniPilot's exit with errors logged runs VALLELIO.exe /LogFile:<log> from its own folder (frmMain OnApplicationExit):
' the program is there and shows the log in its message window.
Public Class ErrorFeedbackTests

    <Fact>
    Public Sub VallelioBesideOmniPilotShowsTheLogNamed()
        ' The program is loaded into this process rather than started, so its forms can be reached
        ' through Application.OpenForms.
        Dim sExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VALLELIO.exe") ' beside OmniPilot2016.exe
        Dim sLog As String = Path.Combine(Path.GetTempPath(), "OmniPilotFeedback.log")
        File.WriteAllText(sLog, "ERROR 91: Object variable not set")
        ' The WinForms timer ticks on the thread whose message loop the invoked program runs,
        ' checking every 100 ms for the visible message box.
        Dim sTitle As String = Nothing, sShown As String = Nothing, oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmMsgBox" AndAlso f.Visible)
                                    If frm Is Nothing Then Return
                                    ' The timer stops first, so no later tick touches the form
                                    ' while it closes.
                                    oTimer.Stop()
                                    sTitle = frm.Text
                                    sShown = frm.Controls("lblMessage").Text
                                    ' Clicking OK closes the box so the program's entry point can
                                    ' return; until then Invoke below blocks.
                                    CType(frm.Controls("cmdOK"), Button).PerformClick()
                                End Sub
        oTimer.Start()
        ' The entry point takes the argument array as its single parameter, so the array is
        ' wrapped in an object array.
        Reflection.Assembly.LoadFrom(sExe).EntryPoint.Invoke(Nothing, {New String() {"/LogFile:" & sLog}})
        oTimer.Dispose()
        Assert.Equal("OT Quality Feedback", sTitle)
        Assert.Equal("ERROR 91: Object variable not set", sShown)
    End Sub

End Class
