Option Explicit On
Imports DrasaDex.modLocalize

' A progress window for a long run (the strategy finder): caption, message and a bar; Cancel when the run can stop.
Public Class frmProgress
    Inherits DrasaDex.frmBase

    Friend WithEvents lblMessage As New Label
    Friend WithEvents pbProgress As New ProgressBar
    ''' <summary>
    ''' Cancel stays hidden until Initialize is called with bCancelable True.
    ''' </summary>
    Friend WithEvents cmdCancel As New Button

    Public Event CancelClicked()

    Public Sub New()
        Name = "frmProgress"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ' Without a control box there is no title-bar close button, so the visible way out is
        ' Cancel or the caller closing the window.
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 110)
        lblMessage.SetBounds(12, 10, 336, 34)
        pbProgress.SetBounds(12, 48, 336, 20)
        cmdCancel.SetBounds(273, 76, 75, 25)
        cmdCancel.Visible = False
        Controls.AddRange(New Control() {lblMessage, pbProgress, cmdCancel})
    End Sub

    Protected Overrides Sub TranslateForm()
        cmdCancel.Text = TL("&Cancel")
    End Sub

    ''' <summary>
    ''' Call before showing: the range and value are reset, so the same window can be reused for
    ''' another run, e.g. Initialize(0, 500, …) starts an empty bar out of 500.
    ''' </summary>
    Public Sub Initialize(ByVal nMin As Integer, ByVal nMax As Integer, ByVal hWndOwner As IntPtr, ByVal sCaption As String, ByVal bCancelable As Boolean)
        pbProgress.Minimum = nMin
        pbProgress.Maximum = nMax
        pbProgress.Value = nMin
        Text = sCaption
        cmdCancel.Visible = bCancelable
        ' Control.FromHandle gives Nothing for a handle that is not a form of this process; Owner
        ' is then left as it was, and CenterParent has no parent to centre on.
        Dim oOwner As Form = TryCast(Control.FromHandle(hWndOwner), Form)
        If oOwner IsNot Nothing Then Owner = oOwner
    End Sub

    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMessage.Text = Value
            ' Refresh repaints at once, so the text shows even while the caller keeps the UI
            ' thread busy.
            lblMessage.Refresh()
        End Set
    End Property

    Public Sub UpdateProgress(ByVal nValue As Integer)
        ' The value is clamped, since ProgressBar rejects values outside its range: with 0 to 100,
        ' 130 shows as 100 and -5 as 0.
        pbProgress.Value = Math.Max(pbProgress.Minimum, Math.Min(pbProgress.Maximum, nValue))
        pbProgress.Refresh()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' Listeners hear of the cancel before the window closes.
        RaiseEvent CancelClicked()
        Close()
    End Sub

End Class
