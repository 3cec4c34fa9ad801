Option Explicit On

Imports DrasaDex

' Asks whether an item that already exists is to be replaced: Yes, Yes to all or No (the dialog's result tells;
' Yes to all is DialogResult.Retry).
Public Class frmConfirmReplace
    Inherits frmBase

    Private ReadOnly lblMessage As New Label With {.Name = "lblMessage", .Left = 12, .Top = 12, .Width = 330, .Height = 40}
    Private ReadOnly cmdYes As New Button With {.Name = "cmdYes", .Left = 12, .Top = 60, .Width = 100, .DialogResult = DialogResult.Yes}
    Private ReadOnly cmdYesToAll As New Button With {.Name = "cmdYesToAll", .Left = 124, .Top = 60, .Width = 100, .DialogResult = DialogResult.Retry}
    Private ReadOnly cmdNo As New Button With {.Name = "cmdNo", .Left = 236, .Top = 60, .Width = 100, .DialogResult = DialogResult.No}

    Public Sub New()
        Controls.AddRange(New Control() {lblMessage, cmdYes, cmdYesToAll, cmdNo})
        ClientSize = New System.Drawing.Size(350, 96)
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = cmdYes : CancelButton = cmdNo
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Confirm Replace")
        lblMessage.Text = TL("It already exists. Do you want to replace it?")
        cmdYes.Text = TL("&Yes") : cmdYesToAll.Text = TL("Yes to &All") : cmdNo.Text = TL("&No")
    End Sub

End Class
