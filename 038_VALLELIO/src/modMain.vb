Option Strict Off
Option Explicit On

' VALLELIO's start: OmniPilot runs it at its exit when errors occurred (VALLELIO.exe /LogFile:<log>, 022 frmMain
' OnApplicationExit); it shows that log (a name without a folder is taken from beside the program).
Friend Module modMain

    <STAThread()>
    Public Sub Main(ByVal asArgs() As String)
        Const LOG_SWITCH As String = "/LogFile:"
        Dim sArg As String = asArgs.FirstOrDefault(Function(s) s.StartsWith(LOG_SWITCH, StringComparison.OrdinalIgnoreCase))
        If sArg Is Nothing Then Exit Sub
        ' the form sizes itself by the lines' carriage returns, which a log written under Mono leaves out
        Dim sLog As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sArg.Substring(LOG_SWITCH.Length))).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        Using frm As New frmMsgBox
            frm.Activate_Form(MAIN_FORM_CAPTION, sLog, 60)
        End Using
    End Sub

End Module
