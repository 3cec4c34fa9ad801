Imports System.Windows.Forms

' A test waiting on a window nobody answers would hold the whole run until the CI's timeout. Every few seconds the
' watchdog looks at the open windows from the program's thread: a modal window open for over 30 s is named on the
' error output and closed, so the run goes on and the test reports what followed; a program thread that has not
' answered for as long is named too. A passing run (about 20 s in all) never meets either.
Friend Module modWatchdog

    Private Const LIMIT_SECONDS As Integer = 30
    Private ReadOnly mcolSeen As New Dictionary(Of Form, Date)
    Private moTimer As Threading.Timer
    Private mdLastSweep As Date = Now
    Private mbReported As Boolean

    Friend Sub Start()
        If moTimer Is Nothing Then moTimer = New Threading.Timer(AddressOf Check, Nothing, 5000, 5000)
    End Sub

    ' On the timer's thread: the sweep is handed to the thread of the windows
    Private Sub Check(ByVal oState As Object)
        Try
            Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.IsHandleCreated AndAlso Not f.IsDisposed)
            If frm Is Nothing Then Exit Sub
            frm.BeginInvoke(New MethodInvoker(AddressOf Sweep))
            If (Now - mdLastSweep).TotalSeconds > LIMIT_SECONDS AndAlso Not mbReported Then
                mbReported = True
                Console.Error.WriteLine("watchdog: the program's thread has not answered for " & LIMIT_SECONDS & " s")
            End If
        Catch ex As Exception
            ' the windows changed while being looked at: the next tick looks again
        End Try
    End Sub

    Private Sub Sweep()
        mdLastSweep = Now
        mbReported = False
        Try
            Dim afrm() As Form = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToArray()
            For Each frm As Form In mcolSeen.Keys.Except(afrm).ToArray()
                mcolSeen.Remove(frm)
            Next
            For Each frm As Form In afrm
                If Not mcolSeen.ContainsKey(frm) Then
                    mcolSeen(frm) = Now
                ElseIf (Now - mcolSeen(frm)).TotalSeconds > LIMIT_SECONDS Then
                    Console.Error.WriteLine("watchdog: closed the window """ & frm.Text & """ (" & frm.GetType().FullName & "), open and unanswered for " & LIMIT_SECONDS & " s")
                    mcolSeen.Remove(frm)
                    frm.Close()
                End If
            Next
        Catch ex As Exception
            ' a window closed while being looked at: the next sweep looks again
        End Try
    End Sub

End Module
