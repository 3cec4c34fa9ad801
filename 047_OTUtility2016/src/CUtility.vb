Option Explicit On

' General helpers of the utility library (CGlobals.Utility and the Shared members callers use).
<ComClass(CUtilityClassId, CUtilityInterfaceId)>
Public Class CUtility

    ' The complementary RGB colour: &H000000 gives &HFFFFFF.
    Public Shared Function ReverseColor(ByVal nColor As Integer) As Integer
        Return (Not nColor) And &HFFFFFF
    End Function

    ' Sets the system clock (needs the right to do so; throws when refused).
    Public Shared Sub SetDate(ByVal dDate As Date)
        Dim p As Process = Process.Start(New ProcessStartInfo("date", "-s """ & Format(dDate, "yyyy-MM-dd HH:mm:ss") & """") With {.UseShellExecute = False, .RedirectStandardError = True})
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New InvalidOperationException(p.StandardError.ReadToEnd())
    End Sub

    ' The id of the first running process of that name, 0 when none runs.
    Public Shared Function ProcessID(ByVal sProcessName As String) As Integer
        Dim ap() As Process = Process.GetProcessesByName(sProcessName)
        Return If(ap.Length = 0, 0, ap(0).Id)
    End Function

End Class
