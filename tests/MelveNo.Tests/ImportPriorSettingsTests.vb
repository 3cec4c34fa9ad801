Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports MelveNo
Imports Xunit

' Tools > Import Prior Settings on the running program (StartTests' program), with a prior installation registered as
' the program finds it. The collection's name puts it with MenuTests, before the start's tests close the program.
<Collection("ImportPriorSettings.MenuTests")>
Public Class ImportPriorSettingsTests

    Private Const APP_PATHS As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OT2007.exe"

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ' A strategy of the prior installation is copied when Strategies is ticked
    <Fact>
    Public Sub ImportPriorSettingsCopiesTheTickedStrategies()
        Dim sPrior As String = Path.Combine(Path.GetTempPath(), "OT2007-" & Guid.NewGuid.ToString("N"))
        Dim sTo As String = OTUtility2016.modAppUtils.AppPath() & "\Strategies\PriorImported.ots"
        Directory.CreateDirectory(sPrior & "/Strategies")
        File.WriteAllText(sPrior & "/OT2007.exe", "")
        File.WriteAllText(sPrior & "/Strategies/PriorImported.ots", "[Strategy]")
        Registry.SetValue("HKEY_LOCAL_MACHINE\" & APP_PATHS, "Path", sPrior)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim oFrm As Form = Application.OpenForms.OfType(Of frmImportSettings).FirstOrDefault
                                 If oFrm Is Nothing Then Exit Sub
                                 tmr.Stop()
                                 CType(oFrm.Controls("lstSettings"), CheckedListBox).SetItemChecked(1, True)
                                 CType(oFrm.Controls("cmdOK"), Button).PerformClick()
                             End Sub
        Try
            tmr.Start()
            CType(StartTests.moMain.GetType().GetProperty("mnuToolsImportPriorSettings", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(StartTests.moMain), ToolStripMenuItem).PerformClick()
            Assert.Equal("[Strategy]", File.ReadAllText(sTo))
        Finally
            tmr.Dispose()
            Registry.LocalMachine.DeleteSubKey(APP_PATHS, False)
            File.Delete(sTo)
            Directory.Delete(sPrior, True)
        End Try
    End Sub

End Class
