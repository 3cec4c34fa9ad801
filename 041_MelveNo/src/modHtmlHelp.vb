Option Strict Off
Option Explicit On

' The help viewer calls of mdiMain's Help menu (the HTML Help API's commands: 0 topic, 1 contents, 2 index, 3 search).
' The help file (with its topic) is handed to the system's viewer for .chm files; where none can open it, the
' failure is logged and the target stays in LastHelpTarget.
Public Module modHtmlHelp

    Public LastHelpTarget As String = ""

    Friend Function HtmlHelp(ByVal hWndCaller As Integer, ByVal sFile As String, ByVal nCommand As Integer, ByVal nData As Integer) As Integer
        Return ShowHelp(sFile)
    End Function

    Friend Function HtmlHelpTopic(ByVal hWndCaller As Integer, ByVal sFile As String, ByVal nCommand As Integer, ByVal sTopic As String) As Integer
        Return ShowHelp(sFile & "::/" & sTopic)
    End Function

    Private Function ShowHelp(ByVal sTarget As String) As Integer
        LastHelpTarget = sTarget
        Try
            Process.Start(sTarget.Split(New String() {"::/"}, StringSplitOptions.None)(0))
            Return 1
        Catch ex As Exception
            Log("HtmlHelp: " & sTarget & ": " & ex.Message)
            Return 0
        End Try
    End Function

End Module
