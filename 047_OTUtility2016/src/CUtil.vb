Option Explicit On

' The action log of OmniPilot and its scripts: lines go to the debug text box the program hands in
' (SetActionLogging) when their importance is within the chosen level; script run-time errors go to the second box.
Public Class CUtil

    ' Levels: 0 None, 1 Critical, 2 Information, 3 Verbose (OTOmniPilotLanguage2016._CMisc.enuLogImportance).
    Public Shared mnOPLogImportance As Integer = 1
    Public Shared mnScriptLogImportance As Integer = 1

    Private Shared moDebug As TextBoxBase
    Private Shared moRuntimeErrors As TextBoxBase

    Public Shared Sub SetActionLogging(ByVal oDebug As TextBoxBase, ByVal oRuntimeErrors As TextBoxBase)
        moDebug = oDebug : moRuntimeErrors = oRuntimeErrors
    End Sub

    Public Shared Sub LogActionOP(ByVal sText As String, ByVal nImportance As Integer, Optional ByVal bScript As Boolean = False)
        Dim nLevel As Integer = If(bScript, mnScriptLogImportance, mnOPLogImportance)
        If nLevel = 0 OrElse nImportance > nLevel Then Exit Sub
        AppendLine(moDebug, Format(Now, "HH:mm:ss") & "  " & sText)
    End Sub

    Public Shared Sub LogRuntimeErrors(ByVal sText As String)
        AppendLine(moRuntimeErrors, sText)
    End Sub

    ' Shows the busy cursor while a wait loop runs.
    Public Shared Sub Twiddle(ByVal bOn As Boolean)
        Application.UseWaitCursor = bOn
    End Sub

    Private Shared Sub AppendLine(ByVal oBox As TextBoxBase, ByVal sText As String)
        If oBox Is Nothing OrElse oBox.IsDisposed Then Exit Sub
        If oBox.InvokeRequired Then
            oBox.BeginInvoke(New Action(Of TextBoxBase, String)(AddressOf AppendLine), oBox, sText)
        Else
            oBox.AppendText(sText & vbCrLf)
        End If
    End Sub

End Class
