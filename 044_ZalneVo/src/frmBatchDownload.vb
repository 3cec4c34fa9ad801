Option Explicit On

Imports DrasaDex

' The status window of a batch of work (list updates, dynamic scans): a major and a minor message, the current
' file's and the overall progress, and Cancel, which calls back the abort routine handed to Initialize.
Public Class frmBatchDownload
    Inherits Form

    ''' <summary>
    ''' Shows the progress of long work and lets the user stop it. The worker calls Initialize with
    ''' a title and an abort routine, then drives the two labels and the two progress bars, whose
    ''' values are clamped to 0–100. Cancel comes from the button or from closing the window; it
    ''' sets Cancelled and calls the abort routine, passing whether the close box was used. The
    ''' window refuses to close until Terminate is called, and SetCancelable(False) makes both the
    ''' button and the close box do nothing.
    ''' </summary>
    Public Delegate Sub AbortCallback(ByVal bFormClosed As Boolean)

    Private ReadOnly lblStatus As New Label With {.Dock = DockStyle.Top, .Height = 24}
    Private ReadOnly lblStatusMinor As New Label With {.Dock = DockStyle.Top, .Height = 24}
    Private ReadOnly prgFile As New ProgressBar With {.Dock = DockStyle.Top, .Height = 18}
    Private ReadOnly prgOverall As New ProgressBar With {.Dock = DockStyle.Top, .Height = 18}
    Private ReadOnly cmdCancel As New Button With {.Text = TL("Cancel"), .Dock = DockStyle.Bottom}
    ''' <summary>
    ''' Called on every accepted Cancel, not only the first; when this is Nothing, Cancel only sets
    ''' the flag and the message.
    ''' </summary>
    Private moAbort As AbortCallback
    Private mbCancelled As Boolean
    Private mbTerminating As Boolean

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ClientSize = New Size(380, 120)
        ShowInTaskbar = False
        ' Docking takes the collection's controls from the last one, so lblStatus ends up topmost,
        ' then the minor label and the two bars, with the button at the bottom.
        Controls.AddRange(New Control() {cmdCancel, prgOverall, prgFile, lblStatusMinor, lblStatus})
        AddHandler cmdCancel.Click, Sub() Cancel(False)
        AddHandler FormClosing, AddressOf OnFormClosing
    End Sub

    Public Sub Initialize(ByVal sTitle As String, ByVal oAbort As AbortCallback)
        Text = sTitle
        moAbort = oAbort
        mbCancelled = False
    End Sub

    Private Sub Cancel(ByVal bFormClosed As Boolean)
        If Not cmdCancel.Enabled Then Exit Sub
        mbCancelled = True
        lblStatusMinor.Text = TL("Cancelling...")
        If moAbort IsNot Nothing Then moAbort(bFormClosed)
    End Sub

    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' A user close is refused here; only Terminate, which sets mbTerminating first, lets Close
        ' go through.
        If mbTerminating Then Exit Sub
        e.Cancel = True
        Cancel(True)
    End Sub

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return mbCancelled
        End Get
    End Property

    Public Sub SetStatusMessage(ByVal sMessage As String)
        lblStatus.Text = sMessage
        lblStatus.Refresh()
    End Sub

    Public Sub SetStatusMessageMinor(ByVal sMessage As String)
        lblStatusMinor.Text = sMessage
        lblStatusMinor.Refresh()
    End Sub

    Public Sub SetProgressFile(ByVal nPercent As Integer)
        prgFile.Value = Math.Max(0, Math.Min(100, nPercent))
    End Sub

    Public Sub SetProgressOverall(ByVal nPercent As Integer)
        prgOverall.Value = Math.Max(0, Math.Min(100, nPercent))
    End Sub

    Public ReadOnly Property ProgressOverall() As Integer
        Get
            Return prgOverall.Value
        End Get
    End Property

    Public Property ProgressFileEnabled() As Boolean
        Get
            Return prgFile.Visible
        End Get
        Set(ByVal Value As Boolean)
            prgFile.Visible = Value
        End Set
    End Property

    Public Sub SetCancelable(ByVal bCancelable As Boolean)
        cmdCancel.Enabled = bCancelable
    End Sub

    Public Sub Terminate()
        mbTerminating = True
        Close()
    End Sub

End Class
