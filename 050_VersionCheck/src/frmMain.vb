Option Strict On
Option Explicit On

Imports System.IO

''' <summary>
''' Main window of the checker. Once shown it runs the checks of modMain, showing in lblstatus1 the
''' file being checked, and then shows their report (CLEAN_LOG in the program folder).
''' </summary>
Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' At the end of RunChecks this shows the path of the report file.
    ''' </summary>
    Friend WithEvents lblstatus1 As System.Windows.Forms.Label
    Friend WithEvents txtReport As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The error log is set up before the form exists, so the LogError calls in RunChecks have it
    ''' to write to.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        InitError(AppPath(), ERROR_LOG)
        Application.EnableVisualStyles()
        Application.Run(New frmMain)
    End Sub

    Public Sub New()
        lblstatus1 = New Label With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}
        txtReport = New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .WordWrap = False, _
                                      .ScrollBars = ScrollBars.Both, .Font = New Font(FontFamily.GenericMonospace, 9)}
        ' WinForms docks the last-added control first, so lblstatus1 takes the top strip and
        ' txtReport fills what remains.
        Controls.Add(txtReport)
        Controls.Add(lblstatus1)
        Text = PRODUCT_NAME_FULL_SHORT & " " & PRODUCT_VERSION_FULL
        ClientSize = New Size(960, 600)
    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' The window paints before RunChecks takes over the UI thread, because the checks run
        ' inside this event.
        Refresh()
        RunChecks()
    End Sub

    Public Sub RunChecks()
        Dim sProductExe As String = ""
        Dim sProductName As String = ""
        Dim sProductDir As String = ""
        ' The old report is deleted first, so the text read back at the end holds only this run's
        ' entries.
        Dim sReport As String = Path.Combine(AppPath(), CLEAN_LOG)
        Dim sProc As String = String.Empty

        Try
            gsAppPath = AppPath()
            gsWinDir = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            gsWinSysDir = Environment.GetFolderPath(Environment.SpecialFolder.System)
            ' This stays empty when no Windows folder is known; otherwise it is the root, for
            ' example "C:\" for "C:\Windows".
            gsWinDrive = If(gsWinDir = "", "", Path.GetPathRoot(gsWinDir))
            ' The trailing separator is trimmed, so "C:\Temp\" becomes "C:\Temp".
            gsTempDir = Path.GetTempPath.TrimEnd(Path.DirectorySeparatorChar)
            gsCommonDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
            If File.Exists(sReport) Then File.Delete(sReport)

            eLog(PRODUCT_NAME_FULL_SHORT & " " & PRODUCT_VERSION_FULL & ": " & Now)
            ' A failure here is logged with False and the checks go on; gsProductDir is kept
            ' unless GetProductInfo answers "not found" in any letter case.
            Try
                GetProductInfo(sProductExe, sProductName, sProductDir, gsProductINI)
                If LCase(sProductDir) <> "not found" Then gsProductDir = sProductDir
            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace, False)
            End Try

            For Each sSection As String In New String() {INI_SECT_PROD, INI_SECT_PRODDLLS, INI_SECT_PLUGINS, INI_SECT_SYS, INI_SECT_WIN, _
                                                         INI_SECT_TEMP, INI_SECT_ROOT, INI_SECT_ADO, INI_SECT_SYSADO, INI_SECT_DAO}
                ' Of these sections, only INI_SECT_PLUGINS is compared with the second argument
                ' set to True.
                CompareFileVersions(sSection, sSection = INI_SECT_PLUGINS, Me)
            Next
            ' The plain registry section is read with False and the version section with True.
            GetRegistryValues(INI_SECT_REG, False)
            GetRegistryValues(INI_SECT_REGVER, True)
            CheckDotNetVersions()
            eLog(" ")
            eLog("Running processes:")
            LogRunningProcesses()

            lblstatus1.Text = sReport
            txtReport.Text = File.ReadAllText(sReport)
            ' Clears any selection and puts the caret at the start, so the report opens at its
            ' top.
            txtReport.Select(0, 0)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Unlike the inner handler, failures of the checks as a whole are logged with True.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace, True)
        End Try
    End Sub

End Class
