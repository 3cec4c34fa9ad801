Option Strict Off
Option Explicit On

Imports System.IO
Imports OTUtility2016
Imports OTVotingEngine2016

' The to-do list (View > To Do List) and, on its Strategies page, the profile's trading strategies (Edit > Trading
' Strategy): the ticked strategies are the ones the profile analyses; New (frmStrategyNew), Edit and Delete go through
' the strategy manager; Run does the ticked jobs through the program's walk-forward engine.
Public Class frmToDoList
    Inherits DrasaDex.frmBase

    Private ReadOnly tabPages As New TabControl With {.Dock = DockStyle.Fill}
    Private ReadOnly tabToDo As New TabPage With {.Name = "tabToDo"}
    Private ReadOnly tabStrategies As New TabPage With {.Name = "tabStrategies"}
    ''' <summary>
    ''' Download and Analyze start ticked; chkSaveData's initial state is replaced by ShowToDo from
    ''' the profile.
    ''' </summary>
    Private ReadOnly chkDownloadData As New CheckBox With {.Name = "chkDownloadData", .Left = 12, .Top = 12, .Width = 300, .Checked = True}
    Private ReadOnly chkUpdatePortfolio As New CheckBox With {.Name = "chkUpdatePortfolio", .Left = 12, .Top = 40, .Width = 300}
    Private ReadOnly chkAnalyze As New CheckBox With {.Name = "chkAnalyze", .Left = 12, .Top = 68, .Width = 300, .Checked = True}
    Private ReadOnly chkTrain As New CheckBox With {.Name = "chkTrain", .Left = 12, .Top = 96, .Width = 300}
    Private ReadOnly chkPortfolioSimulation As New CheckBox With {.Name = "chkPortfolioSimulation", .Left = 12, .Top = 124, .Width = 300}
    Private ReadOnly chkRunLists As New CheckBox With {.Name = "chkRunLists", .Left = 12, .Top = 152, .Width = 300}
    Private ReadOnly chkRecalcAllLists As New CheckBox With {.Name = "chkRecalcAllLists", .Left = 12, .Top = 180, .Width = 300}
    Private ReadOnly chkSaveData As New CheckBox With {.Name = "chkSaveData", .Left = 12, .Top = 252, .Width = 460}
    Private ReadOnly cmdRun As New Button With {.Name = "cmdRun", .Left = 12, .Top = 216, .Width = 90}
    Private ReadOnly ctlStrategies As New ctlStrategySelector With {.Name = "ctlStrategies", .Dock = DockStyle.Fill}
    Private ReadOnly cmdNew As New Button With {.Name = "cmdNewStrategy", .Left = 6, .Top = 4, .Width = 90}
    Private ReadOnly cmdEdit As New Button With {.Name = "cmdEditStrategy", .Left = 6, .Top = 34, .Width = 90}
    Private ReadOnly cmdDelete As New Button With {.Name = "cmdDeleteStrategy", .Left = 6, .Top = 64, .Width = 90}
    ''' <summary>
    ''' OK has no DialogResult of its own: cmdOK_Click sets it only after saving, so the form closes
    ''' once the strategies are written, whereas Cancel closes straight away.
    ''' </summary>
    Private ReadOnly cmdOK As New Button With {.Name = "cmdOK", .Dock = DockStyle.Right, .Width = 90}
    Private ReadOnly cmdCancel As New Button With {.Name = "cmdCancel", .Dock = DockStyle.Right, .Width = 90, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
        ClientSize = New Size(500, 380)
        StartPosition = FormStartPosition.CenterParent
        tabToDo.Controls.AddRange(New Control() {chkDownloadData, chkUpdatePortfolio, chkAnalyze, chkTrain, chkPortfolioSimulation, chkRunLists, chkRecalcAllLists, cmdRun, chkSaveData})
        Dim pnlStrategyButtons As New Panel With {.Dock = DockStyle.Right, .Width = 100}
        pnlStrategyButtons.Controls.AddRange(New Control() {cmdNew, cmdEdit, cmdDelete})
        ' Docking takes the controls in reverse order of addition, so the button panel claims the
        ' right edge first and the selector fills what is left; the same holds for tabPages and
        ' pnlButtons below.
        tabStrategies.Controls.AddRange(New Control() {ctlStrategies, pnlStrategyButtons})
        tabPages.TabPages.AddRange({tabToDo, tabStrategies})
        pnlButtons.Controls.AddRange(New Control() {cmdOK, cmdCancel})
        Controls.AddRange(New Control() {tabPages, pnlButtons})
        CancelButton = cmdCancel
        AddHandler cmdRun.Click, AddressOf cmdRun_Click
        AddHandler cmdNew.Click, AddressOf cmdNew_Click
        ' The edit leaves every entry unticked, so the ticks are rebuilt from what goVote has
        ' loaded.
        AddHandler cmdEdit.Click, Sub()
                                      ctlStrategies.EditSelectedStrategy()
                                      TickLoaded()
                                  End Sub
        AddHandler cmdDelete.Click, AddressOf cmdDelete_Click
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("To Do List")
        tabToDo.Text = TL("To Do") : tabStrategies.Text = TL("Strategies")
        chkDownloadData.Text = TL("Download data") : chkUpdatePortfolio.Text = TL("Update portfolio") : chkAnalyze.Text = TL("Analyze the focus list")
        chkTrain.Text = TL("Train") : chkPortfolioSimulation.Text = TL("Run the portfolio simulation") : cmdRun.Text = TL("&Run")
        chkRunLists.Text = TL("Update the scan lists") : chkRecalcAllLists.Text = TL("Recalculate all scan lists")
        chkSaveData.Text = TL("Save Data for Reports and Portfolio Simulation")
        cmdNew.Text = TL("&New") : cmdEdit.Text = TL("&Edit") : cmdDelete.Text = TL("&Delete") : cmdOK.Text = TL("&OK") : cmdCancel.Text = TL("&Cancel")
    End Sub

    ' Shown on the Strategies page (bStrategies) or the to-do page, over the open profile's strategies; closed, the
    ' Strategies toolbar lists them as they are now
    Public Sub ShowToDo(ByVal bStrategies As Boolean)
        tabPages.SelectedTab = If(bStrategies, tabStrategies, tabToDo)
        ListStrategies()
        ' The checkbox shows the profile's setting; only Run or OK write it back, so Cancel after
        ' neither leaves the profile unchanged.
        chkSaveData.Checked = goProfile.EnableDataForReports
        ' ShowDialog blocks here; the toolbar refresh below runs after the dialog closes, whether
        ' by OK or Cancel.
        ShowDialog(goGlobals.DotNetMainWindow)
        CCoreLib.ProfileToolbarsInitialize()
    End Sub

    ' The strategy files listed, the loaded ones ticked
    Private Sub ListStrategies()
        ctlStrategies.Initialize(goProfile.ProfileDatabase, goProfile.Name, CType(goVote, CStrategyManager))
        TickLoaded()
    End Sub

    ' The selector lists every strategy unticked (also after an edit): the loaded ones ticked
    Private Sub TickLoaded()
        ' ToArray takes a snapshot of the keys first, so the loop does not walk the live
        ' collection while EnableStrategy runs.
        For Each sStrategy As String In ctlStrategies.GetStrategies().Keys.ToArray()
            ctlStrategies.EnableStrategy(sStrategy, goVote.StrategyLoaded(sStrategy))
        Next
    End Sub

    Private Sub cmdRun_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The profile gets the Save Data choice before the run starts, so the run sees it.
        goProfile.EnableDataForReports = chkSaveData.Checked
        ' The arguments are positional: moving a checkbox to another slot switches a different
        ' job; the 1st, 3rd, 8th, 9th and 11th are always False and the last always True.
        DrasaDex.modMain.goOTWalkForward.RunToDo(False, chkUpdatePortfolio.Checked, False, chkDownloadData.Checked, chkRunLists.Checked, chkRecalcAllLists.Checked, chkAnalyze.Checked, False, False, chkTrain.Checked, False, chkPortfolioSimulation.Checked, True)
    End Sub

    ' A new strategy from the chosen template (an empty one without), loaded and ticked
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim sTemplatePath As String = "", sStrategy As String = ""
        Dim oVote As CStrategyManager = CType(goVote, CStrategyManager)
        ' Cancelling frmStrategyNew creates nothing.
        If Not New frmStrategyNew().GetNewStrategy(sTemplatePath, sStrategy) Then Exit Sub
        Dim sPath As String = StrategyPath(sStrategy)
        ' CreateDirectory does nothing if the folder exists, and makes sure the Strategies folder
        ' is there before the file is written.
        Directory.CreateDirectory(Path.GetDirectoryName(sPath))
        ' When a template file exists at sTemplatePath it is copied as it is; otherwise a new
        ' CStrategyMain with only the name set is saved as the strategy file.
        If File.Exists(sTemplatePath) Then File.Copy(sTemplatePath, sPath) Else Call New CStrategyMain With {.Name = sStrategy}.SaveSettings(sPath, False)
        ' The manager takes the new file before ListStrategies re-reads the folder, so the new
        ' strategy comes back ticked as loaded.
        oVote.AddStrategy(sPath)
        ListStrategies()
    End Sub

    ' Where frmStrategyNew and the selector look for the strategy files
    Private Shared Function StrategyPath(ByVal sStrategy As String) As String
        ' For a strategy named Trend this gives AppPath() followed by \Strategies\Trend and
        ' STRATEGY_EXT.
        Return AppPath() & "\Strategies\" & sStrategy & CStrategyManager.STRATEGY_EXT
    End Function

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim sStrategy As String = ctlStrategies.SelectedStrategy()
        ' With no selection OrElse skips the question; only a Yes answer goes on.
        If sStrategy = "" OrElse MsgBox(TL("Delete the strategy '%1'?", sStrategy), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, TL("Delete Strategy")) <> MsgBoxResult.Yes Then Exit Sub
        ' The strategy is removed from the manager before its file is deleted and before it leaves
        ' the list.
        CType(goVote, CStrategyManager).RemoveStrategy(sStrategy)
        File.Delete(StrategyPath(sStrategy))
        ctlStrategies.RemoveStrategy(sStrategy)
    End Sub

    ' The ticked strategies loaded (the others unloaded) and kept as the profile's strategies
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The selector's settings are saved first, so the INI records each strategy's load state
        ' as it stands afterwards.
        ctlStrategies.SaveSettings()
        goProfile.EnableDataForReports = chkSaveData.Checked
        ' Using disposes the CIni once the loop ends, also after an exception.
        Using oIni As New CIni(goProfile.ProfileDatabase, "INI")
            For Each sStrategy As String In ctlStrategies.GetStrategies().Keys
                ' Each listed strategy gets one key under the Strategies section, holding whether
                ' it is loaded.
                oIni.SaveData("Strategies", sStrategy, goVote.StrategyLoaded(sStrategy))
            Next
        End Using
        ' Setting DialogResult closes the modal form with OK.
        DialogResult = DialogResult.OK
    End Sub

End Class
