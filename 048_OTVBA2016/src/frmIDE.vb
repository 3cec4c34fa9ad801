Imports System.IO
Imports OTLanguage2016
Imports OTUtility2016.modAppUtils

' The script window CIDE.ShowIDE opens (041 Edit > OmniLanguage): the scripts under AppPath\VBA by kind, the one
' chosen in the language editor, Save, and Compile listing the compiler's messages by line. Without the PRO
' edition (ShowIDE's argument) the scripts are shown read-only.
Public Class frmIDE
    Inherits Form

    Private ReadOnly lstScripts As New ListBox With {.Dock = DockStyle.Left, .Width = 220, .IntegralHeight = False}
    Private ReadOnly moEditor As New Editor.TextEditorControl(True, "", GetType(CLanguageLib).Assembly.Location, True, False) With {.Dock = DockStyle.Fill}
    Private ReadOnly lstErrors As New ListBox With {.Dock = DockStyle.Bottom, .Height = 90, .IntegralHeight = False}
    Private ReadOnly cmdSave As New Button With {.Text = "Save"}
    Private ReadOnly cmdCompile As New Button With {.Text = "Compile"}

    Public Sub New()
        Text = "OmniLanguage" : Size = New Size(800, 560)
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34}
        pnlButtons.Controls.AddRange({cmdSave, cmdCompile})
        Controls.Add(moEditor) : Controls.Add(lstErrors) : Controls.Add(pnlButtons) : Controls.Add(lstScripts)
        AddHandler lstScripts.SelectedIndexChanged, Sub(s, e) moEditor.Text = If(lstScripts.SelectedItem Is Nothing, "", File.ReadAllText(ScriptFile()))
        AddHandler cmdSave.Click, Sub(s, e) File.WriteAllText(ScriptFile(), moEditor.Text)
        AddHandler cmdCompile.Click, Sub(s, e) CompileScript()
    End Sub

    ' Lists the scripts (kind\[project\]name.txt) again; bAuthorizedPro allows saving and compiling.
    Public Sub Initialize(ByVal bAuthorizedPro As Boolean)
        moEditor.IsReadOnly = Not bAuthorizedPro
        cmdSave.Enabled = bAuthorizedPro : cmdCompile.Enabled = bAuthorizedPro
        lstScripts.Items.Clear()
        If Not Directory.Exists(AppPath() & "\VBA") Then Exit Sub
        For Each sFile As String In Directory.GetFiles(AppPath() & "\VBA", "*.txt", SearchOption.AllDirectories).OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase)
            lstScripts.Items.Add(sFile.Substring(AppPath().Length + 5))
        Next
    End Sub

    Private Function ScriptFile() As String
        Return AppPath() & "\VBA\" & CStr(lstScripts.SelectedItem)
    End Function

    ' Saves the script and compiles it as CIDE.Compile compiles a project's scripts; the messages, else "Compiled.".
    Private Sub CompileScript()
        If lstScripts.SelectedItem Is Nothing Then Exit Sub
        File.WriteAllText(ScriptFile(), moEditor.Text)
        Dim sError As String = ""
        CVBAIndicator.Compile(moEditor.Text, sError)
        lstErrors.Items.Clear()
        lstErrors.Items.AddRange(If(sError = "", {"Compiled."}, sError.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)))
    End Sub

End Class
