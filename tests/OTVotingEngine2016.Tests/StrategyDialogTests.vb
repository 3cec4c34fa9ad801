Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports OTUtility2016
Imports Xunit

' Edit > Trading Strategy in the running program: New makes a strategy through the strategy manager, OK keeps it as
' one of the profile's strategies, Delete (confirmed) removes its file.
Public Class StrategyDialogTests

    Private Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        ' Searches nested controls as well. Indexing (0) throws when no control has that name.
        Return CType(oForm.Controls.Find(sName, True)(0), T)
    End Function

    ' The open window of the type (the message box: Mono's form of that name), Nothing when none shows
    Private Shared Function Shown(ByVal sType As String) As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = sType)
    End Function

    ' A button of the window clicked once the window shows
    Friend Shared Function Clicks(ByVal sType As String, ByVal fButton As Func(Of Form, Button), Optional ByVal fBefore As Action(Of Form) = Nothing) As Func(Of Boolean)
        ' The returned function is one step. It returns False until the window shows, so the
        ' caller tries again on a later tick.
        Return Function()
                   Dim oForm As Form = Shown(sType)
                   If oForm Is Nothing Then Return False
                   ' The click is posted with BeginInvoke, so it runs after the timer's tick
                   ' handler has returned. fBefore runs first, for example to type a name.
                   oForm.BeginInvoke(Sub()
                                         If fBefore IsNot Nothing Then fBefore(oForm)
                                         fButton(oForm).PerformClick()
                                     End Sub)
                   Return True
               End Function
    End Function

    ' The menu item clicked, then the steps run in turn as the windows they need show
    Private Shared Sub WhileOpen(ByVal oMain As Form, ByVal sItem As String, ByVal aSteps() As Func(Of Boolean))
        Dim nStep As Integer
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    ' A step is retried on each tick until it returns True, so
                                    ' steps run strictly in order, at most one per tick.
                                    If nStep < aSteps.Length AndAlso aSteps(nStep)() Then nStep += 1
                                End Sub
        oTimer.Start()
        ' The menu item is read by reflection as a non-public instance property of the main form.
        Dim oItem As ToolStripMenuItem = CType(oMain.GetType().GetProperty(sItem, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oMain), ToolStripMenuItem)
        ' Enabled is forced on, so that PerformClick is not ignored when the item is disabled.
        oItem.Enabled = True
        oItem.PerformClick()
        Dim dEnd As Date = Now.AddSeconds(10)
        ' Messages are pumped until every step has run and the to-do list has closed, or until 10
        ' seconds pass. After a timeout, the assertions that follow fail.
        Do While (nStep < aSteps.Length OrElse Shown("frmToDoList") IsNot Nothing) AndAlso Now < dEnd
            Application.DoEvents()
        Loop
        oTimer.Dispose()
    End Sub

    <Fact>
    Public Sub EditStrategyMakesKeepsAndDeletesAStrategyOfTheProfile()
        ' Starts the whole program and works through its main form.
        Dim oMain As Form = MelveNo.modStart.StartProgram()
        Dim sProfile As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 8), sStrategy As String = "N" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' A new, uniquely named profile is queued as a command and then processed, so the strategy
        ' is made in a fresh profile.
        goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, sProfile, enuProcessRequire.None)
        goOTProcessCallback.ProcessCommands(True, True)
        ' The file the new strategy is expected to be saved to, named after the strategy.
        Dim sFile As String = modAppUtils.AppPath() & "\Strategies\" & sStrategy & ".ots"

        ' New is pressed in the to-do list, the name is typed before OK in frmStrategyNew, then OK
        ' closes the list.
        WhileOpen(oMain, "mnuEditStrategy", {
            Clicks("frmToDoList", Function(f) Find(Of Button)(f, "cmdNewStrategy")),
            Clicks("frmStrategyNew", Function(f) Find(Of Button)(f, "cmdOK"), Sub(f) Find(Of TextBox)(f, "txtStrategyName").Text = sStrategy),
            Clicks("frmToDoList", Function(f) Find(Of Button)(f, "cmdOK"))})
        Assert.True(IO.File.Exists(sFile))
        Assert.True(goVote.StrategyLoaded(sStrategy))
        Using oIni As New CIni(goProfile.ProfileDatabase, "INI")
            ' The strategy is expected to be marked True in the profile's Strategies section.
            Assert.True(CBool(oIni.LoadData("Strategies", sStrategy, False)))
        End Using

        WhileOpen(oMain, "mnuEditStrategy", {
            Clicks("frmToDoList", Function(f) Find(Of Button)(f, "cmdDeleteStrategy")),
            Clicks("MessageBoxForm", Function(f) f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes")),
            Clicks("frmToDoList", Function(f) Find(Of Button)(f, "cmdCancel"))})
        ' Once deletion is confirmed, the file is gone and the strategy is no longer loaded, even
        ' though the list was closed with Cancel.
        Assert.False(IO.File.Exists(sFile))
        Assert.False(goVote.StrategyLoaded(sStrategy))
    End Sub

End Class
