Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

' Edit > Templates / Data Periods and Tools > Repair Database on the running program (StartTests' program). The
' collection's name puts it with MenuTests, before the start's tests close the program.
<Collection("Edit.MenuTests")>
Public Class EditMenuTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    Friend Shared Function MenuItem(ByVal sName As String) As ToolStripMenuItem
        Dim oItem = CType(GetType(mdiMain).GetProperty(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(StartTests.moMain), ToolStripMenuItem)
        oItem.Enabled = True
        Return oItem
    End Function

    Private Shared Sub NewProfile()
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuNewProfile, "D" & Guid.NewGuid.ToString("N").Substring(0, 8), enuProcessRequire.None)
        OTUtility2016.modUtilityMain.goOTProcessCallback.ProcessCommands(True, False)
    End Sub

    ' Runs fAction while a timer hands each dialog that shows (by its title) to its answer, once.
    Friend Shared Sub Answering(ByVal colAnswers As Dictionary(Of String, Action(Of Form)), ByVal fAction As Action)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso colAnswers.ContainsKey(f.Text)).ToArray()
                                     Dim fAnswer As Action(Of Form) = colAnswers(oForm.Text)
                                     colAnswers.Remove(oForm.Text)
                                     fAnswer(oForm)
                                 Next
                             End Sub
        tmr.Start()
        fAction()
        tmr.Dispose()
    End Sub

    ' The chart menu's Template > Save As saves the chart's template under the name typed, the chart shows it, and
    ' Template > Manage (Edit > Templates' dialog) lists it
    <Fact>
    Public Sub TemplateSavedAsIsListedByManageTemplates()
        Dim sName As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 8), asListed() As String = Nothing
        Dim oCtl As New ctlChart
        oCtl.Chart.Template = New CChartTemplateMgr().DefaultTemplateObj
        Answering(New Dictionary(Of String, Action(Of Form)) From {{"Save Template As", Sub(f)
                                                                                          f.Controls.OfType(Of TextBox).First().Text = sName
                                                                                          CType(f.AcceptButton, Button).PerformClick()
                                                                                      End Sub}},
                  Sub() oCtl.Chart.ChartMenuClick("mnuTemplate", "mnuTemplateSaveAs"))
        Assert.Equal(sName, CType(oCtl.Chart.Template, CChartTemplate).Name)
        Answering(New Dictionary(Of String, Action(Of Form)) From {{"Manage Templates", Sub(f)
                                                                                          asListed = CType(f.Controls.Find("lstTemplates", True)(0), ListBox).Items.Cast(Of String).ToArray()
                                                                                          f.Close()
                                                                                      End Sub}},
                  Sub() oCtl.Chart.ChartMenuClick("mnuTemplate", "mnuTemplateManage"))
        Assert.Contains(sName, asListed)
    End Sub

    ' Edit > Data Periods offers (for the end-of-day profile) Daily to Yearly, no chart style whose bars the program never
    ' makes, and adds the period chosen (weekly, its 250 bars) to the profile's periods, which the profile keeps: opened
    ' again, it has them
    <Fact>
    Public Sub DataPeriodsAddsThePeriodChosenAndTheProfileKeepsIt()
        Dim aoOffered() As Object = Nothing
        NewProfile()
        Answering(New Dictionary(Of String, Action(Of Form)) From {{"Add Data Period", Sub(f)
                                                                                         aoOffered = f.Controls.OfType(Of ComboBox).First().Items.Cast(Of Object).ToArray()
                                                                                         f.Controls.OfType(Of ComboBox).First().SelectedItem = enuPeriodicity.enuPeriodWeekly
                                                                                         f.Controls.OfType(Of NumericUpDown).Last().Value = 250
                                                                                         CType(f.AcceptButton, Button).PerformClick()
                                                                                     End Sub}},
                  Sub() MenuItem("mnuEditDataPeriods").PerformClick())
        OTUtility2016.modUtilityMain.goOTProcessCallback.CmdRequest(enuCommandId.enuOpenProfile, OTUtility2016.modUtilityMain.goProfile.Name, enuProcessRequire.None)
        OTUtility2016.modUtilityMain.goOTProcessCallback.ProcessCommands(True, False)
        Dim oVote = OTUtility2016.modUtilityMain.goVote
        Assert.Equal(New Object() {enuPeriodicity.enuPeriodDaily, enuPeriodicity.enuPeriodWeekly, enuPeriodicity.enuPeriodMonthly, enuPeriodicity.enuPeriodQuarterly, enuPeriodicity.enuPeriodYearly}, aoOffered)
        Assert.Equal(250, oVote(enuPeriodicity.enuPeriodWeekly, 1).MinRecs)
    End Sub

    ' Tools > Repair Database, confirmed, compacts the open profile's database (the pages of a dropped table given back)
    ' and leaves its chart windows shown
    <Fact>
    Public Sub RepairDatabaseCompactsTheProfilesDatabase()
        Dim frm As frmChart = ToolbarCommandTests.OpenChart("QQR")
        Dim oDB = OTUtility2016.modUtilityMain.goGlobals.gdbProfile
        oDB.Execute("CREATE TABLE [Scratch] ([Note] MEMO)")
        For i As Integer = 1 To 200
            oDB.Execute("INSERT INTO [Scratch] VALUES ('" & New String("x"c, 4000) & "')")
        Next
        oDB.Execute("DROP TABLE [Scratch]")
        Dim sFile As String = OTUtility2016.modUtilityMain.goProfile.ProfileDatabase, nBefore As Long = New IO.FileInfo(sFile).Length
        Answering(New Dictionary(Of String, Action(Of Form)) From {{"Repair Database", Sub(f) f.DialogResult = DialogResult.Yes}},
                  Sub() MenuItem("mnuToolsRepairDB").PerformClick())
        Assert.True(New IO.FileInfo(sFile).Length < nBefore / 2)
        Assert.True(frm.Visible)
    End Sub

End Class
