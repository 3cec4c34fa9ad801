Option Strict Off
Option Explicit On

' A question with a "don't ask me again" check box (CQuickStart's first-run prompt).
Public Class frmMsgBoxDontShowAgain
    Inherits Form

    ''' <summary>
    ''' Chooses whether the Cancel button is shown (see Initialize).
    ''' </summary>
    Public Enum enumQuestionStyle
        enuYesNo
        enuYesNoCancel
    End Enum

    Public Enum enumQuestionResult
        enuYes
        enuNo
        enuCancel
    End Enum

    Friend WithEvents lblMessage As New Label
    Friend WithEvents chkDontShowAgain As New CheckBox
    Friend WithEvents cmdYes As New Button
    Friend WithEvents cmdNo As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Name = "frmMsgBoxDontShowAgain"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 130)
        lblMessage.SetBounds(12, 12, 336, 50)
        chkDontShowAgain.SetBounds(12, 66, 336, 20)
        ' These captions are fixed strings because this form derives from Form, not frmBase, and
        ' is not translated.
        cmdYes.SetBounds(111, 96, 75, 25) : cmdYes.Text = "&Yes" : cmdYes.DialogResult = DialogResult.Yes
        cmdNo.SetBounds(192, 96, 75, 25) : cmdNo.Text = "&No" : cmdNo.DialogResult = DialogResult.No
        cmdCancel.SetBounds(273, 96, 75, 25) : cmdCancel.Text = "Cancel" : cmdCancel.DialogResult = DialogResult.Cancel
        CancelButton = cmdCancel
        Controls.AddRange(New Control() {lblMessage, chkDontShowAgain, cmdYes, cmdNo, cmdCancel})
    End Sub

    ''' <summary>
    ''' Call this before ShowMessage. With enuYesNo, the Cancel button is hidden.
    ''' </summary>
    Public Sub Initialize(ByVal sTitle As String, ByVal sMessage As String, ByVal sCheckBox As String, ByVal bChecked As Boolean, ByVal nStyle As enumQuestionStyle)
        Text = sTitle
        lblMessage.Text = sMessage
        chkDontShowAgain.Text = sCheckBox
        chkDontShowAgain.Checked = bChecked
        cmdCancel.Visible = (nStyle = enumQuestionStyle.enuYesNoCancel)
    End Sub

    Public Function ShowMessage(ByRef bDontShowAgain As Boolean) As enumQuestionResult
        Dim nResult As DialogResult = ShowDialog()
        ' The check box state is returned whichever way the dialog closed, including a close by
        ' Cancel.
        bDontShowAgain = chkDontShowAgain.Checked
        Select Case nResult
            Case DialogResult.Yes
                Return enumQuestionResult.enuYes
            Case DialogResult.No
                Return enumQuestionResult.enuNo
            ' Every result other than Yes or No maps to enuCancel, including the title bar's close
            ' button, which gives DialogResult.Cancel. So even a Yes/No question can return
            ' enuCancel.
            Case Else
                Return enumQuestionResult.enuCancel
        End Select
    End Function

End Class
