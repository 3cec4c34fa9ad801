' Shows the status of a scheduled automatic mode and relays its timer ticks and its closing to the
' shared goOTProcessCallback object. Outside code drives the form: ShowForm displays it,
' SetCurrentTime, SetTargetTime and TimerStatus update its text, EnableTimer starts or stops
' ticking, and CloseForm dismisses it. Tick, close and minimize events go back to
' goOTProcessCallback, so the form keeps no schedule of its own. Most members wrap their work in a
' Try whose exception filter gathers native details into sNativeInfo before LogError records them.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' ComClass exposes the form to COM under the given class and interface identifiers, so its public
''' members are what COM callers can reach.
''' </summary>
<ComClass("1E9B6B56-01B9-4B26-AD4C-3B71ACB95FF5", "2279D892-26C1-474B-9CD3-25B1B3CC7360")> Public Class frmAutoTimer
    Inherits DrasaDex.frmBase

    Public Sub ShowForm()
        Dim sNativeInfo As String = String.Empty
        Try
            ' Show the form and bring to top
            Me.Show()
            ' Show leaves the current window state as it is, so this restores a minimized window;
            ' it runs after Show so the handle given to MakeWindowStayOnTop belongs to a created
            ' window.
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal

            CUtility.MakeWindowStayOnTop(Me.Handle, True)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' The exception is caught only when FilterNativeException returns True, otherwise it
            ' propagates to the caller; the native info is appended after the managed stack trace
            ' under a fixed heading.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Sub CloseForm()
        Dim sNativeInfo As String = String.Empty
        Try
            ' Closing raises FormClosed, which reports the close to goOTProcessCallback, so
            ' callers need not notify it separately.
            Me.Close()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ' Get or set status message text
    Public Property TimerStatus() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' If an exception is caught here, TimerStatus is never assigned and the getter
                ' returns Nothing instead of text.
                TimerStatus = lblStatus.Text.Trim
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

        Set(ByVal value As String)
            ' Both getter and setter trim, so leading or trailing spaces never survive a round
            ' trip through the label.
            lblStatus.Text = value.Trim
        End Set
    End Property

    ' Set the current time
    Public Sub SetCurrentTime(ByVal dDate As Date)
        Dim sNativeInfo As String = String.Empty
        Try
            ' A Date on a Monday at 14:05 becomes "Monday 2:05 PM" under an English culture; the
            ' calendar date and seconds are dropped, so only the weekday tells days apart.
            txtCurrentTime.Text = Format(dDate, "dddd h:mm tt")
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ' Set the time that the next event is scheduled
    Public Sub SetTargetTime(ByVal dDate As Date)
        Dim sNativeInfo As String = String.Empty
        Try
            ' Uses the same format as SetCurrentTime, so an event a full week away shows the same
            ' text as one at that time today.
            txtTargetTime.Text = Format(dDate, "dddd h:mm tt")
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ' enable or disable the timer for the next event
    Public Sub EnableTimer(ByVal bEnabled As Boolean)
        Dim sNativeInfo As String = String.Empty
        Try
            ' Ticks fire only while enabled; disabling stops calls to AutoModeTimerTick without
            ' closing the form.
            tmrAuto.Enabled = bEnabled
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    '************************************************************************************
    '*  Purpose: Translate user visible strings into the current language
    '*  Inputs: None
    '*  Returns: Nothing
    '************************************************************************************
    Protected Overrides Sub TranslateForm()
        ' Translate everything on the form
        Me.Text = TL("Scheduled Auto Mode")
        fraStatistics.Text = TL("Timer Statistics")
        lblCurrentTime.Text = TL("Current Time:")
        lblNextEvent.Text = TL("Time of Next Event:")
        cmdCancel.Text = TL("&Cancel")
    End Sub

    Private Sub frmAutoTimer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim sNativeInfo As String = String.Empty
        Try
            ' Only the minimized state is recorded; restoring or maximizing leaves mdiWindowState
            ' unchanged here.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                goOTProcessCallback.mdiWindowState = System.Windows.Forms.FormWindowState.Minimized
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub frmAutoTimer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim sNativeInfo As String = String.Empty
        Try
            ' Runs for every close path, including CloseForm, the Cancel button and the window's
            ' own close box, so the callback learns the form is gone.
            goOTProcessCallback.AutoModeTimerFormClosed()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim sNativeInfo As String = String.Empty
        Try
            Me.Close()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub tmrAuto_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAuto.Tick
        Dim sNativeInfo As String = String.Empty
        Try
            ' Each tick is forwarded to goOTProcessCallback.AutoModeTimerTick; the form itself
            ' does nothing else on a tick.
            goOTProcessCallback.AutoModeTimerTick()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub
End Class
